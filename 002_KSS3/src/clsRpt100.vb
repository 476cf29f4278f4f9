' Chooses an ActiveReports .rdlx layout by school type, builds the SQL text that selects the
' applications to print, and reshapes the fetched rows into a flat string table whose columns the
' layout reads. makeTable expects dsReport to hold a table named REPORT_TABLE carrying the columns
' that getPrintSQL_Kyotu selects, because it reads each one by name. makeTable also loads ini
' wording for whatever report name SelectedReport holds when it runs. The school type codes "01"
' to "04" drive both the layout choice and which ini word fills WORD06.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports System.Text
Imports KSS3.clsReportcommon

Public Class clsRpt100
    ''' <summary>
    ''' Names both the table makeTable reads from dsReport and the table it returns.
    ''' </summary>
    Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>申請時に設定すべきレポート帳票種類をセット</summary>
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' レポート用種類の取得
    ''' </summary>
    ''' <param name="ReportSyu">レポート種類</param>
    ''' <param name="SelectedReport">レポート名</param>
    ''' <param name="SchoolShu">学校種別</param>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        ' ReportSyu always receives REPORT_TYPE, whatever the school type; only the report name
        ' depends on SchoolShu.
        Try
            '返してあげる
            ReportSyu = REPORT_TYPE

            ' Codes "01" and "04" share one layout. A code outside "01" to "04" leaves
            ' SelectedReport as the caller passed it.
            If SchoolShu = "01" Or SchoolShu = "04" Then

                ' レポート名指定
                SelectedReport = "KokusiYoshiki10.rdlx"

            ElseIf SchoolShu = "02" Then

                SelectedReport = "KenrituYoshiki10.rdlx"

            ElseIf SchoolShu = "03" Then

                SelectedReport = "ItirituYoshiki10.rdlx"

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 帳票表示用テーブルにデータセット
    ''' </summary>
    ''' <param name="dsReport">選択された行のデータセット</param>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable


        ' レポート表示用データテーブル(tblreport)のカラム名を定義
        Dim tblReport As New DataTable
        Dim WORD01, WORD02, WORD03, WORD04, WORD05, WORD06 As String
        Dim row As DataRow
        Dim StartDate As String

        Try
            ' The returned table carries the same REPORT_TABLE name as the input table.
            tblReport.TableName = C_REPORT_TABLE
            ' Rows.Add in the loop fills these 27 columns by position, so adding, removing or
            ' moving a column here needs the same change to the argument order there.
            tblReport.Columns.Add("WORD01", GetType(String))
            tblReport.Columns.Add("WORD02", GetType(String))
            tblReport.Columns.Add("WORD03", GetType(String))
            tblReport.Columns.Add("WORD04", GetType(String))
            tblReport.Columns.Add("WORD05", GetType(String))
            tblReport.Columns.Add("WORD06", GetType(String))
            tblReport.Columns.Add("SETVALUE10", GetType(String))
            tblReport.Columns.Add("SETVALUE9", GetType(String))
            tblReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            tblReport.Columns.Add("SCHOOL_NAME", GetType(String))
            tblReport.Columns.Add("NAME", GetType(String))
            tblReport.Columns.Add("SETTISYA_NAME", GetType(String))
            tblReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            tblReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            tblReport.Columns.Add("CODE_NAME", GetType(String))
            tblReport.Columns.Add("TDFK_NAME", GetType(String))
            tblReport.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
            tblReport.Columns.Add("SHIRITSU_TEL_NO", GetType(String))
            tblReport.Columns.Add("CHIJI", GetType(String))
            tblReport.Columns.Add("CHIJI_NAME", GetType(String))
            tblReport.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            tblReport.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            tblReport.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            tblReport.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
            tblReport.Columns.Add("KOURITSU_TEL_NO", GetType(String))
            tblReport.Columns.Add("SYOUCHOU_NAME", GetType(String))
            tblReport.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))

            '初期化
            WORD01 = Nothing
            WORD02 = Nothing
            WORD03 = Nothing
            WORD04 = Nothing
            WORD05 = Nothing
            WORD06 = Nothing

            'グローバルのiniデータ取得
            setIniData(SelectedReport)

            ' These four words take no row data, so every output row gets the same text.
            WORD01 = GetIniWord("WORD01", "", "", "", "", "")
            WORD02 = GetIniWord("WORD02", "", "", "", "", "")
            WORD04 = GetIniWord("WORD04", "", "", "", "", "")
            WORD05 = GetIniWord("WORD05", "", "", "", "", "")
            ' For type "01" the ini key WORD07 fills the WORD06 column. Other types use key WORD06
            ' with the first row's TDFK_NAME, KYOUIKU_IINKAI_NAME and CHIJI, so an empty input
            ' table throws here. With type "01" and no rows, an empty table with all columns is
            ' returned.
            If SchoolShu = "01" Then
                WORD06 = GetIniWord("WORD07", "", "", "", "", "")
            Else
                WORD06 = GetIniWord("WORD06", dsReport.Tables(C_REPORT_TABLE).Rows(0)("TDFK_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("KYOUIKU_IINKAI_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("CHIJI").ToString, "", "")
            End If


            StartDate = Nothing

            '値のセット

            For Each row In dsReport.Tables(C_REPORT_TABLE).Rows
                ' CDate throws if START_YM is null or not a date, and that aborts the whole table.
                StartDate = clsCommon.funcEndKikan(CDate(row.Item("START_YM")))
                ' WORD03 is the only word rebuilt per row. Its arguments are START_YM in the
                ' e02GgYyMm era format, StartDate in that format, and StartDate twice in the
                ' e03GgYy format.
                WORD03 = GetIniWord("WORD03", clsWarekiCommon.str2Wareki(CDate((row.Item("START_YM").ToString)), clsWarekiCommon.enDateType.e02GgYyMm, False), clsWarekiCommon.str2Wareki(CDate(StartDate), clsWarekiCommon.enDateType.e02GgYyMm, False), clsWarekiCommon.str2Wareki(CDate(StartDate), clsWarekiCommon.enDateType.e03GgYy, False), clsWarekiCommon.str2Wareki(CDate(StartDate), clsWarekiCommon.enDateType.e03GgYy, False), "")

                tblReport.Rows.Add(WORD01, WORD02, WORD03, WORD04, WORD05, WORD06, _
                                   row.Item("SETVALUE10").ToString, clsWarekiCommon.str2Wareki(CDate(row.Item("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False), _
                                   row.Item("SCHOOL_NAME").ToString + "　" + row.Item("NAME").ToString + " 殿", _
                                   row.Item("SCHOOL_NAME").ToString, row.Item("NAME").ToString, _
                                   row.Item("SETTISYA_NAME").ToString, _
                                   row.Item("DAIHYO_YAKU").ToString + "　　" + row.Item("DAIHYO_NAME").ToString, _
                                   row.Item("CERTIFICATION_ID").ToString, row.Item("CODE_NAME").ToString.Substring(1), _
                                   row.Item("TDFK_NAME").ToString, row.Item("SHIRITSU_TANTO_NAME").ToString, row.Item("SHIRITSU_TEL_NO").ToString, _
                                   row.Item("CHIJI").ToString, row.Item("CHIJI_NAME").ToString, row.Item("TDFK_NAME").ToString + "立" + row.Item("SCHOOL_NAME").ToString, _
                                   row.Item("YAKUSYOKU").ToString + "　　" + row.Item("DAIHYOSYA").ToString, _
                                   row.Item("KYOUIKU_IINKAI_NAME").ToString, row.Item("KOURITSU_TANTO_NAME").ToString, row.Item("KOURITSU_TEL_NO").ToString, _
                                   row.Item("SYOUCHOU_NAME").ToString + row.Item("SHOUCHOU_KYOKU_NAME").ToString + row.Item("SHOUCHOU_BUMON_NAME").ToString, _
                                   row.Item("SHOUCHOU_TEL_NO").ToString)
            Next

        Catch ex As Exception
            Throw ex
        End Try


        Return tblReport
    End Function

    ''' <summary>
    ''' データ取得(帳票共通)
    ''' </summary>
    ''' <param name="param">パラメータ</param>
    ''' <returns>SQL</returns>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        ' Only builds the SQL text; the caller runs it and fills the DataSet that makeTable reads.
        Dim strSQL As New StringBuilder
        Try
            '取得
            strSQL.AppendLine("SELECT ")
            ' makeTable reads these columns by name, so renaming or dropping one breaks its
            ' row.Item lookups.
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            strSQL.AppendLine("M_TDFK.TDFK_NAME, ")
            strSQL.AppendLine("M_TDFK.CHIJI, ")
            strSQL.AppendLine("M_TDFK.CHIJI_NAME, ")
            strSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            strSQL.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
            strSQL.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
            strSQL.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
            strSQL.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
            strSQL.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
            strSQL.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            ' M_CODE_1 and M_CODE_2 both return a column named CODE_NAME, so the two share a name
            ' in the result set.
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM, ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            strSQL.AppendLine("FROM ")
            ' Each opening parenthesis here closes after one join. A new join needs one more here
            ' and a closing one after its ON clause.
            strSQL.AppendLine("((((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            ' M_SETTEI is added with a comma and no join condition, so each of its rows is paired
            ' with every joined row.
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER), MASTERDB.M_SETTEI AS M_SETTEI ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            ' M_CODE_1 looks up the course under category '0005'; M_CODE_2 below looks up the
            ' school type under category '0007'.
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")
            ' The derived table lists status '2' applications of kind '01'. Together with the IS
            ' NULL test in WHERE, it keeps only rows with no such application for the same
            ' certification ID and school serial number.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            strSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            strSQL.AppendLine("FROM T_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            strSQL.AppendLine(") AS TBL1 ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            ' param(0) to param(3) are matched against the state row's TDFK_ID, SCHOOL_SYU,
            ' SCHOOL_ID and COURSE. Single quotes are doubled for the string literals, so O'X
            ' becomes 'O''X'. The three opening parentheses leave one open, which the lone closing
            ' parenthesis after the last condition closes.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            ' The target year comes from clsDefine._intShoriNendo rather than from param.
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' When bflg is True, param must hold a fifth element to restrict the result to one
            ' state serial number; otherwise four elements suffice.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            ' The printed rows are status '2' applications of kind '04' whose SYUNYU row has
            ' KASAN_KBN '1'.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='1') ")
            strSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")
            strSQL.AppendLine(") ")
            ' This order decides the row order makeTable copies into the report table.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL
    End Function

End Class
