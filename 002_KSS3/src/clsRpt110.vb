' Builds one printed report in two passes, a header and a detail table, choosing one of two record
' kinds from the value "04" or "06" in the sixth search parameter. getPrintSQL_Header and
' getPrintSQL build matching SQL text from the same parameter list, so the header describes the
' same set of records that the detail lists. createHeader reads the first header row and writes
' four values into the page header of the shared clsReportcommon.srReport, so that report must
' already be loaded. editRecord reads the detail rows from the caller's "REPORT_TABLE" and copies
' them into a new table with numbered, display-ready rows. getReportSyu picks the layout file from
' the school type.
Imports System.Linq
Imports System.Text

''' <summary>
''' All members are Shared, so the class keeps no per-instance state; REPORT_TYPE is the only
''' mutable shared value.
''' </summary>
Public Class clsRpt110

    ''' <summary>
    ''' editRecord creates this table inside the caller's DataSet, so one DataSet can pass through
    ''' editRecord only once.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV" 'データを格納するテーブル
    ''' <summary>
    ''' Passed to clsCommon.ConvCodeMaster with SETVALUE to get the display text for kind "06" rows.
    ''' </summary>
    Private Const C_CATEGORY_NAME As String = "消滅理由"

    ''' <summary>
    ''' 帳票タイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared REPORT_TYPE As Integer = 0

    ''' <summary>
    ''' 帳票区分を判定し帳票タイプ及び報告書コードの取得
    ''' </summary>
    ''' <param name="ReportSyu"></param>
    ''' <param name="SelectedReport"></param>
    ''' <param name="SchoolShu"></param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        ' Both outputs are ByRef, so the caller sees the values through its own variables.
        Try

            ' Whatever REPORT_TYPE holds at call time is returned, 0 unless other code has changed
            ' the shared field.
            ReportSyu = REPORT_TYPE

            ' School types "01" and "04" share one layout. Any other value, including an empty
            ' string, leaves SelectedReport as the caller passed it.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki11.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki11.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki11.rpx"
            End If

        Catch ex As Exception
            ' Every failure is passed back to the caller unchanged, so error handling stays with
            ' the caller.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' ヘッダ項目の設定
    ''' </summary>
    ''' <param name="dsReportHeader">ヘッダに表示する項目が入ったデータセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)

        'ヘッダ項目に表示する文字列を格納する配列
        Dim HEADER_STRING As New ArrayList

        ' All four values come from row 0 of HEADER_TABLE, so an empty result throws here. With
        ' several rows, the rest are ignored.
        Try

            'ヘッダに表示する各項目をデータセットから取得し配列に格納する
            'ヘッダーH
            HEADER_STRING.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString)
            '確認書番号F(学校名)
            HEADER_STRING.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString)
            ' The header query selects two columns both named CODE_NAME, and the second one is
            ' read here as CODE_NAME1. Substring(1) drops its first character, so the value must
            ' hold at least one character, otherwise it throws.
            HEADER_STRING.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString.Substring(1))
            ' START_YM must be parsable by CDate. It is shown in the era-year format given by
            ' e12RyGgYyMm.
            HEADER_STRING.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' Both public school types are printed under the single label "公立". Any other school
            ' type name is printed as stored.
            If HEADER_STRING(0).ToString = "都道府県立" Or HEADER_STRING(0).ToString = "市町村立" Then
                HEADER_STRING(0) = "公立"
            End If

            'ヘッダーにデータを割り当てる
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = HEADER_STRING(0).ToString
            ' TextBox1 to TextBox4 in the PageHeader section take the four values in the order
            ' they were added to the list. Renaming a box in the layout breaks these lookups.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = HEADER_STRING(1).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = HEADER_STRING(2).ToString

            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = HEADER_STRING(3).ToString

        Catch ex As Exception
            ' Lookup failures on the report controls or data columns surface here and are passed
            ' back to the caller.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 明細項目の設定
    ''' </summary>
    ''' <param name="dsReport">設定する項目が入ったデータセット</param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        ' Position of the row just added to the new table, and also the basis of the running
        ' number.
        Dim index As Integer
        Dim row As DataRow

        Dim cnvTable As DataTable
        Try
            ' Tables.Add throws if a table with this name is already in the DataSet, so calling
            ' this twice on one DataSet fails.
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            'ADD Start
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CON_NUMBER", GetType(String)))
            'ADD END

            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            ' Every column is typed as String, so dates and codes are stored as the text shown on
            ' the report.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            ' Holds the code-master name for kind "04" or the converted SETVALUE text for kind
            ' "06".
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("EXTINCTION_REASON", GetType(String)))
            ' Holds the converted DATE1 for kind "06" and "-" otherwise.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADMISSION_YEARS", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            ' The table is new and rows are only added in this loop, so index always equals the
            ' position of the row that Rows.Add just created.
            index = 0

            cnvTable = dsReport.Tables(C_REPORT_TABLE)

            ' Source rows come from the query built by getPrintSQL, in its order of serial number
            ' and then certification ID, so the running number follows that order.
            For Each row In dsReport.Tables("REPORT_TABLE").Rows

                ' Adds an empty row. The columns below fill it by position, not through a returned
                ' row reference.
                cnvTable.Rows.Add()

                'ADD Start
                cnvTable.Rows(index)("CON_NUMBER") = (index + 1).ToString
                'ADD END
                cnvTable.Rows(index)("CERTIFICATION_ID") = row("CERTIFICATION_ID").ToString
                ' ToString turns DBNull into an empty string, so a missing name prints blank
                ' instead of throwing.
                cnvTable.Rows(index)("NAME") = row("NAME").ToString
                ' KUBUN is the constant column the detail query adds. A row with any other value
                ' keeps both columns below as DBNull.
                If row("KUBUN").ToString = "04" Then
                    ' Kind "04" takes the reason from the joined code-master name, and its date
                    ' column always shows "-" whatever DATE1 holds.
                    cnvTable.Rows(index)("EXTINCTION_REASON") = row("KASAN_KBN_NAME").ToString
                    cnvTable.Rows(index)("ADMISSION_YEARS") = "-"
                ElseIf row("KUBUN").ToString = "06" Then
                    ' Kind "06" converts the stored SETVALUE code through the shared code master,
                    ' using the category name constant.
                    cnvTable.Rows(index)("EXTINCTION_REASON") = clsCommon.ConvCodeMaster(C_CATEGORY_NAME, row("SETVALUE").ToString())
                    ' A DBNull DATE1 becomes "" through ToString and fails the first test. Text
                    ' that IsDate rejects also falls to "-", so CDate below only sees parsable
                    ' values.
                    If Not String.IsNullOrEmpty(row("DATE1").ToString()) AndAlso IsDate(row("DATE1").ToString()) Then
                        ' Converted with e02GgYyMm, passing False for the last argument.
                        ' createHeader passes True in its own call.
                        cnvTable.Rows(index)("ADMISSION_YEARS") = clsWarekiCommon.str2Wareki(CDate(row("DATE1").ToString()), clsWarekiCommon.enDateType.e02GgYyMm, False)
                    Else
                        cnvTable.Rows(index)("ADMISSION_YEARS") = "-"
                    End If

                End If

                ' Copied for every row whatever its kind. DBNull becomes an empty string.
                cnvTable.Rows(index)("BIKOU") = row("BIKOU").ToString

                ' Example: after the third source row, index is 3, and the next row gets
                ' CON_NUMBER "4".
                index = index + 1

            Next

            ' Only the local reference is cleared. The filled table stays in dsReport for the
            ' report to read.
            cnvTable = Nothing


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 検索SQL文の作成(ヘッダー)
    ''' </summary>
    ''' <param name="param">検索に使用するパラメータ</param>
    ''' <param name="bflg">シリアルを意識するかのフラグ</param>
    ''' <returns>検索用SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean,
                               Optional ByVal strKey As String = "") As StringBuilder

        Try

            ' Parameter layout used here: 0 prefecture ID, 1 school type, 2 school ID, 3 course, 4
            ' serial number (used only when bflg is True), 5 record kind. The list must hold at
            ' least six items, because index 5 is always read.
            Dim wkSQL As StringBuilder = New StringBuilder
            ' A kind other than "04" or "06" adds nothing, and the caller gets an empty
            ' StringBuilder.
            If param(5).ToString = "04" Then
                ' DISTINCT collapses the per-record rows into one row per school, code-name pair
                ' and START_YM, which is what createHeader expects.
                wkSQL.AppendLine("SELECT DISTINCT ")
                wkSQL.AppendLine("M_CODE_1.CODE_NAME, ")
                wkSQL.AppendLine("M_CODE_2.CODE_NAME, ")
                wkSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                wkSQL.AppendLine("T_SHINSEIINFO.START_YM ")



                wkSQL.AppendLine("FROM ")

                ' Each INNER JOIN below closes one of these opening parentheses, so adding or
                ' removing a join needs the count here changed to match.
                wkSQL.AppendLine("(((((((T_JKSDAITYO_BASE ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                wkSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
                wkSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                wkSQL.AppendLine(" AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_STATE_MANAGE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
                ' The income-limit master is matched on KASAN_KBN for a fixed TARGET_YEAR value
                ' and for the same school type and course as the search.
                wkSQL.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
                wkSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & SqlText(param(3).ToString) & "')) ")

                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE) ")

                ' The derived table TBL1 finds status-'2' rows of apply kind '01' for the same
                ' certification and school serial number.
                wkSQL.AppendLine("LEFT JOIN ")
                wkSQL.AppendLine("(SELECT ")
                wkSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                wkSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                wkSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
                wkSQL.AppendLine("FROM ")
                wkSQL.AppendLine("T_SHINSEIINFO ")
                wkSQL.AppendLine("WHERE ")
                ' Together with the IS NULL test further down, this LEFT JOIN keeps only records
                ' with no such matching row.
                wkSQL.AppendLine(" ((T_SHINSEIINFO.STATUS)='2') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
                wkSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
                wkSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")

                wkSQL.AppendLine("WHERE ")

                ' Each text value passes through SqlText, so a single quote in it is doubled and
                ' the value stays inside its SQL literal.
                wkSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param(0).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param(2).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param(3).ToString) & "') ")
                ' The processing year is taken from clsDefine as it is, without SqlText.
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' With bflg False the search covers every serial number in the year for that
                ' school and course.
                If bflg = True Then
                    wkSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param(4).ToString) & "') ")
                End If

                ' These filters must match those in getPrintSQL for kind "04", or the header would
                ' describe a different set of records than the detail.
                wkSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                wkSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
                wkSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='1') ")
                ' A NULL here means the LEFT JOIN found no TBL1 row for this record.
                wkSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

                ' M_CODE_1 and M_CODE_2 are the same master table, and the category code picks
                ' which code list supplies each name.
                wkSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
                wkSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

                'B800対応 一括印刷FROM TO 2012/11/26 START
                If Not String.IsNullOrEmpty(strKey) Then
                    ' strKey limits the search to one month: from strKey up to, but not including,
                    ' the same day one month later.
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                    ' CDate must be able to parse strKey, or an exception is raised. The upper
                    ' bound is written as yyyy-MM-dd.
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                'B800対応 一括印刷FROM TO 2012/11/26 END

                wkSQL.AppendLine(") ")

                ' The closing parenthesis above ends the WHERE group that opened with three
                ' parentheses.
                wkSQL.AppendLine("ORDER BY ")
                wkSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")
            ElseIf param(5).ToString = "06" Then
                ' Same header columns as kind "04", so createHeader reads both kinds the same way.
                wkSQL.AppendLine("SELECT DISTINCT ")
                wkSQL.AppendLine("M_CODE_1.CODE_NAME, ")
                wkSQL.AppendLine("M_CODE_2.CODE_NAME, ")
                wkSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                wkSQL.AppendLine("T_SHINSEIINFO.START_YM ")

                wkSQL.AppendLine("FROM ")

                ' This branch has fewer joins than kind "04", so fewer opening parentheses are
                ' needed.
                wkSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                wkSQL.AppendLine("INNER JOIN ")

                wkSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
                wkSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_STATE_MANAGE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")


                wkSQL.AppendLine("INNER JOIN ")
                ' The INNER JOIN drops records whose SETVALUE has no entry under code category
                ' '0026', so they appear in neither header nor detail.
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SETVALUE = M_CODE.CODE_VALUE ")
                wkSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0026') ")

                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE) ")

                wkSQL.AppendLine("WHERE ")

                wkSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param(0).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param(2).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param(3).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' Same serial-number rule as the kind "04" branch.
                If bflg = True Then
                    wkSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param(4).ToString) & "') ")
                End If

                wkSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                ' Kind "06" has no income-limit join and no TBL1 exclusion.
                wkSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ")

                wkSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
                wkSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

                'B800対応 一括印刷FROM TO 2012/11/26 START
                If Not String.IsNullOrEmpty(strKey) Then
                    ' The same one-month window as kind "04", built the same way from strKey.
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                'B800対応 一括印刷FROM TO 2012/11/26 END

                wkSQL.AppendLine(") ")

                wkSQL.AppendLine("ORDER BY ")
                wkSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")
            End If

            ' The builder is returned unexecuted, and the caller runs it.
            Return wkSQL

        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' 検索SQL文の作成
    ''' </summary>
    ''' <param name="param">検索に使用するパラメータ</param>
    ''' <param name="bflg">シリアルを意識するかのフラグ</param>
    ''' <returns>検索用SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean,
                               Optional ByVal strKey As String = "") As StringBuilder
        ' Declared outside Try, so an unmatched kind returns an empty builder instead of Nothing.
        Dim wkSQL As StringBuilder = New StringBuilder
        Try

            ' Uses the same parameter layout and record kind as getPrintSQL_Header.
            If param(5).ToString = "04" Then

                wkSQL.AppendLine("SELECT ")
                ' The constant KUBUN column lets editRecord tell the two kinds apart row by row.
                wkSQL.AppendLine("'04' AS KUBUN, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                wkSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.DATE1, ")
                wkSQL.AppendLine("T_SHINSEIINFO.BIKOU ")

                wkSQL.AppendLine("FROM ")

                ' Five opening parentheses for the five joins that follow. Keep them in step when
                ' joins change.
                wkSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                wkSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
                wkSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                wkSQL.AppendLine(" AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_STATE_MANAGE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
                ' Joins the same income-limit master as the header query, which supplies
                ' KASAN_KBN_NAME for the reason column.
                wkSQL.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
                wkSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & SqlText(param(3).ToString) & "')) ")
                ' The same TBL1 exclusion as the header query: records that also have a matching
                ' apply-kind '01' row are left out.
                wkSQL.AppendLine("LEFT JOIN ")
                wkSQL.AppendLine("(SELECT ")
                wkSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                wkSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                wkSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
                wkSQL.AppendLine("FROM ")
                wkSQL.AppendLine("T_SHINSEIINFO ")
                wkSQL.AppendLine("WHERE ")
                wkSQL.AppendLine(" ((T_SHINSEIINFO.STATUS)='2') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
                wkSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
                wkSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
                wkSQL.AppendLine("WHERE ")

                wkSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param(0).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param(2).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param(3).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' With bflg True only the records of the given serial number are listed.
                If bflg = True Then
                    wkSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param(4).ToString) & "') ")
                End If

                wkSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                wkSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
                wkSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='1') ")
                ' Combined with the LEFT JOIN, only records with no matching TBL1 row remain.
                wkSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

                'B800対応 一括印刷FROM TO 2012/11/26 START
                If Not String.IsNullOrEmpty(strKey) Then
                    ' An empty strKey skips the month window and lists every matching record of
                    ' the year.
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                'B800対応 一括印刷FROM TO 2012/11/26 END

                wkSQL.AppendLine(") ")

                wkSQL.AppendLine("ORDER BY ")
                wkSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")

            ElseIf param(5).ToString = "06" Then

                wkSQL.AppendLine("SELECT ")
                ' The constant "06" selects the SETVALUE conversion branch in editRecord.
                wkSQL.AppendLine("'06' AS KUBUN, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")

                ' SETVALUE is selected as the raw code. editRecord turns it into display text
                ' through the code master.
                wkSQL.AppendLine(" T_SHINSEIINFO.SETVALUE, ")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.DATE1, ")
                wkSQL.AppendLine("T_SHINSEIINFO.BIKOU ")

                wkSQL.AppendLine("FROM ")

                ' Three opening parentheses, one for each of the three parenthesized joins. The
                ' M_CODE join below is not parenthesized.
                wkSQL.AppendLine("(((T_JKSDAITYO_BASE ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                wkSQL.AppendLine("INNER JOIN ")

                wkSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
                wkSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                wkSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("T_STATE_MANAGE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")


                ' Used only as a filter: records without a category-'0026' code entry are dropped,
                ' which matches the header query.
                wkSQL.AppendLine("INNER JOIN ")
                wkSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ")
                wkSQL.AppendLine("ON T_SHINSEIINFO.SETVALUE = M_CODE.CODE_VALUE ")
                wkSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0026') ")

                wkSQL.AppendLine("WHERE ")

                ' The same school and year filters as the header query, so both passes select the
                ' same records.
                wkSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param(0).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param(1).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param(2).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param(3).ToString) & "') ")
                wkSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                If bflg = True Then
                    wkSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param(4).ToString) & "') ")
                End If

                wkSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                wkSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ")

                'B800対応 一括印刷FROM TO 2012/11/26 START
                If Not String.IsNullOrEmpty(strKey) Then
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                    wkSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                'B800対応 一括印刷FROM TO 2012/11/26 END

                wkSQL.AppendLine(") ")

                ' Ordered by serial number and then certification ID, which fixes the running
                ' numbers given in editRecord.
                wkSQL.AppendLine("ORDER BY ")
                wkSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                wkSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")
            End If

        Catch ex As Exception
            Throw ex
        End Try

        ' Returned after the Try block, so the result is an empty builder for any kind other than
        ' "04" or "06".
        Return wkSQL

    End Function

    ''' <summary>
    ''' SQL文字列リテラル用に単一引用符を二重化する
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing passes through unchanged. The callers use ToString, so values reaching here are
        ' normally not Nothing.
        If value Is Nothing Then
            Return value
        End If
        ' Example: O'Brien becomes O''Brien, which SQL reads back as one quote inside the literal.
        Return value.Replace("'", "''")
    End Function
End Class
