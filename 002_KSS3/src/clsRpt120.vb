' Produces the data for one report layout: a table of approval documents or acceptance notices,
' one row per certification. getReportSyu returns the layout file name for a school type code.
' getPrintSQL_Kyotu builds the shared SELECT that joins application, register, school, founder,
' prefecture and code-master tables. makeTable turns that query's result table, named
' REPORT_TABLE, into a flat report table with fixed columns. It fetches suspension and
' credit-group data for all certifications in batches first, then builds each row. makeTable loads
' its heading words from clsReportcommon.SelectedReport, so that value must be set before it is
' called.
Imports System.Text
''' <summary>
''' 認可書（大臣・都道府県知事）のレポート情報クラス
''' </summary>
''' <remarks>設置廃止認可・設置届受理通知書</remarks>
Public Class clsRpt120

    ''' <summary>レポートテーブル名定数</summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>帳票種別</summary>
    Public Shared REPORT_TYPE As Integer = 1

#Region "取得（静的）"

    ''' <summary>
    ''' レポート情報（書式・種別）の取得
    ''' </summary>
    ''' <param name="ReportSyu">(OUT)帳票種別</param>
    ''' <param name="SelectedReport">(OUT)帳票様式名</param>
    ''' <remarks>SQL+VBで実装（データを取得）</remarks>
    Public Overloads Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String _
                                                , ByVal SchoolShu As String)

        Try
            ' ReportSyu is always set from the shared REPORT_TYPE field, whatever the school code.
            ReportSyu = REPORT_TYPE

            ' Codes 01 and 04 share one layout, and 02 and 03 each have their own; for any other
            ' code SelectedReport is not assigned, so the caller's ByRef value is left as it was.
            If SchoolShu = "01" _
            Or SchoolShu = "04" Then 'National and Govern
                SelectedReport = "KokusiYoshiki12.rdlx"
            ElseIf SchoolShu = "02" Then 'Private
                SelectedReport = "KenrituYoshiki12.rdlx"
            ElseIf SchoolShu = "03" Then 'Cross Government
                SelectedReport = "ItirituYoshiki12.rdlx"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "作成（静的）"

    ''' <summary>
    ''' 帳票データの作成
    ''' </summary>
    ''' <param name="dsReport">帳票データ取得結果dataset</param>
    ''' <returns>帳票データ</returns>
    ''' <remarks>作成したレポート用データテーブルを返す</remarks>
    Public Overloads Shared Function makeTable(ByRef dsReport As DataSet _
                                                , ByVal SchoolShu As String) As DataTable

        Dim reportdata As New DataTable                                                 'レポート格納データテーブル
        Dim kijunZaigakuStr As String                                                        '在学期間編集後文字列
        Dim kijunTeishiStr As String                                                         '停止情報なしの基準日編集後文字列
        Dim kijunTaniStr As String                                                           '単位なしの基準日編集後文字列
        Dim Toukei120_TEISHI() As DataRow                                             '同上（学生停止情報）
        Dim Toukei120_GROUP() As DataRow                                              '同上（履修単位情報）

        Dim word01_str As String = Nothing
        Dim word02_str As String = Nothing
        Dim word03_str As String = Nothing
        Dim word04_str As String = Nothing
        Try

            ' The output table gets the same name that is used to read dsReport, so the report
            ' layout can bind to it by that name.
            reportdata.TableName = C_REPORT_TABLE 'テーブル名「REPORT_TABLE」

            '↓設計書に従い項目追加
            'はじめに、印字処理に必要なフレキシブル項目などを追加。
            reportdata.Columns.Add("WORD01", GetType(String))                       'Flexable 1: 文書番号: 　第
            ' The column order here must match the positional value order in the Rows.Add call
            ' below, because values are matched to columns by position, not by name.
            reportdata.Columns.Add("WORD02", GetType(String))                       'Flexable 2: 　　　　号　　　　
            reportdata.Columns.Add("WORD03", GetType(String))                       'Flexable 3: 　　　　殿
            reportdata.Columns.Add("WORD04", GetType(String))                       'Flexable 4: 　　　　大学に対し　　　　

            reportdata.Columns.Add("SETVALUE10", GetType(String))                   '申請情報.申請文書番号
            reportdata.Columns.Add("SETVALUE9", GetType(String))                    '申請情報.大臣認証年月日
            reportdata.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))         '申請学校名　＋　殿
            reportdata.Columns.Add("SCHOOL_NAME", GetType(String))                  '学校マスタ.学校名称
            reportdata.Columns.Add("NAME", GetType(String))                         '代頭テーブル.代表者名
            reportdata.Columns.Add("SETTISYA_NAME", GetType(String))                '設置者　設置者名称一括
            reportdata.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))  '設置者マスタ.代表者役職　＋　全角スペース２文字　＋　設置者マスタ.代表者名　
            reportdata.Columns.Add("DAIHYO_YAKU", GetType(String))            '代表者役職と代表者名で分割
            reportdata.Columns.Add("DAIHYO_NAME", GetType(String))            '代表者役職と代表者名で分割

            reportdata.Columns.Add("CERTIFICATION_ID", GetType(String))             '認定コード
            reportdata.Columns.Add("CODE_NAME", GetType(String))                    '課程名称(課程区分は除く）
            reportdata.Columns.Add("TDFK_NAME", GetType(String))                    '都道府県名称
            reportdata.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))          '私立学校担当課・部名称
            reportdata.Columns.Add("SHIRITSU_TEL_NO", GetType(String))              '私立学校担当課・部TEL
            reportdata.Columns.Add("CHIJI", GetType(String))                        '知事
            reportdata.Columns.Add("CHIJI_NAME", GetType(String))                   '知事名
            reportdata.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))    '都道府県名称　＋　｢立｣　＋　学校名称
            reportdata.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))      '学校マスタ.代表者役職　＋　全角スペース２文字　＋　学校マスタ.代表者　
            reportdata.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))      '教育委員会名称
            reportdata.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))          '公立学校担当者課・部名称
            reportdata.Columns.Add("KOURITSU_TEL_NO", GetType(String))              '公立学校担当者課・部TEL
            reportdata.Columns.Add("REASON_CNV", GetType(String))                   '申請理由
            reportdata.Columns.Add("DATE1_CNV", GetType(String))                    '廃止予定年月日/中止年月日
            reportdata.Columns.Add("ZANKIKAN_CNV", GetType(String))                 '　　　　　　　/　　　  　  残期間　　　　　月
            reportdata.Columns.Add("ALL_UNITS_CNV", GetType(String))                '　　　　　　　/　　　　　　　　　全ての単位修得消滅年月日　　　　　　　　年　　　　　　　　月　　　　　　　　日
            reportdata.Columns.Add("TEISHIKIKAN_CNV", GetType(String))              '停止期間と停止理由一括
            reportdata.Columns.Add("CREDIT_REGISTER_UNITS_CNV", GetType(String))    '履修中であり、単位修了に必要な残りの単位と登録無効になった科目一覧一括

            'WORD01〜WORD04の初期設定文字列を取得
            word01_str = Nothing
            word02_str = Nothing
            word03_str = Nothing
            word04_str = Nothing
            ' Loads the word settings for the layout currently held in
            ' clsReportcommon.SelectedReport; the GetIniWord calls below read from what this
            ' loads.
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            ' WORD01, WORD02 and WORD04 are fetched with no substitution values, so they are the
            ' same for every school type.
            word01_str = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")  '文書番号：　第
            word02_str = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "") '　　　　号　　　　
            word04_str = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")   '　　　　大学に対し

            If SchoolShu = "01" _
            Or SchoolShu = "04" Then 'National and Govern

                ' WORD03 is built once from the first input row's CHIJI and repeated on every
                ' output row; this reads Rows(0), so an empty input table fails here for codes 01
                ' and 04.
                word03_str = clsReportcommon.GetIniWord("WORD03", _
                                                        dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString, "", "", "", "")
            ElseIf SchoolShu = "02" _
            Or SchoolShu = "03" Then 'Private and Cross Government
                ' For codes 02 and 03 the first row's KYOUIKU_IINKAI_NAME is used instead; for any
                ' other code word03_str stays Nothing and the first row is not read.
                word03_str = clsReportcommon.GetIniWord("WORD03", _
                                                        dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")
            End If

            '↓複数レコードとなるデータは、高速化のため、先にクエリ実行
            '1)まず、認定判定と異動日付に該当するデータを認定コード別に一括取得して設定する。

            Dim tblCertifications_TEISHI As DataTable 'Datatable for Certifications list for Teishi Info
            Dim tblCertifications_GROUP As DataTable 'DataTable for Certifications list for Group Units
            Dim GeneralArrayList As New ArrayList ' ArrayList of all CERTIFICATION_IDs (used for Teishi)
            Dim Cert120GroupArrayList As New ArrayList ' ArrayList of Certification IDs requiring group units
            ' Collects every certification ID for the suspension query, and only those with
            ' CREDIT_FLAG "1" for the credit-group query. Every ID added to the group list is also
            ' added to the general list. The loop therefore stops only when the group list holds
            ' more than 999 IDs.
            For Each row120 As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows

                'リーダーの次のレコードのデータを参照する
                GeneralArrayList.Add(row120("CERTIFICATION_ID").ToString)

                'If the Field 'CREDIT_FLAG' in SELECT is Equal to '1' then add certification ID to ArrayList of Group cert IDs
                If (row120("CREDIT_FLAG").ToString = "1") Then
                    Cert120GroupArrayList.Add(row120("CERTIFICATION_ID").ToString)
                End If

                ' If Rishu array list size is greater than 999 and GeneralArrayList size is greater than 999 quit loop
                ' This is essential as fields CERTIFICATION_IDs is a 999 list limit in a Where clause.
                If (Cert120GroupArrayList.Count > 999) And (GeneralArrayList.Count > 999) Then Exit For ' Quit Loops if array list size is greater than 999

            Next
            ' Get Teishi Data
            tblCertifications_TEISHI = New DataTable
            ' One query covers all collected IDs, and the per-row lookups below work on this table
            ' instead of querying once per certification.
            tblCertifications_TEISHI = clsCommon.getTeishiForReports(GeneralArrayList) ' Refers table '改善_T_TEISHI
            '' Get Rishu Data
            tblCertifications_GROUP = New DataTable  ' If this is not declared a "System.ArgumentNullException" is thrown

            ' The group query runs only when at least one row has CREDIT_FLAG "1"; otherwise the
            ' empty table created above is kept, and the per-row branch that reads it is never
            ' taken.
            If (Cert120GroupArrayList.Count > 0) Then
                tblCertifications_GROUP = clsCommon.getGroupForReports(Cert120GroupArrayList)
            End If
            ' The ID lists are not needed after both batch queries have run.
            GeneralArrayList = Nothing
            Cert120GroupArrayList = Nothing

            '↓取得用のデータを取得して設定する。
            For Each rowRpt As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows

                '2)次に、在学期間を設定する。
                ' If the date is valid the Zaigaku string is built, otherwise "-" dash is printed.
                kijunZaigakuStr = String.Empty
                ' DATE1 must be non-empty and parse as a date to be formatted with SETVALUE5;
                ' otherwise the column shows "-" instead of failing.
                If (Not String.IsNullOrEmpty(rowRpt("DATE1").ToString) AndAlso IsDate(rowRpt("DATE1").ToString)) Then ' If date is valid, else print dash.
                    kijunZaigakuStr = clsCommon.getZaigakuStrForReports(rowRpt("DATE1").ToString, rowRpt("SETVALUE5").ToString)
                Else
                    kijunZaigakuStr = "-"
                End If

                '基準日付以降に停止期間のある科目の科目名称「科目の名称（略称）＋回数」を一行ずつ取得し、「停止期間と停止理由」に設定する
                '一つの項目へ空かないと見た目が汚くなるため一つの項目へ詰め込む
                Toukei120_TEISHI = clsCommon.getTeishiInfoForReports(tblCertifications_TEISHI, rowRpt("CERTIFICATION_ID").ToString)
                ' The suspension text is built for every row, including rows with no matching
                ' suspension records in the batch table.
                kijunTeishiStr = clsCommon.getTeishiStrForReports(Toukei120_TEISHI, rowRpt("SETVALUE5").ToString)


                '3)次に履修単位数を取得する。← SQL文で単位数は計算済み。
                '単位数が表示される段階で許可する認定なので、Credit_flagのelseは行わない
                'ここはほぼ移植ですが、登録無効となった科目がなくても必要な単位が存在する可能性がある為
                'それを上記elseにて表示してしまうとおかしな表と成ってしまう
                'そのため、if内部全てを移動
                If rowRpt("CREDIT_FLAG").ToString = "1" Then  '履修中の単位数があればコンマで区切られた単位の一覧が返ってくる。
                    ' Only rows flagged with CREDIT_FLAG "1" look up credit groups, which matches
                    ' the IDs sent to the group query above.
                    Toukei120_GROUP = clsCommon.getGroupInfoForReports(tblCertifications_GROUP, rowRpt("CERTIFICATION_ID").ToString)
                    kijunTaniStr = clsCommon.getRishuTaniStrForReports(Toukei120_GROUP, rowRpt("SETVALUE5").ToString)
                Else
                    ' Rows without the flag always print "-" for the credit column, even if group
                    ' data exists for them.
                    kijunTaniStr = "-"
                End If

                'レポートテーブル（登録されていれば定数に）に設定する。
                reportdata.Rows.Add(word01_str, word02_str, word03_str, word04_str _
                                    , rowRpt("SETVALUE10").ToString _
                                    , clsWarekiCommon.str2Wareki(CType(rowRpt("SETVALUE9").ToString, Date), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                    , rowRpt("SCHOOL_NAME").ToString & "　" & rowRpt("NAME").ToString & " 殿" _
                                    , rowRpt("SCHOOL_NAME").ToString _
                                    , rowRpt("NAME").ToString _
                                    , rowRpt("SETTISYA_NAME").ToString _
                                    , rowRpt("DAIHYO_YAKU").ToString & "　　" & rowRpt("DAIHYO_NAME").ToString _
                                    , rowRpt("DAIHYO_YAKU").ToString _
                                    , rowRpt("DAIHYO_NAME").ToString _
                                    , rowRpt("CERTIFICATION_ID").ToString _
                                    , rowRpt("CODE_NAME").ToString.Substring(1) _
                                    , rowRpt("TDFK_NAME").ToString _
                                    , rowRpt("SHIRITSU_TANTO_NAME").ToString _
                                    , rowRpt("SHIRITSU_TEL_NO").ToString _
                                    , rowRpt("CHIJI").ToString _
                                    , rowRpt("CHIJI_NAME").ToString _
                                    , rowRpt("TDFK_NAME").ToString & "立" & rowRpt("SCHOOL_NAME").ToString _
                                    , rowRpt("YAKUSYOKU").ToString & "　　" & rowRpt("DAIHYOSYA").ToString _
                                    , rowRpt("KYOUIKU_IINKAI_NAME").ToString _
                                    , rowRpt("KOURITSU_TANTO_NAME").ToString _
                                    , rowRpt("KOURITSU_TEL_NO").ToString _
                                    , rowRpt("REASON").ToString _
                                    , kijunZaigakuStr _
                                    , clsReportcommon.convReportDispMonth(rowRpt("SETVALUE2").ToString) _
                                    , clsReportcommon.convReportDispUnits(rowRpt("SETVALUE3").ToString) _
                                    , kijunTeishiStr _
                                    , kijunTaniStr)
            Next
        Catch ex As Exception
            ' Any failure while building the table, including the casts and substring above, is
            ' passed on to the caller, and no partial table is returned.
            Throw ex
        End Try

        ' The caller gets one report row per input row, in the order the query returned them.
        Return reportdata
    End Function


    ' Regions below return field list and sql only for common fields for all three type of schools.
    ' The record selection filters and ini file for word substitutions 
    ' and any difference in the SQL Statement for different types of schools,
    ' is upto individual Modules, Sub-Modules or SQL etc that calls this function.

#End Region

    ''' <summary>
    ''' 印刷用SQL文取得（共通）
    ''' </summary>
    ''' <param name="param">パラメータ</param>
    ''' <returns>印刷用SQL文</returns>
    ''' <remarks>国・公・私共通SQL</remarks>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        Dim SQL As New StringBuilder

        Try
            'SELECT
            SQL.AppendLine("SELECT ")

            '申請情報.申請文書番号, 申請情報.大臣認証年月日
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            ' These SELECT columns are read by name in makeTable, so renaming or aliasing any of
            ' them needs the same change there.
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")

            SQL.AppendLine("M_TDFK.TDFK_NAME, ")
            SQL.AppendLine("M_TDFK.CHIJI, ")
            SQL.AppendLine("M_TDFK.CHIJI_NAME, ")
            SQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            SQL.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            SQL.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            SQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            SQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")

            SQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            SQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            SQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            SQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            ' Both course and school-type code masters add a column named CODE_NAME without an
            ' alias, while makeTable reads a single CODE_NAME column.
            SQL.AppendLine("M_CODE_1.CODE_NAME, ")
            SQL.AppendLine("M_CODE_2.CODE_NAME, ")
            SQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            SQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            SQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            SQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            ' The REASON alias is the name makeTable reads for the REASON_CNV column.
            SQL.AppendLine("M_CODE_3.CODE_NAME AS REASON, ")
            SQL.AppendLine("T_JKSDAITYO_BASE.DATE1, ")
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE4, ")
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE2, ")
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE3, ")
            ' CREDIT_FLAG decides in makeTable which certifications get credit-group data.
            SQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_FLAG, ")
            ' SETVALUE5 is passed to all three string builders in makeTable; it is the last
            ' column, so it has no trailing comma.
            SQL.AppendLine("T_SHINSEIINFO.SETVALUE5 ")

            'FROM
            SQL.AppendLine("FROM ")

            ' Seven leading parentheses close one per join in the following blocks, so every join
            ' but the last is wrapped; adding or removing a join means adjusting this count.
            SQL.AppendLine("(((((((T_JKSDAITYO_BASE ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("T_STATE_MANAGE ")
            SQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            SQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            SQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            SQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            SQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            SQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            SQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            ' Each code-master join is limited to one category, so a code value joins to just one
            ' name per category.
            SQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            SQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")

            SQL.AppendLine("INNER JOIN ")
            SQL.AppendLine("MASTERDB.M_CODE AS M_CODE_3 ")
            SQL.AppendLine("ON T_SHINSEIINFO.SETVALUE = M_CODE_3.CODE_VALUE AND ((M_CODE_3.CATEGORY_CODE)='0026') ")

            '""の前にスペースを入れて、一列に出力したときにスペースが入るようにする
            SQL.AppendLine("WHERE ")
            ' param positions 0 to 3 must hold TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE; each
            ' value has single quotes doubled before being placed inside the quoted literal.
            SQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")                 '01:TDFK_ID
            SQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")           '02:SCHOOL_SYU
            SQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")            '03:SCHOOL_ID
            SQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")               '04:COURSE
            ' The target year comes from the shared processing year in clsDefine, not from param.
            SQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")    '処理年度
            ' Only when bflg is True is param(4) read, so param needs five entries in that case
            ' and four otherwise.
            If bflg = True Then
                SQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")         '05:SERIAL_NUMBER
            End If
            ' Only applications of kind '06' in status '3' are selected, whatever the other
            ' filters.
            SQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ") '06:APPLY_KUBUN 06:認定
            SQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3')) ") '07:STATUS 3:FINAL

            'ORDER BY
            SQL.AppendLine("ORDER BY ")
            ' Results are ordered by serial number and then certification ID, and makeTable keeps
            ' this order in its output rows.
            SQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            SQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' The statement is returned as a StringBuilder, so the caller can append to it before
        ' running it.
        Return SQL

    End Function

End Class
