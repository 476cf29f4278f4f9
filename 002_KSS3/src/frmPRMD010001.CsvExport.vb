' Builds the CSV export for qualification-loss registrations from the form's shared dataset
' g_dstData, and fills the amount tables that the export reads. CsvFileOut goes through
' T_SHINSEIINFO and looks up each certification ID in T_JKSDAITYO_BASE, T_SHINSEIINFO_BEF_KINGAKU
' and T_GROUP_INFO. For each ID it writes one record of type "1", then zero or more group records
' of type "2". setShinseiInfo_BefKingaku and setShinseiInfo_BefKingakuDtl add rows to the two
' BEF_KINGAKU tables, so the summary table must already hold a row for every exported
' certification ID when CsvFileOut runs. DataSearch opens the school database file, passes the
' open connection to an overload that does the search, and then closes it.
Imports System.IO

Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

#Region "メンバー変数の宣言 学校側のマスタDB"

    '２世代_Rel1.1_(1) 2017/11/17 ADD START

    '２世代_Rel1.1_(1) 2017/11/17 ADD E N D 
#End Region

#Region "CSVファイル出力"
    ''' <summary>
    ''' CSVファイル出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CsvFileOut()

        ' Any exception is rethrown to the caller, so a failure anywhere in the loop stops the
        ' export before OutputCSV runs, and no file is written. The Finally block still logs the
        ' end entry.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]csvFileOut：開始")

            ' arrRow collects every output record as an object array. arrCol is one reusable
            ' buffer for the record being built, and it is emptied after each record is copied
            ' out.
            Dim arrRow As New ArrayList
            Dim arrCol As New ArrayList

            Dim ShinseiInfo() As DataRow
            Dim ShinseiGroup() As DataRow

            Dim rowShinseiInfo As DataRow
            Dim strCertificationId As String
            Dim strCsvPath As String
            Dim rowGroup As DataRow


            arrCol.Clear()
            arrRow.Clear()

            ' arrRow is replaced by the header records built from the output name, the notice date
            ' text, the processing year, the state serial number and the modify number. Header
            ' records therefore come first in the file, and detail records are appended after
            ' them.
            arrRow = clsCsvCommon.getCsvHeaderInfoArray(g_strOutCsvName, dtpNoticeDay.Text, clsDefine._intShoriNendo, g_intStateSerialNo, g_intModifyNo)

            '-------------------------------------------------
            '　明細行
            '-------------------------------------------------
            'データを取得
            With g_dstData.Tables("T_SHINSEIINFO")

                ' Produces one type "1" record for each T_SHINSEIINFO row, in the table's current
                ' row order. The related group records follow it directly.
                For Each rowShinseiInfo In .Rows

                    ' This ID is the key for all three Select lookups below. Each lookup matches
                    ' rows whose CERTIFICATION_ID equals it as a quoted string.
                    strCertificationId = rowShinseiInfo.Item("CERTIFICATION_ID").ToString

                    '各詳細情報のテーブル情報を取得
                    ShinseiInfo = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    ' Only element (0) of the base and amount matches is read. If either table has
                    ' no row for this ID, the index throws IndexOutOfRangeException, which aborts
                    ' the whole export. The group match may be empty without harm.
                    Dim ShinseiInfo_Kingaku As DataRow() = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    '２世代_Rel1.1_(1) 2017/11/17 ADD START
                    ShinseiGroup = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    '２世代_Rel1.1_(1) 2017/11/17 ADD E N D 

                    'データ部（申請基本情報）
                    arrCol.Add("1")
                    ' The order of these Add calls is the column layout of the CSV. Inserting or
                    ' removing one shifts every later column in the type "1" record.
                    arrCol.Add(ShinseiInfo(0).Item("CREDIT_FLAG"))
                    arrCol.Add(ShinseiInfo(0).Item("CERTIFICATION_ID"))
                    arrCol.Add(ShinseiInfo(0).Item("REGISTER_ID"))
                    arrCol.Add(ShinseiInfo(0).Item("NAME"))
                    arrCol.Add(ShinseiInfo(0).Item("NAME_KANA"))
                    ' Date columns pass through clsCommon.cnvDateTime instead of being written as
                    ' raw DataRow values. Most are converted to string first.
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("BIRTHDAY").ToString))
                    arrCol.Add(ShinseiInfo(0).Item("ADDRESS"))
                    arrCol.Add(ShinseiInfo(0).Item("COURSE"))
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("APPLY_DAY").ToString))
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("CERTIFICATE_DAY").ToString))
                    arrCol.Add("") ' 増減異動事由　＝「新規」のため、空白
                    ' A constant value written into the same position of every type "1" record.
                    arrCol.Add("81")
                    arrCol.Add(ShinseiInfo(0).Item("REASON"))
                    arrCol.Add(ShinseiInfo(0).Item("CREDIT_UNIT_FEES"))
                    arrCol.Add(ShinseiInfo(0).Item("CREDIT_REDUCE_FEES"))

                    '限度額
                    '２世代_Rel1.1_(1) 2017/11/17 MOD START
                    arrCol.Add(g_strGendogaku)
                    '２世代_Rel1.1_(1) 2017/11/17 MOD E N D 

                    arrCol.Add(ShinseiInfo(0).Item("CREDIT_REGISTER_KIKAN"))
                    arrCol.Add(ShinseiInfo(0).Item("CREDIT_REGISTER_UNITS"))
                    arrCol.Add(ShinseiInfo(0).Item("FEES"))
                    arrCol.Add(ShinseiInfo(0).Item("REDUCE_AMOUNT"))
                    arrCol.Add(ShinseiInfo(0).Item("PLAN_BASE_AMOUNT")) '#不要# 
                    arrCol.Add(ShinseiInfo(0).Item("PLAN_ADD_AMOUNT")) '#不要# 
                    arrCol.Add(ShinseiInfo(0).Item("PLAN_PAY_AMOUNT")) '#不要# 
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("START_DT")))
                    arrCol.Add(ShinseiInfo(0).Item("ZANKIKAN"))

                    ' Every record takes its unit limit from the first row of the shared
                    ' g_drGendoMaster, so this value is identical across the file. That array must
                    ' hold at least one row.
                    arrCol.Add(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS")) '上限単位数

                    arrCol.Add(ShinseiInfo(0).Item("ALL_UNITS"))
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("YEAR_UNITS_KIKANSTART").ToString))
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("YEAR_UNITS_KIKANEND").ToString))
                    arrCol.Add(ShinseiInfo(0).Item("RUISEKI_UNITS"))
                    arrCol.Add(ShinseiInfo(0).Item("BIKOU")) '#不要#
                    arrCol.Add(ShinseiInfo(0).Item("CERTIFICATION_ID_FLG"))

                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("DATE1").ToString))    ''０世代追加項目（2009/9/28)
                    arrCol.Add(clsCommon.cnvDateTime(ShinseiInfo(0).Item("DATE2").ToString))    ''０世代追加項目（2009/9/28)

                    'データ部（管理）
                    arrCol.Add(rowShinseiInfo.Item("SERIAL_NUMBER")) '識別番号
                    ' The management section reads from the T_SHINSEIINFO row itself, not from the
                    ' base table. Its APPLY_DAY can therefore differ from the APPLY_DAY written
                    ' earlier from T_JKSDAITYO_BASE.
                    arrCol.Add(clsCommon.cnvDateTime(rowShinseiInfo.Item("APPLY_DAY").ToString)) '申請日
                    arrCol.Add(rowShinseiInfo.Item("APPLY_KUBUN")) '申請区分
                    arrCol.Add(clsCommon.cnvDateTime(rowShinseiInfo.Item("START_YM").ToString)) '開始年月
                    arrCol.Add(rowShinseiInfo.Item("STATUS")) '状態フラグ
                    arrCol.Add(clsCommon.cnvDateTime(rowShinseiInfo.Item("DECIDE_DAY").ToString)) '決定日 
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE")) '設定値（事業所名）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE2")) '設定値（事業所名カナ）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE3")) '設定値（学部）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE4")) '設定値（学科）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE5")) '設定値（課程）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE6")) '設定値（名称）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE7")) '設定値（郵便番号）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE8")) '設定値（住所）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE9")) '設定値（所属機関名）
                    arrCol.Add(rowShinseiInfo.Item("SETVALUE10")) '設定値（その他）

                    arrCol.Add(rowShinseiInfo.Item("REASON")) ' 識別_REASON
                    arrCol.Add(rowShinseiInfo.Item("SCHOOL_SERIAL_NUMBER")) '学校管理識別番号
                    arrCol.Add(rowShinseiInfo.Item("BIKOU")) '備考

                    ' These amount columns come from the summary row that
                    ' setShinseiInfo_BefKingaku added for this ID. If it was added more than once,
                    ' only the first match is used.
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("SERIAL_NUMBER")) '新規_識別番号
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("TARGET_YEAR")) '新規_対象年度
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("FEES_AMOUNT_1")) '新規_授業料　本年度（1月目）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("REDUCE_AMOUNT_1")) '新規_減免額　本年度（1月目）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("PAY_AMOUNT_1")) '新規_納付額　本年度（1月目）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("ADD_AMOUNT_1"))
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("TOTAL_AMOUNT_1")) '新規_計　本年度（1月目）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("FEES_TOTAL")) '新規_授業料　本年度（年度計）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("REDUCE_TOTAL")) '新規_減免額　本年度（年度計）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("PAY_TOTAL")) '新規_納付額　本年度（年度計）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("ADD_TOTAL")) '新規_加算額　本年度（年度計）
                    arrCol.Add(ShinseiInfo_Kingaku(0).Item("ALL_TOTAL")) '新規_計　本年度（年度計）

                    ' ToArray copies the current columns into a new array. Clearing arrCol on the
                    ' next line does not alter the record already stored in arrRow.
                    arrRow.Add(arrCol.ToArray)
                    arrCol.Clear()

                    '２世代_Rel1.1_(1) 2017/11/17 ADD START
                    'データ部（団体情報）
                    For Each rowGroup In ShinseiGroup
                        ' Group records are tagged "2" and carry their own certification ID.
                        ' Because they are added right after the parent record, they follow it
                        ' directly in the file.
                        arrCol.Add("2")
                        arrCol.Add(rowGroup.Item("CERTIFICATION_ID"))
                        arrCol.Add(rowGroup.Item("GROUP_ID"))
                        arrCol.Add(rowGroup.Item("GROUP_NAME"))
                        arrCol.Add(rowGroup.Item("UNITS"))
                        arrCol.Add(clsCommon.cnvDateTime(rowGroup.Item("START_YM").ToString))
                        arrCol.Add(rowGroup.Item("REGISTER_KIKAN"))
                        arrCol.Add(rowGroup.Item("BIKOU"))

                        arrRow.Add(arrCol.ToArray)
                        arrCol.Clear()
                    Next
                    '２世代_Rel1.1_(1) 2017/11/17 ADD E N D 
                Next

            End With

            'csv出力
            strCsvPath = Path.Combine(g_strCsvOutputPath, g_strCSVFullFileName)
            ' The file is written in one call only after every record is built. The target is the
            ' output folder combined with the full file name.
            clsCsvCommon.OutputCSV(strCsvPath, arrRow, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]csvFileOut：終了")

        End Try

    End Sub
#End Region

#Region "請求月額取得"
    ''' <summary>
    ''' 請求月額取得
    ''' </summary>
    ''' <param name="p_dtDetail"> 入力データテーブル</param>
    ''' <remarks></remarks>
    Private Sub setShinseiInfo_BefKingaku(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer, ByVal p_dtStartYm As Date)
        ' Same logging and rethrow pattern as CsvFileOut. A failing calculation leaves no new row
        ' in the table.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]setShinseiInfo_BefKingaku：開始")

            ''２世代 10.資格喪失基本登録 Create 2011/11/20 'START'    '
            Dim newrow As DataRow
            ' The processing year serves both as TARGET_YEAR and as the year for the yearly
            ' totals, matching the year passed into the CSV header.
            Dim intNendo As Integer = clsDefine._intShoriNendo

            ' Builds one summary row per call. Calling it twice for the same ID adds a second row,
            ' and CsvFileOut would read only the first.
            newrow = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").NewRow()
            newrow.Item("CERTIFICATION_ID") = p_strCertificationId
            newrow.Item("SERIAL_NUMBER") = p_intSerialNo
            newrow.Item("TARGET_YEAR") = intNendo
            ' The monthly amounts are taken for the start month p_dtStartYm from p_dtDetail. Item
            ' codes 1 to 5 are paired in turn with the fees, reduce, pay, add and total columns.
            newrow.Item("FEES_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 1, p_strCertificationId)
            newrow.Item("REDUCE_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 2, p_strCertificationId)
            newrow.Item("PAY_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 3, p_strCertificationId)
            newrow.Item("ADD_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 4, p_strCertificationId)
            newrow.Item("TOTAL_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 5, p_strCertificationId)
            ' The yearly totals use the same item codes 1 to 5, but the calculation takes the
            ' processing year instead of the start month.
            newrow.Item("FEES_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intNendo, p_dtDetail, 1, p_strCertificationId)
            newrow.Item("REDUCE_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intNendo, p_dtDetail, 2, p_strCertificationId)
            newrow.Item("PAY_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intNendo, p_dtDetail, 3, p_strCertificationId)
            newrow.Item("ADD_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intNendo, p_dtDetail, 4, p_strCertificationId)
            newrow.Item("ALL_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intNendo, p_dtDetail, 5, p_strCertificationId)
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Rows.Add(newrow)
            ' AcceptChanges marks the new row Unchanged, so a later DataAdapter update of this
            ' table would not treat it as an insert. The row exists only in the dataset for the
            ' export to read.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]setShinseiInfo_BefKingaku：終了")

        End Try
    End Sub

    ''' <summary>
    ''' 請求月額明細取得
    ''' </summary>
    ''' <param name="p_dtDetail"> 入力データテーブル</param>
    ''' <remarks></remarks>
    Private Sub setShinseiInfo_BefKingakuDtl(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer)
        ' Copies every row of p_dtDetail for one certification ID into
        ' T_SHINSEIINFO_BEF_KINGAKU_DTL. Each row carries twelve numbered groups of fees, reduce,
        ' pay, add and total, plus the yearly totals.
        Dim rowAdd As DataRow
        Dim rowData As DataRow

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]setShinseiInfo_BefKingakuDtl：開始")

            ''２世代 10.資格喪失基本登録 Create 2011/11/20 'START'    '
            For Each rowData In p_dtDetail.Select("CERTIFICATION_ID='" & p_strCertificationId & "'")
                ' Adds one new detail row for each matching source row. If no source row matches,
                ' nothing is added, and the AcceptChanges call after the loop still runs.
                rowAdd = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").NewRow()
                ' ID and serial number come from the parameters, not from the source row, so every
                ' copied row shares the caller's serial number.
                rowAdd.Item("CERTIFICATION_ID") = p_strCertificationId
                rowAdd.Item("SERIAL_NUMBER") = p_intSerialNo
                ' TARGET_YEAR is copied from the source row, unlike the summary row, which always
                ' takes the processing year.
                rowAdd.Item("TARGET_YEAR") = rowData.Item("TARGET_YEAR")
                rowAdd.Item("FEES_AMOUNT_1") = rowData.Item("FEES_AMOUNT_1")
                rowAdd.Item("REDUCE_AMOUNT_1") = rowData.Item("REDUCE_AMOUNT_1")
                rowAdd.Item("PAY_AMOUNT_1") = rowData.Item("PAY_AMOUNT_1")
                rowAdd.Item("ADD_AMOUNT_1") = rowData.Item("ADD_AMOUNT_1")
                rowAdd.Item("TOTAL_AMOUNT_1") = rowData.Item("TOTAL_AMOUNT_1")
                rowAdd.Item("FEES_AMOUNT_2") = rowData.Item("FEES_AMOUNT_2")
                rowAdd.Item("REDUCE_AMOUNT_2") = rowData.Item("REDUCE_AMOUNT_2")
                rowAdd.Item("PAY_AMOUNT_2") = rowData.Item("PAY_AMOUNT_2")
                rowAdd.Item("ADD_AMOUNT_2") = rowData.Item("ADD_AMOUNT_2")
                rowAdd.Item("TOTAL_AMOUNT_2") = rowData.Item("TOTAL_AMOUNT_2")
                rowAdd.Item("FEES_AMOUNT_3") = rowData.Item("FEES_AMOUNT_3")
                rowAdd.Item("REDUCE_AMOUNT_3") = rowData.Item("REDUCE_AMOUNT_3")
                rowAdd.Item("PAY_AMOUNT_3") = rowData.Item("PAY_AMOUNT_3")
                rowAdd.Item("ADD_AMOUNT_3") = rowData.Item("ADD_AMOUNT_3")
                rowAdd.Item("TOTAL_AMOUNT_3") = rowData.Item("TOTAL_AMOUNT_3")
                rowAdd.Item("FEES_AMOUNT_4") = rowData.Item("FEES_AMOUNT_4")
                rowAdd.Item("REDUCE_AMOUNT_4") = rowData.Item("REDUCE_AMOUNT_4")
                rowAdd.Item("PAY_AMOUNT_4") = rowData.Item("PAY_AMOUNT_4")
                rowAdd.Item("ADD_AMOUNT_4") = rowData.Item("ADD_AMOUNT_4")
                rowAdd.Item("TOTAL_AMOUNT_4") = rowData.Item("TOTAL_AMOUNT_4")
                rowAdd.Item("FEES_AMOUNT_5") = rowData.Item("FEES_AMOUNT_5")
                rowAdd.Item("REDUCE_AMOUNT_5") = rowData.Item("REDUCE_AMOUNT_5")
                rowAdd.Item("PAY_AMOUNT_5") = rowData.Item("PAY_AMOUNT_5")
                rowAdd.Item("ADD_AMOUNT_5") = rowData.Item("ADD_AMOUNT_5")
                rowAdd.Item("TOTAL_AMOUNT_5") = rowData.Item("TOTAL_AMOUNT_5")
                rowAdd.Item("FEES_AMOUNT_6") = rowData.Item("FEES_AMOUNT_6")
                rowAdd.Item("REDUCE_AMOUNT_6") = rowData.Item("REDUCE_AMOUNT_6")
                rowAdd.Item("PAY_AMOUNT_6") = rowData.Item("PAY_AMOUNT_6")
                rowAdd.Item("ADD_AMOUNT_6") = rowData.Item("ADD_AMOUNT_6")
                rowAdd.Item("TOTAL_AMOUNT_6") = rowData.Item("TOTAL_AMOUNT_6")
                rowAdd.Item("FEES_AMOUNT_7") = rowData.Item("FEES_AMOUNT_7")
                rowAdd.Item("REDUCE_AMOUNT_7") = rowData.Item("REDUCE_AMOUNT_7")
                rowAdd.Item("PAY_AMOUNT_7") = rowData.Item("PAY_AMOUNT_7")
                rowAdd.Item("ADD_AMOUNT_7") = rowData.Item("ADD_AMOUNT_7")
                rowAdd.Item("TOTAL_AMOUNT_7") = rowData.Item("TOTAL_AMOUNT_7")
                rowAdd.Item("FEES_AMOUNT_8") = rowData.Item("FEES_AMOUNT_8")
                rowAdd.Item("REDUCE_AMOUNT_8") = rowData.Item("REDUCE_AMOUNT_8")
                rowAdd.Item("PAY_AMOUNT_8") = rowData.Item("PAY_AMOUNT_8")
                rowAdd.Item("ADD_AMOUNT_8") = rowData.Item("ADD_AMOUNT_8")
                rowAdd.Item("TOTAL_AMOUNT_8") = rowData.Item("TOTAL_AMOUNT_8")
                rowAdd.Item("FEES_AMOUNT_9") = rowData.Item("FEES_AMOUNT_9")
                rowAdd.Item("REDUCE_AMOUNT_9") = rowData.Item("REDUCE_AMOUNT_9")
                rowAdd.Item("PAY_AMOUNT_9") = rowData.Item("PAY_AMOUNT_9")
                rowAdd.Item("ADD_AMOUNT_9") = rowData.Item("ADD_AMOUNT_9")
                rowAdd.Item("TOTAL_AMOUNT_9") = rowData.Item("TOTAL_AMOUNT_9")
                rowAdd.Item("FEES_AMOUNT_10") = rowData.Item("FEES_AMOUNT_10")
                rowAdd.Item("REDUCE_AMOUNT_10") = rowData.Item("REDUCE_AMOUNT_10")
                rowAdd.Item("PAY_AMOUNT_10") = rowData.Item("PAY_AMOUNT_10")
                rowAdd.Item("ADD_AMOUNT_10") = rowData.Item("ADD_AMOUNT_10")
                rowAdd.Item("TOTAL_AMOUNT_10") = rowData.Item("TOTAL_AMOUNT_10")
                rowAdd.Item("FEES_AMOUNT_11") = rowData.Item("FEES_AMOUNT_11")
                rowAdd.Item("REDUCE_AMOUNT_11") = rowData.Item("REDUCE_AMOUNT_11")
                rowAdd.Item("PAY_AMOUNT_11") = rowData.Item("PAY_AMOUNT_11")
                rowAdd.Item("ADD_AMOUNT_11") = rowData.Item("ADD_AMOUNT_11")
                rowAdd.Item("TOTAL_AMOUNT_11") = rowData.Item("TOTAL_AMOUNT_11")
                rowAdd.Item("FEES_AMOUNT_12") = rowData.Item("FEES_AMOUNT_12")
                rowAdd.Item("REDUCE_AMOUNT_12") = rowData.Item("REDUCE_AMOUNT_12")
                rowAdd.Item("PAY_AMOUNT_12") = rowData.Item("PAY_AMOUNT_12")
                rowAdd.Item("ADD_AMOUNT_12") = rowData.Item("ADD_AMOUNT_12")
                rowAdd.Item("TOTAL_AMOUNT_12") = rowData.Item("TOTAL_AMOUNT_12")
                rowAdd.Item("FEES_TOTAL") = rowData.Item("FEES_TOTAL")
                rowAdd.Item("REDUCE_TOTAL") = rowData.Item("REDUCE_TOTAL")
                rowAdd.Item("PAY_TOTAL") = rowData.Item("PAY_TOTAL")
                rowAdd.Item("ADD_TOTAL") = rowData.Item("ADD_TOTAL")
                rowAdd.Item("ALL_TOTAL") = rowData.Item("ALL_TOTAL")
                g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Rows.Add(rowAdd)
            Next
            ' Called once after the loop, so all rows added in this call are marked Unchanged
            ' together. A data adapter would not insert them.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]setShinseiInfo_BefKingakuDtl：終了")

        End Try
    End Sub
#End Region

#Region "データ検索"
    ''' <summary>データ検索</summary>
    ''' <param name="p_dstData">データテーブル</param>
    ''' <param name="p_intDispMode">画面表示モード（0:登録、1:変更）</param>
    ''' <param name="p_strCertificationIdList">検索対象とする受給資格者コードリスト（１０万件対応）</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet, ByVal p_intDispMode As Integer,
                           Optional ByVal p_strCreditFlag As String = "0",
                           Optional ByVal p_strCertificationIdList As String = "")
        ' Using disposes the DB object even if Open fails. Close in the Finally block runs first
        ' on every path out of the Try.
        Using clsMasterDB As New clsDBCommon
            Try
                ' The connection target is the school database file path held in g_strSchoolFile.
                Call clsMasterDB.Open(g_strSchoolFile)
                ' Passes the open DB object to the overload that does the search and fills
                ' p_dstData. By default the credit flag is "0" and the ID list is empty.
                Call DataSearch(clsMasterDB, p_dstData, p_intDispMode, p_strCreditFlag, p_strCertificationIdList)
            Catch ex As Exception
                ' Rethrown so the caller sees the failure. The Finally block still closes the
                ' database first.
                Throw ex
            Finally
                Call clsMasterDB.Close()
            End Try
        End Using
    End Sub
#End Region

End Class
