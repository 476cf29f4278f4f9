Imports GrapeCity.ActiveReports
Imports System.Data.SQLite
Imports KSS3.clsCommon

Partial Public Class clsReportcommon

    '/*==================================================================================================================*/
    '/* 名称 MakeTable                                                                                             */
    '/*                                                                                                                  */
    '/* 機能                                                                                                             */
    '/*      帳票用データテーブル作成                                                                                    */
    '/* 構文                                                                                                             */
    '/*      ADO.net形式のコレクションをセットする                                                                       */
    '/* 戻り値                                                                                                           */
    '/*      無し                                                                                                        */
    '/* 引数                                                                                                             */
    '/*      strREPORT_ID        I   帳票ID                                                                              */
    '/*      dsReport            I   データセット                                                                        */
    '/*                                                                                                                  */
    '/* 機能説明                                                                                                         */
    '/*                                                                                                                  */
    '/*==================================================================================================================*/
    Public Shared Sub makeTable(ByVal strREPORT_ID As String _
                                , ByRef dsReport As DataSet)
        '-------------------------------------------------- 一次処理 --------------------------------------------------
        Const THIS_METHOD_NAME As String = "[clsReportCommon] makeTable"

        '-------------------------------------------------- 二次処理 --------------------------------------------------
        Try
            ' Apart from its two arguments, this method reads shared state that must already be
            ' set: strSchoolSyu picks the layout, SelectedReport picks the wording, and param1(5)
            ' switches the SETVALUE9/SETVALUE10 override. The result is left in the shared
            ' InvoiceTable, not returned. Rows of dsReport can be changed on the way.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, THIS_METHOD_NAME & "：開始", Nothing)
            ' The full ID goes to the debug log, while only its last three characters choose the
            ' case below. Two IDs that differ only before those characters therefore appear
            ' separately in the log yet build the same table.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " & strREPORT_ID, Nothing)

            ' dr points at the current source row and is reassigned on each pass. Writes through
            ' dr change dsReport itself. i is reused both for the loops that build columns and for
            ' the row loops; each For statement resets it.
            Dim dr As DataRow
            ' The per-slot loops inside the row loops declare their own j, and the page padding
            ' uses its own ix, so neither of them changes i while a row loop over dsReport is
            ' running.
            Dim i As Integer

            ' InvoiceTable is a shared field, so each call replaces it. The early-exit and
            ' unlisted IDs leave this new table with no columns, no rows and no TableName. The
            ' builder cases further down discard it in favour of their own table.
            InvoiceTable = New DataTable

            ' Only the last three characters of strREPORT_ID are compared. Any leading part of the
            ' ID is ignored, and a REPORT_ID_ constant is reached only when it equals those three
            ' characters exactly.
            Select Case Right(strREPORT_ID, 3)
                ' These IDs share one layout of eight text columns, and the eight values of each
                ' Rows.Add below fill them in order: the addressee, the school name, the school
                ' type text, the two frmCMFO010001 values, then the three addresses. At most one
                ' output row is produced.
                Case REPORT_ID_011, REPORT_ID_013, REPORT_ID_151, REPORT_ID_21, REPORT_ID_251, REPORT_ID_252
                    '起案書
                    InvoiceTable.Columns.Add("DESTINATION", GetType(String))
                    ' Second position, copied as text from the source SCHOOL_NAME with no other
                    ' change.
                    InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                    ' Filled from the source row's own SCHOOL_SYU column. That value is separate
                    ' from the strSchoolSyu field that picks the branch below, and the two are
                    ' never compared here.
                    InvoiceTable.Columns.Add("SCHOOL_SYU", GetType(String))
                    ' Fourth position. frmCMFO010001.strSettisya is read as it stands when the row
                    ' is added, so it has to be set before makeTable is called. Every branch
                    ' passes it in the same place.
                    InvoiceTable.Columns.Add("SETTISYA", GetType(String))
                    ' Fifth position, from frmCMFO010001.strSchoolSyuKatei, passed on as it is
                    ' with no check in this method.
                    InvoiceTable.Columns.Add("SCHOOL_SYU_KATEI", GetType(String))
                    ' ADDRESS1 to ADDRESS3 take positions six to eight. They receive the source
                    ' values after the blank check below, so a blank or DBNull address arrives as
                    ' one half-width space.
                    InvoiceTable.Columns.Add("ADDRESS1", GetType(String))
                    InvoiceTable.Columns.Add("ADDRESS2", GetType(String))
                    InvoiceTable.Columns.Add("ADDRESS3", GetType(String))
                    ' The name is set before Rows(0) is read. If that read raises, the rethrown
                    ' error leaves the shared InvoiceTable with these eight named columns and no
                    ' row.
                    InvoiceTable.TableName = "REPORT_TABLE"
                    ' Only the first source row is used for this group, and any further rows are
                    ' ignored. An empty REPORT_TABLE makes Rows(0) raise an error, so this group
                    ' needs at least one row.
                    dr = dsReport.Tables("REPORT_TABLE").Rows(0)

                    '未入力項目は半角スペースで埋める
                    If dr("ADDRESS1").ToString = "" Then
                        ' The space is written into the source row itself, so dsReport keeps it
                        ' after the call. A DBNull address also reads as "" through ToString and
                        ' is replaced the same way. An address that already holds spaces is left
                        ' as it is.
                        dr("ADDRESS1") = " "
                    End If
                    If dr("ADDRESS2").ToString = "" Then
                        ' Each address is tested on its own, so a filled ADDRESS1 does not stop
                        ' ADDRESS2 from being padded.
                        dr("ADDRESS2") = " "
                    End If
                    If dr("ADDRESS3").ToString = "" Then
                        ' All three writes happen before the school-type test. They therefore
                        ' change dsReport even when strSchoolSyu matches no branch and no output
                        ' row is added.
                        dr("ADDRESS3") = " "
                    End If

                    ' The addressee comes from CHIJI for "01" and "04", and from
                    ' KYOUIKU_IINKAI_NAME for "02" and "03". Each is followed by a full-width
                    ' space and 殿. Any other strSchoolSyu leaves the table with columns but no
                    ' row. SETTISYA and SCHOOL_SYU_KATEI come from shared fields of frmCMFO010001,
                    ' not from the query row.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '県：01 市区町村：04
                        InvoiceTable.Rows.Add(dr("CHIJI").ToString & "　殿" _
                                            , dr("SCHOOL_NAME").ToString _
                                            , dr("SCHOOL_SYU").ToString _
                                            , frmCMFO010001.strSettisya _
                                            , frmCMFO010001.strSchoolSyuKatei _
                                            , dr("ADDRESS1").ToString _
                                            , dr("ADDRESS2").ToString _
                                            , dr("ADDRESS3").ToString)
                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Rows.Add(dr("KYOUIKU_IINKAI_NAME").ToString & "　殿" _
                                    , dr("SCHOOL_NAME").ToString _
                                    , dr("SCHOOL_SYU").ToString _
                                    , frmCMFO010001.strSettisya _
                                    , frmCMFO010001.strSchoolSyuKatei _
                                    , dr("ADDRESS1").ToString _
                                    , dr("ADDRESS2").ToString _
                                    , dr("ADDRESS3").ToString)
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Rows.Add(dr("KYOUIKU_IINKAI_NAME").ToString & "　殿" _
                                            , dr("SCHOOL_NAME").ToString _
                                            , dr("SCHOOL_SYU").ToString _
                                            , frmCMFO010001.strSettisya _
                                            , frmCMFO010001.strSchoolSyuKatei _
                                            , dr("ADDRESS1").ToString _
                                            , dr("ADDRESS2").ToString _
                                            , dr("ADDRESS3").ToString)
                    End If

                ' These IDs return with InvoiceTable as the empty table created above. Nothing in
                ' dsReport is read or changed for them.
                Case REPORT_ID_012, REPORT_ID_014, REPORT_ID_152
                    ' Leaving here also skips every setIniData call, so this method loads no ini
                    ' wording for these IDs.
                    Exit Sub
                ' Four fixed words come first, then the row fields. With strSchoolSyu "01" or "04"
                ' that makes 19 columns (4 + 15), with "02" 14 (4 + 10) and with "03" 15 (4 + 11).
                ' Each Rows.Add passes exactly that many values.
                Case REPORT_ID_03
                    '指定日通知書（様式３）
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    ' WORD01 to WORD04 sit at positions one to four in every branch and are filled
                    ' by str1 to str4 in the same order.
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing
                    ' Each of these starts as Nothing but is assigned from GetIniWord before any
                    ' branch reads it, so the Nothing start value never reaches a row.
                    Dim str2 As String = Nothing
                    Dim str3 As String = Nothing
                    Dim str4 As String = Nothing

                    ' Every GetIniWord call in this method comes after a
                    ' setIniData(SelectedReport) call in the same case, and any new word should
                    ' keep that order. The wording is selected through SelectedReport, which is a
                    ' separate value from strREPORT_ID.
                    setIniData(SelectedReport)
                    ' These four words take no row values, so each is read once and repeated on
                    ' every output row.
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    ' As with WORD01, the five trailing arguments are empty, so this word takes
                    ' nothing from the source data.
                    str2 = GetIniWord("WORD02", "", "", "", "", "")
                    str3 = GetIniWord("WORD03", "", "", "", "", "")
                    str4 = GetIniWord("WORD04", "", "", "", "", "")

                    ' Rows.Add fills columns by position, not by name. In every branch the column
                    ' list and the value list in Rows.Add must keep the same order. Moving one
                    ' column shifts every later value into the wrong field, and passing more
                    ' values than there are columns makes Rows.Add raise an error. If strSchoolSyu
                    ' is none of the four codes, the table keeps only the four WORD columns and
                    ' gets no rows.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '禁止／停止一覧：01都道府県，04市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        ' DECIDE_DAY, at position six, holds the text returned by str2Wareki
                        ' rather than the source date, so anything bound to this column sees the
                        ' converted form.
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        ' Position eight. Of the three layouts in this case, only "01"/"04"
                        ' carries SCHOOL_SYU and COURSE.
                        InvoiceTable.Columns.Add("SCHOOL_SYU", GetType(String))
                        InvoiceTable.Columns.Add("COURSE", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' CHIJI and CHIJI_NAME are separate columns here, at positions 11 and 12.
                        ' The REPORT_ID_45 case further down joins the two into one column.
                        InvoiceTable.Columns.Add("CHIJI", GetType(String))
                        InvoiceTable.Columns.Add("CHIJI_NAME", GetType(String))
                        ' Position 13, copied as text. CODE_NAME follows at position 14 and
                        ' receives the shortened source text.
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        ' TDFK_NAME, at position 16, appears only in the "01"/"04" layout of this
                        ' notice.
                        InvoiceTable.Columns.Add("TDFK_NAME", GetType(String))
                        ' Fed from the source START_DT column, not from a column named
                        ' START_DT_CNV. It is formatted with e02GgYyMm, which differs from the
                        ' e01GgYyMmDd format used for DECIDE_DAY.
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        ' The "01"/"04" layout ends with SHIRITSU_TANTO_NAME and SHIRITSU_TEL_NO,
                        ' while "02" and "03" end with KOURITSU_TANTO_NAME and KOURITSU_TEL_NO.
                        ' The source rows for each school type must carry the pair that its branch
                        ' reads, because dr with an unknown column name raises an error.
                        InvoiceTable.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TEL_NO", GetType(String))

                        ' TableName is set only inside a matching branch. With any other
                        ' strSchoolSyu the table keeps its four WORD columns and has no name.
                        InvoiceTable.TableName = "REPORT_TABLE"
                        ' An empty source table gives an output table with columns and no rows,
                        ' because nothing in this case reads Rows(0).
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            ' Source rows are copied in their existing order, one output row each,
                            ' with no sorting or filtering.
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' DECIDE_DAY and START_DT must hold text that CDate can parse in every
                            ' row. A DBNull turns into "" and makes CDate raise an error, which
                            ' stops the whole print. DECIDE_DAY is formatted with e01GgYyMmDd and
                            ' START_DT with e02GgYyMm. CODE_NAME loses its first character through
                            ' Substring(1), so it must be at least one character long; for
                            ' example, "1ABC" prints as "ABC".
                            InvoiceTable.Rows.Add(str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("SCHOOL_SYU").ToString _
                                                    , dr("COURSE").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("CHIJI").ToString _
                                                    , dr("CHIJI_NAME").ToString _
                                                    , dr("CERTIFICATION_ID").ToString _
                                                    , dr("CODE_NAME").ToString.Substring(1) _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , dr("TDFK_NAME").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                                    , dr("SHIRITSU_TANTO_NAME").ToString _
                                                    , dr("SHIRITSU_TEL_NO").ToString)
                        Next

                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        ' Compared with "01"/"04", the "02" layout drops SCHOOL_SYU, COURSE,
                        ' CHIJI, CHIJI_NAME, SETTISYA_NAME and TDFK_NAME, and adds
                        ' KYOUIKU_IINKAI_NAME at position nine.
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        ' In this layout START_DT_CNV is position 12, and the two KOURITSU_
                        ' columns close the row at positions 13 and 14.
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        ' This is the same per-row pass as in the "01"/"04" branch; only the
                        ' columns read from the source row differ.
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' Fourteen values for the fourteen columns above, in the same order.
                            InvoiceTable.Rows.Add(str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                    , dr("CERTIFICATION_ID").ToString _
                                                    , dr("CODE_NAME").ToString.Substring(1) _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                                    , dr("KOURITSU_TANTO_NAME").ToString _
                                                    , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        ' The "03" layout is the "02" layout with SETTISYA_NAME added after
                        ' CODE_NAME, at position 12, for 15 columns in all.
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' Here SETTISYA_NAME comes from the source row, whereas the first
                            ' group of IDs takes its SETTISYA value from
                            ' frmCMFO010001.strSettisya.
                            InvoiceTable.Rows.Add(str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                    , dr("CERTIFICATION_ID").ToString _
                                                    , dr("CODE_NAME").ToString.Substring(1) _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                                    , dr("KOURITSU_TANTO_NAME").ToString _
                                                    , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    End If


                ' Eight fixed columns come first: six WORD columns, REGISTER_ID and
                ' CERTIFICATION_ID. The branches add 13 columns for "01"/"04" and for "02", making
                ' 21, and 11 for "03", making 19.
                Case REPORT_ID_04
                    '留意事項通知書（様式４）
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))
                    InvoiceTable.Columns.Add("WORD05", GetType(String))
                    ' The WORD06 column receives str6, whose ini key and arguments change with the
                    ' school type and, for "02", "03" and "04", with each row.
                    InvoiceTable.Columns.Add("WORD06", GetType(String))
                    ' REGISTER_ID and CERTIFICATION_ID sit directly after the six WORD columns.
                    ' They match the seventh and eighth values of every Rows.Add in this case.
                    InvoiceTable.Columns.Add("REGISTER_ID", GetType(String))
                    InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing
                    Dim str2 As String = Nothing
                    Dim str3 As String = Nothing
                    Dim str4 As String = Nothing
                    Dim str5 As String = Nothing
                    ' str6 starts as Nothing and is given its value inside each row loop before
                    ' Rows.Add reads it.
                    Dim str6 As String = Nothing

                    ' One load serves the whole case, including the per-row WORD06 and WORD07
                    ' lookups in the loops below.
                    setIniData(SelectedReport)
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    str2 = GetIniWord("WORD02", "", "", "", "", "")
                    str3 = GetIniWord("WORD03", "", "", "", "", "")
                    str4 = GetIniWord("WORD04", "", "", "", "", "")
                    ' The sixth word is not read here because it takes values from the current
                    ' row. str6 is looked up inside each row loop instead.
                    str5 = GetIniWord("WORD05", "", "", "", "", "")

                    ' This notice uses CBUNSYO_NO_NG in every branch, where the REPORT_ID_03
                    ' notice uses CBUNSYO_NO_OK, so the source rows must supply the matching
                    ' column.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '禁止／停止一覧：01都道府県，04市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' Positions 13 to 15 hold CHIJI, CHIJI_NAME and KYOUIKU_IINKAI_NAME side
                        ' by side. Of the three layouts in this case, only this one carries all
                        ' three.
                        InvoiceTable.Columns.Add("CHIJI", GetType(String))
                        InvoiceTable.Columns.Add("CHIJI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        ' REASON, at position 16, and APPEAL_KIKAN, at position 19, are copied as
                        ' text with no conversion.
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        ' This column receives three source columns joined together.
                        ' SHOUCHOU_KYOKU_NAME and SHOUCHOU_BUMON_NAME have no output column of
                        ' their own.
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        ' The fixed words str1 to str5 are reused on every pass; only str6 is
                        ' recomputed for each row.
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' For "01", the sixth word is ini WORD07 with no row values. For "04",
                            ' it is ini WORD06 built from this row's TDFK_NAME,
                            ' KYOUIKU_IINKAI_NAME and CHIJI. Both land in the WORD06 column.
                            If strSchoolSyu = "01" Then
                                ' WORD07 ignores the row, so for "01" every output row gets the
                                ' same text even though the lookup repeats on each pass.
                                str6 = GetIniWord("WORD07", "", "", "", "", "")
                            Else
                                ' This Else only ever handles "04", because the enclosing If
                                ' admits just "01" and "04".
                                str6 = GetIniWord("WORD06", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")
                            End If

                            ' The SYOUCHOU_NAME column joins SYOUCHOU_NAME, SHOUCHOU_KYOKU_NAME
                            ' and SHOUCHOU_BUMON_NAME with no separator. An empty part simply
                            ' drops out; for example, "A", "" and "C" print as "AC".
                            InvoiceTable.Rows.Add(str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , str5 _
                                                    , str6 _
                                                    , dr("REGISTER_ID").ToString _
                                                    , dr("CERTIFICATION_ID").ToString _
                                                    , dr("CBUNSYO_NO_NG").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("CHIJI").ToString _
                                                    , dr("CHIJI_NAME").ToString _
                                                    , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                    , dr("REASON").ToString _
                                                    , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                                    , dr("SHOUCHOU_TEL_NO").ToString _
                                                    , dr("APPEAL_KIKAN").ToString _
                                                    , dr("SHIRITSU_TANTO_NAME").ToString _
                                                    , dr("SHIRITSU_TEL_NO").ToString)
                        Next

                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "02" puts SETTISYA_NAME at position 13, before KYOUIKU_IINKAI_NAME and
                        ' CHIJI, and has no CHIJI_NAME column.
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CHIJI", GetType(String))
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        ' KOURITSU_TANTO_NAME and KOURITSU_TEL_NO take positions 20 and 21, where
                        ' "01"/"04" has the SHIRITSU_ pair.
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' For "02", the sixth word is always ini WORD06. It is looked up per
                            ' row because its arguments come from the current row.
                            str6 = GetIniWord("WORD06", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")

                            ' Twenty-one values for twenty-one columns; the joined SYOUCHOU text
                            ' is the 17th.
                            InvoiceTable.Rows.Add(str1 _
                                                   , str2 _
                                                   , str3 _
                                                   , str4 _
                                                   , str5 _
                                                   , str6 _
                                                   , dr("REGISTER_ID").ToString _
                                                   , dr("CERTIFICATION_ID").ToString _
                                                   , dr("CBUNSYO_NO_NG").ToString _
                                                   , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                   , dr("SCHOOL_NAME").ToString _
                                                   , dr("NAME").ToString _
                                                   , dr("SETTISYA_NAME").ToString _
                                                   , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                   , dr("CHIJI").ToString _
                                                   , dr("REASON").ToString _
                                                   , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                                   , dr("SHOUCHOU_TEL_NO").ToString _
                                                   , dr("APPEAL_KIKAN").ToString _
                                                   , dr("KOURITSU_TANTO_NAME").ToString _
                                                   , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "03" keeps only KYOUIKU_IINKAI_NAME of the authority columns, at
                        ' position 13. CHIJI, CHIJI_NAME and SETTISYA_NAME are not output.
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' Although "03" has no CHIJI column, this lookup still reads CHIJI and
                            ' TDFK_NAME from the source row, so the source must hold both.
                            str6 = GetIniWord("WORD06", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")

                            ' Nineteen values for the nineteen columns of this layout.
                            InvoiceTable.Rows.Add(str1 _
                                                   , str2 _
                                                   , str3 _
                                                   , str4 _
                                                   , str5 _
                                                   , str6 _
                                                   , dr("REGISTER_ID").ToString _
                                                   , dr("CERTIFICATION_ID").ToString _
                                                   , dr("CBUNSYO_NO_NG").ToString _
                                                   , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                   , dr("SCHOOL_NAME").ToString _
                                                   , dr("NAME").ToString _
                                                   , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                   , dr("REASON").ToString _
                                                   , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                                   , dr("SHOUCHOU_TEL_NO").ToString _
                                                   , dr("APPEAL_KIKAN").ToString _
                                                   , dr("KOURITSU_TANTO_NAME").ToString _
                                                   , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    End If

                ' Five WORD columns come first, then 12 branch columns for "01"/"04" (17 in all),
                ' 13 for "02" (18) and 12 for "03" (17).
                Case REPORT_ID_06
                    '禁止停止通知書（様式６）
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))
                    ' There are five WORD columns, filled from str1, str2, str3, str5 and str7.
                    ' Column WORD04 gets the ini WORD04 text held in str5, and column WORD05 gets
                    ' the ini WORD05 text held in str7. The variable numbers do not follow the
                    ' column names; only position decides where each value lands.
                    InvoiceTable.Columns.Add("WORD05", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing        '日付
                    Dim str2 As String = Nothing        '翁御前

                    ' str3 starts as Nothing and is set from the first source row in every
                    ' branch's loop before it is read.
                    Dim str3 As String = Nothing
                    Dim str5 As String = Nothing        '本文
                    Dim str7 As String = Nothing        '後文

                    ' WORD03 is not read here because its argument depends on the school type. It
                    ' is looked up inside each loop.
                    setIniData(SelectedReport)
                    ' WORD01 and WORD02 take no arguments and are shared by every row of every
                    ' branch.
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    str2 = GetIniWord("WORD02", "", "", "", "", "")
                    str5 = GetIniWord("WORD04", "", "", "", "", "")          '本文
                    str7 = GetIniWord("WORD05", "", "", "", "", "")          '後文

                    ' In "01"/"04", SETTISYA_NAME and the joined representative come straight from
                    ' the source row at positions 10 and 11.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '禁止／停止一覧：01都道府県，04市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        ' TDFK_NAME at position 14 comes before START_DT_CNV. "03" has no TDFK
                        ' column, and "02" has two.
                        InvoiceTable.Columns.Add("TDFK_NAME", GetType(String))
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' The argument comes from Rows(0), not from the current row. Every
                            ' output row therefore carries the first row's CHIJI in WORD03, even
                            ' when later rows hold a different value. Re-reading it in each pass
                            ' gives the same text every time.
                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("CHIJI").ToString, "", "", "", "")

                            ' DAIHYO_YAKU and DAIHYO_NAME are joined with two full-width spaces
                            ' into the single DAIHYO_YAKU_AND_DAIHYO_NAME column.
                            InvoiceTable.Rows.Add(str1 _
                                            , str2 _
                                            , str3 _
                                            , str5 _
                                            , str7 _
                                            , dr("CBUNSYO_NO_OK").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                            , dr("SCHOOL_NAME").ToString _
                                            , dr("NAME").ToString _
                                            , dr("SETTISYA_NAME").ToString _
                                            , dr("DAIHYO_YAKU").ToString & "　　" & dr("DAIHYO_NAME").ToString _
                                            , dr("CERTIFICATION_ID").ToString _
                                            , dr("CODE_NAME").ToString.Substring(1) _
                                            , dr("TDFK_NAME").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                            , dr("SHIRITSU_TANTO_NAME").ToString _
                                            , dr("SHIRITSU_TEL_NO").ToString)
                        Next

                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' In "02", position ten holds TDFK_NAME, 立 and SCHOOL_NAME joined, and
                        ' position 11 repeats TDFK_NAME alone.
                        InvoiceTable.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("TDFK_NAME", GetType(String))
                        ' Position 12. The column name stays DAIHYO_YAKU_AND_DAIHYO_NAME here, so
                        ' it does not change with the school type even though its source columns
                        ' do.
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        ' KYOUIKU_IINKAI_NAME sits at position 15, after CODE_NAME. In "03" it
                        ' comes before CERTIFICATION_ID.
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' For "02" and "03", the WORD03 argument is the first row's
                            ' KYOUIKU_IINKAI_NAME rather than CHIJI. It is still taken from
                            ' Rows(0) for every output row.
                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")

                            ' In this branch, the representative column is filled from YAKUSYOKU
                            ' and DAIHYOSYA, not from DAIHYO_YAKU and DAIHYO_NAME.
                            ' TDFK_NAME_AND_SCHOOL_NAME is TDFK_NAME, 立 and SCHOOL_NAME joined;
                            ' for example, "X" and "Y" give "X立Y".
                            InvoiceTable.Rows.Add(str1 _
                                            , str2 _
                                            , str3 _
                                            , str5 _
                                            , str7 _
                                            , dr("CBUNSYO_NO_OK").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                            , dr("SCHOOL_NAME").ToString _
                                            , dr("NAME").ToString _
                                            , dr("TDFK_NAME").ToString & "立" & dr("SCHOOL_NAME").ToString _
                                            , dr("TDFK_NAME").ToString _
                                            , dr("YAKUSYOKU").ToString & "　　" & dr("DAIHYOSYA").ToString _
                                            , dr("CERTIFICATION_ID").ToString _
                                            , dr("CODE_NAME").ToString.Substring(1) _
                                            , dr("KYOUIKU_IINKAI_NAME").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                            , dr("KOURITSU_TANTO_NAME").ToString _
                                            , dr("KOURITSU_TEL_NO").ToString)

                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "03" puts the representative at position ten, before
                        ' KYOUIKU_IINKAI_NAME, and SETTISYA_NAME after CODE_NAME at position 14.
                        ' It has no TDFK columns.
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                        InvoiceTable.Columns.Add("CODE_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("START_DT_CNV", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))


                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            ' As in the "02" branch, the first row's KYOUIKU_IINKAI_NAME feeds
                            ' WORD03 for every row.
                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")

                            ' Seventeen values for the seventeen columns above.
                            InvoiceTable.Rows.Add(str1 _
                                            , str2 _
                                            , str3 _
                                            , str5 _
                                            , str7 _
                                            , dr("CBUNSYO_NO_OK").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                            , dr("SCHOOL_NAME").ToString _
                                            , dr("NAME").ToString _
                                            , dr("DAIHYO_YAKU").ToString & "　　" & dr("DAIHYO_NAME").ToString _
                                            , dr("KYOUIKU_IINKAI_NAME").ToString _
                                            , dr("CERTIFICATION_ID").ToString _
                                            , dr("CODE_NAME").ToString.Substring(1) _
                                            , dr("SETTISYA_NAME").ToString _
                                            , clsWarekiCommon.str2Wareki(CDate(dr("START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                                            , dr("KOURITSU_TANTO_NAME").ToString _
                                            , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    End If

                ' Nine fixed columns come first: seven WORD columns, REGISTER_ID and
                ' CERTIFICATION_ID. The branches add 12 for "01"/"04" (21), 13 for "02" (22) and
                ' 11 for "03" (20).
                Case REPORT_ID_07

                    '取消し通知書（様式７）
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))
                    InvoiceTable.Columns.Add("WORD05", GetType(String))
                    InvoiceTable.Columns.Add("WORD06", GetType(String))
                    ' There are seven WORD columns, filled from str1, str2, str3, str5, str6, str7
                    ' and str8. Ini words WORD04 to WORD06 reach columns WORD04 to WORD06 through
                    ' str5 to str7. Column WORD07 gets str8, which is ini WORD08 or WORD07
                    ' depending on the school type.
                    InvoiceTable.Columns.Add("WORD07", GetType(String))
                    ' REGISTER_ID and CERTIFICATION_ID are positions eight and nine here. That is
                    ' one place later than in the REPORT_ID_04 notice, because of the extra WORD
                    ' column.
                    InvoiceTable.Columns.Add("REGISTER_ID", GetType(String))
                    InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing        '日付
                    Dim str2 As String = Nothing        '翁御前

                    Dim str3 As String = Nothing
                    Dim str5 As String = Nothing        '本文
                    ' str6 is filled and output for every school type, including "03" and "04",
                    ' whatever its trailing comment says.
                    Dim str6 As String = Nothing        '後文内申出（県・大学のみ）
                    Dim str7 As String = Nothing
                    ' str8 starts as Nothing and is set inside each row loop before Rows.Add reads
                    ' it.
                    Dim str8 As String = Nothing

                    setIniData(SelectedReport)
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    str2 = GetIniWord("WORD02", "", "", "", "", "")
                    str5 = GetIniWord("WORD04", "", "", "", "", "")          '本文
                    str6 = GetIniWord("WORD05", "", "", "", "", "")          '後文内申出（県・大学のみ）
                    ' Only the words that need no row values are read here. str3 and str8 depend
                    ' on row data and are read inside the loops.
                    str7 = GetIniWord("WORD06", "", "", "", "", "")

                    ' "01"/"04" output SETTISYA_NAME and the joined representative at positions 14
                    ' and 15, and the SHIRITSU_ pair at positions 20 and 21.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '禁止／停止一覧：01都道府県，04市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        ' In this layout REASON, the joined SYOUCHOU text, SHOUCHOU_TEL_NO and
                        ' APPEAL_KIKAN occupy positions 16 to 19. The other two branches shift
                        ' them because their columns before REASON differ.
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHIRITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)
                            ' As in the notice above, WORD03 takes the first row's CHIJI, so all
                            ' output rows share it.
                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("CHIJI").ToString, "", "", "", "")

                            ' For "01", the last word is ini WORD08 with no row values. For "04",
                            ' "02" and "03", it is ini WORD07 built from the current row's
                            ' TDFK_NAME, KYOUIKU_IINKAI_NAME and CHIJI.
                            If strSchoolSyu = "01" Then
                                ' In the REPORT_ID_04 notice, "01" reads ini WORD07; in this
                                ' notice it reads ini WORD08. Both values end up in the last WORD
                                ' column.
                                str8 = GetIniWord("WORD08", "", "", "", "", "")
                            Else
                                str8 = GetIniWord("WORD07", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")
                            End If

                            ' Twenty-one values; str8 is the seventh and lands in column WORD07.
                            InvoiceTable.Rows.Add(str1 _
                                    , str2 _
                                    , str3 _
                                    , str5 _
                                    , str6 _
                                    , str7 _
                                    , str8 _
                                    , dr("REGISTER_ID").ToString _
                                    , dr("CERTIFICATION_ID").ToString _
                                    , dr("CBUNSYO_NO_NG").ToString _
                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                    , dr("SCHOOL_NAME").ToString _
                                    , dr("NAME").ToString _
                                    , dr("SETTISYA_NAME").ToString _
                                    , dr("DAIHYO_YAKU").ToString & "　　" & dr("DAIHYO_NAME").ToString _
                                    , dr("REASON").ToString _
                                    , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                    , dr("SHOUCHOU_TEL_NO").ToString _
                                    , dr("APPEAL_KIKAN").ToString _
                                    , dr("SHIRITSU_TANTO_NAME").ToString _
                                    , dr("SHIRITSU_TEL_NO").ToString)
                        Next

                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' Position 14 holds TDFK_NAME, 立 and SCHOOL_NAME joined; position 15 holds
                        ' TDFK_NAME alone.
                        InvoiceTable.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("TDFK_NAME", GetType(String))
                        ' This branch names the representative column YAKUSYOKU_AND_DAIHYOSYA,
                        ' while the other branches of this case use DAIHYO_YAKU_AND_DAIHYO_NAME.
                        ' Anything that reads the table by column name must allow for both.
                        InvoiceTable.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
                        ' REASON is at position 17 in this layout because of the two TDFK columns
                        ' before it.
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")
                            ' "02" and "03" have no "01" path, so WORD07 is always built from the
                            ' current row here.
                            str8 = GetIniWord("WORD07", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")

                            ' Twenty-two values, one per column. The representative text is the
                            ' 16th value and matches the YAKUSYOKU_AND_DAIHYOSYA column.
                            InvoiceTable.Rows.Add(str1 _
                                    , str2 _
                                    , str3 _
                                    , str5 _
                                    , str6 _
                                    , str7 _
                                    , str8 _
                                    , dr("REGISTER_ID").ToString _
                                    , dr("CERTIFICATION_ID").ToString _
                                    , dr("CBUNSYO_NO_NG").ToString _
                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                    , dr("SCHOOL_NAME").ToString _
                                    , dr("NAME").ToString _
                                    , dr("TDFK_NAME").ToString & "立" & dr("SCHOOL_NAME").ToString _
                                    , dr("TDFK_NAME").ToString _
                                    , dr("YAKUSYOKU").ToString & "　　" & dr("DAIHYOSYA").ToString _
                                    , dr("REASON").ToString _
                                    , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                    , dr("SHOUCHOU_TEL_NO").ToString _
                                    , dr("APPEAL_KIKAN").ToString _
                                    , dr("KOURITSU_TANTO_NAME").ToString _
                                    , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_NG", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "03" has no SETTISYA_NAME and no TDFK columns. The representative sits
                        ' at position 14, right after NAME.
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("REASON", GetType(String))
                        InvoiceTable.Columns.Add("SYOUCHOU_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
                        InvoiceTable.Columns.Add("APPEAL_KIKAN", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
                        InvoiceTable.Columns.Add("KOURITSU_TEL_NO", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            str3 = GetIniWord("WORD03", dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")
                            ' Both lookups run on every pass. str3 always gives the same text,
                            ' because it reads Rows(0).
                            str8 = GetIniWord("WORD07", dr("TDFK_NAME").ToString, dr("KYOUIKU_IINKAI_NAME").ToString, dr("CHIJI").ToString, "", "")

                            ' Twenty values for the twenty columns of this layout.
                            InvoiceTable.Rows.Add(str1 _
                                    , str2 _
                                    , str3 _
                                    , str5 _
                                    , str6 _
                                    , str7 _
                                    , str8 _
                                    , dr("REGISTER_ID").ToString _
                                    , dr("CERTIFICATION_ID").ToString _
                                    , dr("CBUNSYO_NO_NG").ToString _
                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                    , dr("SCHOOL_NAME").ToString _
                                    , dr("NAME").ToString _
                                    , dr("DAIHYO_YAKU").ToString & "　　" & dr("DAIHYO_NAME").ToString _
                                    , dr("REASON").ToString _
                                    , dr("SYOUCHOU_NAME").ToString & dr("SHOUCHOU_KYOKU_NAME").ToString & dr("SHOUCHOU_BUMON_NAME").ToString _
                                    , dr("SHOUCHOU_TEL_NO").ToString _
                                    , dr("APPEAL_KIKAN").ToString _
                                    , dr("KOURITSU_TANTO_NAME").ToString _
                                    , dr("KOURITSU_TEL_NO").ToString)
                        Next
                    End If

                ' CERTIFICATION_ID comes first here, before the four WORD columns, unlike in the
                ' notices above. The branches bring the total to 28 columns for "01"/"04", 27 for
                ' "02" and 28 for "03".
                Case REPORT_ID_45
                    '助成金の支出に関する進達書
                    '申請書（下書き）
                    InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing
                    Dim str2 As String = Nothing
                    Dim str3 As String = Nothing
                    Dim str4 As String = Nothing

                    ' The ini data is loaded before the year text is computed, and the four
                    ' lookups after it depend on this load.
                    setIniData(SelectedReport)

                    '年度漢字変換用
                    Dim strWord As String
                    ' The year is taken from Rows(0) before any branch runs, so this case needs at
                    ' least one source row. With none, Rows(0) raises an error after only
                    ' CERTIFICATION_ID and the four WORD columns have been added. All rows share
                    ' this year text through str2 and str3.
                    strWord = clsWarekiCommon.str2YyWareki(dsReport.Tables("REPORT_TABLE").Rows(0).Item("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e02GanYaer)
                    ' WORD01 and WORD04 take no arguments and are the same on every row.
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    str2 = GetIniWord("WORD02", strWord, "", "", "", "")
                    str3 = GetIniWord("WORD03", strWord, "", "", "", "")
                    str4 = GetIniWord("WORD04", "", "", "", "", "")

                    ' "01"/"04" show the authority as CHIJI and CHIJI_NAME joined at position ten,
                    ' after CERTIFICATION_ID, the four words and four text fields.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '1:都道府県，4:市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("CHIJI_AND_CHIJI_NAME", GetType(String))
                        ' ALL_TOTAL, at position 11, takes alJukyuData(0). TOTAL_AMOUNT_1 to 12
                        ' fill positions 12 to 23, SETTISYA_NAME takes position 24,
                        ' TOTAL_AMOUNT_13 to 15 fill positions 25 to 27, and KIKAN takes position
                        ' 28.
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        ' The column order is ALL_TOTAL, TOTAL_AMOUNT_1 to 12, SETTISYA_NAME,
                        ' TOTAL_AMOUNT_13 to 15, then KIKAN. The Rows.Add below mirrors this with
                        ' alJukyuData(0) to (12), SETTISYA_NAME, then alJukyuData(13) to (15).
                        For i = 1 To 12
                            ' i.ToString gives "1", not "01", so the names run from TOTAL_AMOUNT_1
                            ' to TOTAL_AMOUNT_12 with no zero padding. This is the same form the
                            ' row loop uses to read the source columns.
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        ' KIKAN is the last column in every branch of this case and takes the text
                        ' from getKikanStrForReports.
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            ' A new list is built for every row. Index 0 holds the total, and
                            ' index k holds slot k. For example, alJukyuData(7) is built from
                            ' JUKYU_STATE_7 and TOTAL_AMOUNT_7. The list must reach 16 entries
                            ' before Rows.Add reads index 15.
                            Dim alJukyuData As New ArrayList
                            ' dr is set right after the new list is created and before any value
                            ' is read from it.
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))

                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                ' Each slot is formatted by convReportDispAmountComma with True,
                                ' then passed with that slot's JUKYU_STATE_ value to
                                ' ConvNullToZeroByJukyuStatus, then to cnvSikyuUchiwake with
                                ' SETVALUE5, START_YM and the slot number. The total at index 0
                                ' takes a different path, through getSikyugakuForReports and
                                ' convReportDispZeroAmountComma with False, and is not summed from
                                ' these slots in this method.
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                ' Slots 13 to 15 go through the same calls as slots 1 to 12. They
                                ' are added in a separate loop to match the column list, where the
                                ' "01"/"04" and "03" layouts put SETTISYA_NAME between slot 12 and
                                ' slot 13.
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                ' Both SETVALUE9 and SETVALUE10 must be non-null; if either is
                                ' DBNull, neither field is replaced. The values are written into
                                ' the source row before Rows.Add reads DECIDE_DAY and
                                ' CBUNSYO_NO_OK, so this step must stay above Rows.Add. dsReport
                                ' keeps the replaced values after the call. SETVALUE9 must then be
                                ' text that CDate can parse.
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    ' Because the new value is written back into the source row, a
                                    ' later makeTable call on the same dsReport already finds the
                                    ' SETVALUE9 text in DECIDE_DAY.
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    ' SETVALUE10 replaces CBUNSYO_NO_OK in the same step, so the
                                    ' two fields either change together or not at all.
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            ' CHIJI and CHIJI_NAME are joined with one full-width space. KIKAN is
                            ' built from SETVALUE5, TARGET_YEAR and START_YM.
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("CHIJI").ToString & "　" & dr("CHIJI_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next

                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "02" uses KYOUIKU_IINKAI_NAME in place of CHIJI_AND_CHIJI_NAME and has
                        ' no SETTISYA_NAME column. In its Rows.Add, alJukyuData(12) and (13) are
                        ' therefore adjacent.
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        ' For "02", ALL_TOTAL sits at position 11, TOTAL_AMOUNT_1 to 15 fill
                        ' positions 12 to 26 without a break, and KIKAN takes position 27.
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        For i = 1 To 12
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        ' No column sits between the two column loops here, so TOTAL_AMOUNT_13
                        ' directly follows TOTAL_AMOUNT_12. In the same way, alJukyuData(13)
                        ' follows alJukyuData(12) in the Rows.Add below.
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            ' The list is created anew for each row. If one list were reused
                            ' across rows, the second row's values would start at index 16 and
                            ' Rows.Add would read the first row's amounts.
                            Dim alJukyuData As New ArrayList
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next

                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                ' This is the same override as in the "01"/"04" branch and applies
                                ' only when param1(5) is "04".
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            ' Twenty-seven values for the twenty-seven columns of the "02" layout.
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        InvoiceTable.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        For i = 1 To 12
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        ' As in "01"/"04", SETTISYA_NAME sits between TOTAL_AMOUNT_12 and
                        ' TOTAL_AMOUNT_13, at position 24. KYOUIKU_IINKAI_NAME takes position ten
                        ' in place of the joined CHIJI text.
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            Dim alJukyuData As New ArrayList
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next

                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            ' Twenty-eight values, with dr("SETTISYA_NAME") placed between
                            ' alJukyuData(12) and alJukyuData(13).
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("KYOUIKU_IINKAI_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next
                    End If

                ' No setIniData or GetIniWord call is made here, so this listing carries no ini
                ' wording. WORD01 is filled from TARGET_YEAR instead.
                Case REPORT_ID_46 '一括払実績集計表
                    ' 　●支給対象期間（学年度＋改行＋最前列の開始年月日\終了年月日）、校名、ID、氏名、支給済額
                    ' 　数と支給済額を真ん中に寄せたい時などは、空白の値を入れることで真ん中へ
                    '1ページ60行で、20行ベースで改ページ

                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    ' All school types share this layout; strSchoolSyu is not read in this case.
                    ' Six columns are added, and the blank rows below must supply exactly six
                    ' values.
                    InvoiceTable.Columns.Add("KIKAN", GetType(String))
                    ' SCHOOL_NAME, CERTIFICATION_ID and NAME are copied as text at positions three
                    ' to five. ALL_TOTAL, at position six, takes alJukyuData(0).
                    InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                    InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                    InvoiceTable.Columns.Add("NAME", GetType(String))
                    InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                    InvoiceTable.TableName = "REPORT_TABLE"

                    ' Each source row yields exactly one output row before padding, so the count
                    ' tested below equals the source row count.
                    For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                        ' Only index 0 is ever added, because this listing shows the total alone
                        ' and has no per-slot breakdown.
                        Dim alJukyuData As New ArrayList
                        dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                        '全額止めデータの場合の表示変換追加
                        alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                        ' WORD01 holds TARGET_YEAR formatted with e03GanYaerDo, while KIKAN is
                        ' built from TARGET_YEAR_HEAD, not TARGET_YEAR. The two columns can show
                        ' different years for the same row.
                        InvoiceTable.Rows.Add(clsWarekiCommon.str2YyWareki(dr("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo) _
                                              , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR_HEAD").ToString, dr("START_YM").ToString) _
                                              , dr("SCHOOL_NAME").ToString _
                                              , dr("CERTIFICATION_ID").ToString _
                                              , dr("NAME").ToString _
                                              , alJukyuData(0))

                    Next

                    '在籍学生数が60の倍数でない場合、空列追加
                    If InvoiceTable.Rows.Count > 0 Then
                        ' Blank rows are added up to the next multiple of 60. For example, 45 rows
                        ' get 15 blanks, 130 rows get 50 (60 × 3 − 130), and 120 rows get none. An
                        ' empty result stays empty, because the row count is checked first.
                        Dim nCnt As Integer = InvoiceTable.Rows.Count

                        ' A count that is already a multiple of 60 skips the padding.
                        If nCnt Mod 60 <> 0 Then
                            ' The ceiling form below relies on / being floating-point division in
                            ' Visual Basic. For 61 rows, 61 / 60 is about 1.017, Math.Ceiling
                            ' gives 2, and 120 − 61 leaves 59 blank rows.
                            Dim nAddCnt As Integer = 0

                            '残り20行内に届かない数を埋める分
                            If nCnt < 60 Then
                                ' For counts under 60, this gives the same result as the ceiling
                                ' formula in the other branch: the gap to the next multiple of 60.
                                nAddCnt = 60 - nCnt
                            Else
                                '次の追加でページを跨ぐ分
                                nAddCnt = CInt(60 * Math.Ceiling(nCnt / 60) - nCnt)
                            End If
                            ' ix is its own loop variable, so the padding does not touch i.
                            For ix As Integer = 1 To nAddCnt
                                ' Six empty strings, one per column. A column added to this case
                                ' needs one more String.Empty here.
                                InvoiceTable.Rows.Add(String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                            Next
                        End If
                    End If


                ' This case follows the REPORT_ID_45 pattern of CERTIFICATION_ID followed by four
                ' WORD columns, and it adds SCHOOL_NAME_AND_NAME. The branches make 29 columns for
                ' "01"/"04", 30 for "02" and 29 for "03".
                Case REPORT_ID_47 : '指定日一覧
                    '指定日通知書（様式3）複数枚一括印刷
                    InvoiceTable.Columns.Add("CERTIFICATION_ID", GetType(String))
                    ' Positions two to five hold the four words, after CERTIFICATION_ID at
                    ' position one. Column WORD03 is fed from str3, which is set inside the loops.
                    InvoiceTable.Columns.Add("WORD01", GetType(String))
                    InvoiceTable.Columns.Add("WORD02", GetType(String))
                    InvoiceTable.Columns.Add("WORD03", GetType(String))
                    InvoiceTable.Columns.Add("WORD04", GetType(String))

                    'データ保存用変数
                    Dim str1 As String = Nothing
                    Dim str2 As String = Nothing
                    Dim str3 As String = Nothing
                    Dim str4 As String = Nothing

                    ' One load serves this whole case, including the WORD03 lookups repeated
                    ' inside the loops.
                    setIniData(SelectedReport)

                    '年度漢字変換用
                    Dim strWord As String
                    ' As in the case above, Rows(0) is read before the branch, so an empty source
                    ' table raises an error here. The year text from the first row is shared by
                    ' every output row.
                    strWord = clsWarekiCommon.str2YyWareki(dsReport.Tables("REPORT_TABLE").Rows(0).Item("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e02GanYaer)
                    ' WORD01 and WORD04 take no arguments, and WORD02 takes only the first row's
                    ' year text, so all three are the same on every row.
                    str1 = GetIniWord("WORD01", "", "", "", "", "")
                    str2 = GetIniWord("WORD02", strWord, "", "", "", "")
                    ' WORD03 is not read here because it also takes the first row's CHIJI or
                    ' KYOUIKU_IINKAI_NAME. It is looked up inside each loop together with strWord.
                    str4 = GetIniWord("WORD04", "", "", "", "", "")

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                        '1:都道府県，4:市区町村
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' In this case "01"/"04" places SETTISYA_NAME at position 11, before the
                        ' representative. As a result, nothing sits between TOTAL_AMOUNT_12 and
                        ' TOTAL_AMOUNT_13, unlike in REPORT_ID_45.
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        ' ALL_TOTAL is position 13 here, TOTAL_AMOUNT_1 to 15 fill positions 14 to
                        ' 28, and KIKAN comes last at position 29.
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        For i = 1 To 12
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            Dim alJukyuData As New ArrayList
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next

                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            ' WORD03 uses strWord and the first row's CHIJI, so every output row
                            ' gets the first row's value. It runs after the SETVALUE9/SETVALUE10
                            ' override, which does not touch CHIJI.
                            str3 = GetIniWord("WORD03", strWord, dsReport.Tables("REPORT_TABLE").Rows(0).Item("CHIJI").ToString, "", "", "")

                            ' SCHOOL_NAME_AND_NAME is SCHOOL_NAME, a full-width space, NAME, a
                            ' half-width space and 殿. In this branch, DAIHYO_YAKU and DAIHYO_NAME
                            ' are joined with one full-width space; the "03" branch of this case
                            ' uses two.
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString & "　" & dr("NAME").ToString & " 殿" _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , dr("DAIHYO_YAKU").ToString & "　" & dr("DAIHYO_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next
                    ElseIf strSchoolSyu = "02" Then
                        '大学：02
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' In "02", the representative column comes before the two TDFK columns and
                        ' is filled from YAKUSYOKU and DAIHYOSYA. There is no SETTISYA_NAME
                        ' column.
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        ' Position 12 holds TDFK_NAME, 立 and SCHOOL_NAME joined, and position 13
                        ' holds TDFK_NAME alone. Both come after the representative at position
                        ' 11.
                        InvoiceTable.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("TDFK_NAME", GetType(String))
                        ' ALL_TOTAL moves to position 14 in this layout, so TOTAL_AMOUNT_1 to 15
                        ' fill positions 15 to 29 and KIKAN is position 30.
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        For i = 1 To 12
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            Dim alJukyuData As New ArrayList
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next

                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            ' For "02" and "03", WORD03 takes the first row's KYOUIKU_IINKAI_NAME
                            ' instead of CHIJI, again shared by every output row.
                            str3 = GetIniWord("WORD03", strWord, dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "")

                            ' Thirty values: five fixed, eight text fields, sixteen amounts and
                            ' KIKAN.
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString & "　" & dr("NAME").ToString & " 殿" _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("YAKUSYOKU").ToString & "　　" & dr("DAIHYOSYA").ToString _
                                                    , dr("TDFK_NAME").ToString & "立" & dr("SCHOOL_NAME").ToString _
                                                    , dr("TDFK_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next
                    ElseIf strSchoolSyu = "03" Then
                        '高等学校：03
                        InvoiceTable.Columns.Add("CBUNSYO_NO_OK", GetType(String))
                        InvoiceTable.Columns.Add("DECIDE_DAY", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
                        InvoiceTable.Columns.Add("SCHOOL_NAME", GetType(String))
                        InvoiceTable.Columns.Add("NAME", GetType(String))
                        ' "03" keeps SETTISYA_NAME before the representative column and has no
                        ' TDFK columns. The Rows.Add below matches that order.
                        InvoiceTable.Columns.Add("SETTISYA_NAME", GetType(String))
                        InvoiceTable.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
                        ' The "03" layout matches "01"/"04" position for position: ALL_TOTAL at
                        ' 13, the amounts at 14 to 28 and KIKAN at 29.
                        InvoiceTable.Columns.Add("ALL_TOTAL", GetType(String))
                        For i = 1 To 12
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        For i = 13 To 15
                            InvoiceTable.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
                        Next
                        InvoiceTable.Columns.Add("KIKAN", GetType(String))

                        InvoiceTable.TableName = "REPORT_TABLE"
                        For i = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                            Dim alJukyuData As New ArrayList
                            dr = dsReport.Tables("REPORT_TABLE").Rows(i)

                            '全額止めデータの場合の表示変換追加
                            alJukyuData.Add(convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False))
                            '内訳の支出額をArrayListに積み上げる
                            For j As Integer = 1 To 12
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next
                            '決定額はコンマのところだけ
                            For j As Integer = 13 To 15
                                alJukyuData.Add(clsCommon.cnvSikyuUchiwake( _
                                                                    dr("SETVALUE5").ToString _
                                                                    , dr("START_YM").ToString _
                                                                    , j _
                                                                    , clsCommon.ConvNullToZeroByJukyuStatus( _
                                                                                                        dr("JUKYU_STATE_" & j.ToString).ToString _
                                                                                                        , convReportDispAmountComma(dr("TOTAL_AMOUNT_" & j.ToString).ToString, True) _
                                                                                                        , "" _
                                                                                                        , "" _
                                                                                                        )))
                            Next

                            '学籍システム連携対応
                            If param1(5).ToString = "04" Then  '連携用貼付書類作成【起案書】
                                If Not IsDBNull(dr("SETVALUE9")) AndAlso Not IsDBNull(dr("SETVALUE10")) Then '教育委員会受理年月日 教育委員会受理番号表示 
                                    dr("DECIDE_DAY") = dr("SETVALUE9").ToString
                                    dr("CBUNSYO_NO_OK") = dr("SETVALUE10").ToString
                                End If
                            End If

                            str3 = GetIniWord("WORD03", strWord, dsReport.Tables("REPORT_TABLE").Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, "", "", "")

                            ' Twenty-nine values for the twenty-nine columns of the "03" layout.
                            InvoiceTable.Rows.Add(dr("CERTIFICATION_ID").ToString _
                                                    , str1 _
                                                    , str2 _
                                                    , str3 _
                                                    , str4 _
                                                    , dr("CBUNSYO_NO_OK").ToString _
                                                    , clsWarekiCommon.str2Wareki(CDate(dr("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False) _
                                                    , dr("SCHOOL_NAME").ToString & "　" & dr("NAME").ToString & " 殿" _
                                                    , dr("SCHOOL_NAME").ToString _
                                                    , dr("NAME").ToString _
                                                    , dr("SETTISYA_NAME").ToString _
                                                    , dr("DAIHYO_YAKU").ToString & "　　" & dr("DAIHYO_NAME").ToString _
                                                    , alJukyuData(0) _
                                                    , alJukyuData(1) _
                                                    , alJukyuData(2) _
                                                    , alJukyuData(3) _
                                                    , alJukyuData(4) _
                                                    , alJukyuData(5) _
                                                    , alJukyuData(6) _
                                                    , alJukyuData(7) _
                                                    , alJukyuData(8) _
                                                    , alJukyuData(9) _
                                                    , alJukyuData(10) _
                                                    , alJukyuData(11) _
                                                    , alJukyuData(12) _
                                                    , alJukyuData(13) _
                                                    , alJukyuData(14) _
                                                    , alJukyuData(15) _
                                                    , clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString))
                        Next
                    End If

                ' From here on, each case replaces InvoiceTable with the table its builder
                ' returns. The column layout, TableName, row order and any padding come from that
                ' builder. strSchoolSyu is passed to it unchanged.
                Case REPORT_ID_09
                    '予算配分一覧表
                    InvoiceTable = clsRpt090.makeTable(dsReport, strSchoolSyu)

                ' The assignment happens only after the builder returns. If the builder raises,
                ' InvoiceTable keeps the empty table made at the top of this method, and the error
                ' passes on to the caller.
                Case REPORT_ID_10
                    '設置者別べき乗内訳表
                    InvoiceTable = clsRpt100.makeTable(dsReport, strSchoolSyu)
                ' This builder receives the same dsReport and strSchoolSyu as the others. Whatever
                ' it returns replaces InvoiceTable whole.
                Case REPORT_ID_12
                    'べき乗実績照合表
                    InvoiceTable = clsRpt120.makeTable(dsReport, strSchoolSyu)
                ' REPORT_ID_13 is a separate constant from REPORT_ID_013 in the first Case. Select
                ' Case runs only the first Case that matches, so if both held the same value this
                ' builder would never be reached.
                Case REPORT_ID_13
                    '返納済額一覧表
                    InvoiceTable = clsRpt130.makeTable(dsReport, strSchoolSyu)
                ' dsReport is passed as received. Any change a builder makes to its rows stays in
                ' the caller's DataSet, just as the in-place edits in the cases above do.
                Case REPORT_ID_18
                    '就学支援金返納指定額決定通知書
                    InvoiceTable = clsRpt180.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_20
                    '就学支援金独自交付上限設定金額通知書
                    InvoiceTable = clsRpt200.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_24
                    'ホスト連携データチェックリスト
                    InvoiceTable = clsRpt240.makeTable(dsReport, strSchoolSyu)
                ' Each builder receives strSchoolSyu directly, so no school-type branch is made
                ' here for these reports.
                Case REPORT_ID_28
                    '返納金納付書
                    InvoiceTable = clsRpt280.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_39
                    '通知書（併給調整）
                    InvoiceTable = clsRpt390.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_41
                    '引き止め額一覧表
                    InvoiceTable = clsRpt410.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_44
                    'ｸﾚｼﾞｯﾄ一覧表
                    InvoiceTable = clsRpt440.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_48
                    '台帳（一括払）
                    InvoiceTable = clsRpt480.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_49
                    '台帳（月割）
                    InvoiceTable = clsRpt490.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_50
                    '台帳（複数免除年又は中途退学）月割
                    InvoiceTable = clsRpt500.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_51
                    '台帳（複数免除年又は中途退学）一括
                    InvoiceTable = clsRpt510.makeTable(dsReport, strSchoolSyu)
                ' REPORT_ID_52 and REPORT_ID_53 share the same Japanese label but call different
                ' builders, clsRpt520 and clsRpt530.
                Case REPORT_ID_52
                    '台帳月割住所変更
                    InvoiceTable = clsRpt520.makeTable(dsReport, strSchoolSyu)
                Case REPORT_ID_53
                    '台帳月割住所変更
                    InvoiceTable = clsRpt530.makeTable(dsReport, strSchoolSyu)

                ' Unlisted IDs also return with the empty table and raise no error. A caller
                ' cannot tell them from the early-exit IDs by looking at the table alone.
                Case Else
                    '未実装
                    Exit Sub
            End Select

        Catch ex As Exception
            ' The exception goes on to the caller, and the Finally block still writes the end
            ' trace on the way out.
            Throw ex
        Finally

            ' This runs on every exit: a normal end, an Exit Sub case or a rethrown exception.
            ' Every start trace therefore has a matching end trace.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, THIS_METHOD_NAME & "：終了", Nothing)

        End Try

    End Sub

End Class
