' Imports a changed-application CSV into the form's in-memory dataset, recalculates it, and later
' writes the result into the school database file. Helper routines here fill the dataset and build
' the SQL. CsvFileInput reads the file and checks its serial numbers. It then loads g_dstData in
' batches of up to 100 IDs, lays the CSV values over the loaded rows, runs the per-row calculation
' and updates the master file. UpdateDB writes whatever g_dstData holds at that moment, so the
' import and recalculation must already have filled it. It replaces each application's stored rows
' inside one transaction, reloads in decide mode and writes the output CSV before committing.
' g_dstData, g_dstCopy, g_intDispMode, g_strCreditFlag and the serial and modify numbers are
' form-level state shared by all these steps.
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Controls
Imports GrapeCity.ActiveReports.Document


Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

    'データセット
    '表示モード

    'マスターファイルスキーマ

    'csv出力ファイルパス

    'csvファイル名

    ''' <summary>
    ''' データ検索処理
    ''' </summary>
    ''' <param name="dbAcr">[IN]clsDBCommonオブジェクト</param>
    ''' <param name="p_dstData">[OUT]データセット</param>
    ''' <param name="p_intDispMode">[IN]表示モード</param>
    ''' <param name="p_strCertificationIdList">[IN]申請IDリスト</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef dbAcr As clsDBCommon, ByRef p_dstData As DataSet, ByVal p_intDispMode As Integer, Optional ByVal p_strCreditFlag As String = "0", Optional ByVal p_strCertificationIdList As String = "")
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]DataSearch：開始", Nothing)

            ' Application rows are loaded first, and the other tables are filled only when at
            ' least one application row came back. Every SQL builder receives the same display
            ' mode and quoted ID list.
            dbAcr.Fill(CreateSQL_SelectShinseiInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO"))
            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then

                dbAcr.Fill(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_BASE"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_State(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_STATE"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Teishi(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Kasan(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_KASAN"))

                ' Group and unit tables are loaded only for credit-based data outside CSV import
                ' mode. During import, T_GROUP_INFO is instead filled by CsvFileInput from the CSV
                ' group lines.
                If p_strCreditFlag = "1" AndAlso p_intDispMode <> enDispMode.eCsvIn Then
                    dbAcr.Fill(CreateSQL_SelectGroupInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_GROUP_INFO"))
                    dbAcr.Fill(CreateSQL_SelectJksDaityo_Tanni(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_UNITS"))
                End If

                ' The before-amount table is needed only when decided data is displayed.
                If p_intDispMode = enDispMode.eDecide Then
                    dbAcr.Fill(CreateSQL_SelectShinseiInfo_BefKingaku(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU"))
                End If

                ' In decide and display modes a START_YM equal to 9999/12/01 is blanked to DBNull.
                ' The test compares string forms, so it relies on the column value formatting the
                ' same way as the parsed DateTime under the current culture.
                If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                    For Each dr As DataRow In p_dstData.Tables("T_SHINSEIINFO").Rows
                        If dr("START_YM").ToString = CType("9999/12/01", DateTime).ToString Then dr("START_YM") = DBNull.Value
                    Next
                End If
            End If
            ' g_dstCopy is replaced with a full copy even when no application rows were found, so
            ' an empty search also empties it. UpdateDB later reads the detail table from this
            ' copy.
            g_dstCopy = p_dstData.Copy()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]DataSearch：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' マスタファイルのT_SCL_SETTISYAを更新します。
    ''' </summary>
    ''' <param name="p_objData"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSclSettisya(ByRef p_objData As Object)
        Using dbCmn As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateSclSettisya：開始", Nothing)

                ' The master file gets its own connection and transaction, separate from the
                ' school file used by UpdateDB, so this single update commits on its own.
                dbCmn.Open(g_strMasterFile)
                dbCmn.BeginTransaction()
                dbCmn.Execute(CreateSQL_SclSettisyaUpdate(p_objData).ToString)
                dbCmn.Commit()

            Catch ex As Exception
                ' On failure the update is rolled back and the exception rethrown. Finally closes
                ' the connection before Using disposes the object.
                dbCmn.Rollback()
                Throw ex
            Finally
                dbCmn.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateSclSettisya：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' マスタファイルを更新します。
    ''' </summary>
    ''' <param name="p_objData"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSchool(ByRef p_objData As Object)
        Using dbCmn As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateSclSettisya：開始", Nothing)

                ' Same open, execute and commit pattern as UpdateSclSettisya against the master
                ' file. CsvFileInput calls the two in turn, so a failure here does not undo the
                ' already committed T_SCL_SETTISYA update.
                dbCmn.Open(g_strMasterFile)
                dbCmn.BeginTransaction()
                dbCmn.Execute(CreateSQL_SchoolUpdate(p_objData).ToString)
                dbCmn.Commit()

            Catch ex As Exception
                dbCmn.Rollback()
                Throw ex
            Finally
                dbCmn.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateSclSettisya：終了", Nothing)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' 加算区分取得処理
    ''' </summary>
    ''' <param name="p_strCertificationId">[IN]申請ID</param>
    ''' <returns>取得した加算区分</returns>
    Private Function getKasanKubun(ByVal p_strCertificationId As String) As String
        Dim drS As DataRow()
        Dim drB As DataRow()
        Dim getKasan As String = ""
        Dim shinseiKbn As String = ""
        Dim dtStYm As DateTime
        Dim mh As Integer = 0
        Dim nendo As Integer = 0
        Try
            ' Requires an application row for the ID with a non-null START_YM. Otherwise drS(0) or
            ' CDate throws, and the exception goes to the caller.
            drS = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & EscapeFilterValue(p_strCertificationId) & "'")
            drB = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & EscapeFilterValue(p_strCertificationId) & "'")
            shinseiKbn = drS(0)("APPLY_KUBUN").ToString
            dtStYm = CDate(drS(0)("START_YM"))
            ' START_YM yields both the year value matched against TARGET_YEAR and the slot number
            ' that picks the KASAN_KBN_n column. For example, a month mapped to 4 reads
            ' KASAN_KBN_4.
            nendo = clsCalcCommon.funcDate2year(dtStYm)
            mh = clsCalcCommon.funcMh2MhNo(dtStYm.Month)

            '加算区分を抽出します。
            Dim drK As DataRow() = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & EscapeFilterValue(p_strCertificationId) & "' AND TARGET_YEAR = '" & CStr(nendo) & "'")
            ' With no add-on row for that year the function returns an empty string. Only the
            ' first matching row is read.
            If drK.Length > 0 Then
                getKasan = drK(0)("KASAN_KBN_" & mh.ToString()).ToString
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return getKasan
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted DataTable.Select literal; for
    ''' example, A'B becomes A''B. Nothing becomes an empty string, which then matches only rows
    ''' with an empty ID.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal p_strValue As String) As String
        If p_strValue Is Nothing Then Return ""
        Return p_strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True only after the import, recalculation and master-file updates have all finished.
    ''' A short file, a failed serial-number check or an unknown ID returns False, and exceptions
    ''' are rethrown after the end-of-run log entry.
    ''' </summary>
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean
        Dim boolProcess As Boolean = True
        Dim ret As Boolean = False
        Dim csvOutflag As Boolean = False
        Dim flagbreak As Boolean = False
        Dim intTransCnt As Integer = 0
        Dim strCertificationIdList As String = ""
        Dim strCertificationId As String = ""
        ' lstLines receives one record per CSV line, lstRows collects the distinct IDs, and
        ' htSerialNo maps each ID to its serial number.
        Dim lstLines As New System.Collections.ArrayList
        Dim lstRows As New System.Collections.ArrayList
        Dim htSerialNo As New System.Collections.Hashtable
        Dim csv1 As clsCsvCommon.csvInHenkouShinsei
        Dim csvIn As clsCsvCommon.csvInHenkouShinsei
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]CsvFileInput：開始", Nothing)
            ' InputCSV reports through its return value whether the file could be read.
            csvOutflag = clsCsvCommon.InputCSV(9, p_strFileName, lstLines, 0, "")
            If csvOutflag Then
                ' Entries 0 to 2 hold the header, the T_SCL_SETTISYA data and the school data, so
                ' a file with at least one application entry has four or more entries. A shorter
                ' file returns False without any message.
                If lstLines.Count < 4 Then
                    Return False
                End If

                ' The mode is set and the dataset emptied before any search, so the batched
                ' searches below start from an empty dataset in import mode.
                g_intDispMode = enDispMode.eCsvIn
                g_dstData.Clear()

                ' The header entry supplies the input file name, application round and modify
                ' count, which the T_STATE_MANAGE insert uses later.
                csv1 = lstLines(0)
                g_strInCsvName = csv1.strCSVFileName '入力csvファイル名
                g_intStateSerialNo = csv1.strSinSeiKai     '申請回
                g_intModifyNo = csv1.strSyuuseiKai  '修正回数

                lstRows.Clear()
                For Each p As clsCsvCommon.csvInHenkouShinsei In lstLines
                    ' Only entries with both an ID and a serial number count. Hashtable.Add throws
                    ' on a repeated key, so an ID on two such entries aborts the import with an
                    ' exception. g_strCreditFlag ends as the flag of the last new ID seen, and
                    ' that one value later governs every row.
                    If clsCommon.CheckSetValue(p.strCertificationId) AndAlso clsCommon.CheckSetValue(p.strShinseiSerialNumber) Then
                        htSerialNo.Add(p.strCertificationId, CInt(p.strShinseiSerialNumber))

                        If Not lstRows.Contains(p.strCertificationId) Then
                            lstRows.Add(p.strCertificationId)
                            g_strCreditFlag = p.strCreditFlag
                        End If
                    End If
                Next
                ' Sorting fixes the batch order and makes the first ID in the warning below the
                ' smallest one.
                lstRows.Sort()

                'シリアル番号のチェックを行う。
                ret = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_intStateSerialNo, htSerialNo, True, False)
                If Not ret Then
                    Return False
                End If

                ' IDs are joined into a quoted, comma-separated list and searched in batches of
                ' 100; for example, 250 IDs give searches of 100, 100 and 50. Quotes inside an ID
                ' are doubled so each literal stays closed.
                For intCnt As Integer = 0 To lstRows.Count - 1
                    strCertificationIdList += "'" & CStr(lstRows(intCnt)).Replace("'", "''") & "', "
                    intTransCnt += 1

                    If intTransCnt = 100 OrElse intCnt = lstRows.Count - 1 Then
                        ' Cuts the trailing comma and space, turning 'A', 'B',  into 'A', 'B'.
                        strCertificationIdList = strCertificationIdList.Substring(0, strCertificationIdList.Length - 2)

                        DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, strCertificationIdList)
                        intTransCnt = 0
                        strCertificationIdList = ""

                    End If
                Next

                ' If no base ledger row came back for any ID, the warning names the first sorted
                ' ID and the form returns to default mode.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", lstRows.Item(0), "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return False
                End If

                ' Application entries start at index 3. An entry without a group name overwrites
                ' the loaded base and application rows. An entry with one adds a T_GROUP_INFO row,
                ' but only for credit-based data.
                For i As Integer = 3 To lstLines.Count - 1

                    csvIn = lstLines(i)
                    strCertificationId = csvIn.strCertificationId
                    ' Each lookup escapes the ID so a quote in it cannot break the filter
                    ' expression.
                    Dim dr1() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & EscapeFilterValue(strCertificationId) & "'")
                    Dim dr2() As DataRow = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & EscapeFilterValue(strCertificationId) & "'")

                    If dr1.Length > 0 Then
                        If (clsCommon.CheckSetValue(csvIn.strGroupName) = False) Then
                            dr1(0)("CERTIFICATE_STATUS") = csvIn.strCertificateStatus
                            ' The entry's own credit flag chooses between the fee columns and the
                            ' credit-registration columns. The plan amounts and DATE1 are written
                            ' in both cases.
                            If csvIn.strCreditFlag = "0" Then
                                dr1(0)("FEES") = csvIn.strFees
                                dr1(0)("REDUCE_AMOUNT") = csvIn.strReduceAmount
                            Else
                                dr1(0)("CREDIT_REGISTER_KIKAN") = csvIn.strCreditRegisterKikan
                                dr1(0)("CREDIT_REGISTER_UNITS") = csvIn.strCreditRegisterUnits
                                dr1(0)("RUISEKI_UNITS") = csvIn.strRuisekiUnits
                            End If
                            dr1(0)("PLAN_BASE_AMOUNT") = csvIn.strPlanBaseAmount
                            dr1(0)("PLAN_ADD_AMOUNT") = csvIn.strPlanAddAmount
                            dr1(0)("PLAN_PAY_AMOUNT") = csvIn.strPlanPayAmount
                            ' convNullToDBNull is applied here so an empty CSV date can be stored
                            ' in the date column.
                            dr1(0)("DATE1") = clsCommon.convNullToDBNull(csvIn.strDate1)

                            ' Assumes an application row exists for every ID that has a base row.
                            ' STATUS is set to "2" for each overwritten application.
                            dr2(0)("SERIAL_NUMBER") = csvIn.strShinseiSerialNumber
                            dr2(0)("APPLY_DAY") = csvIn.strShinseiApplyDay
                            dr2(0)("APPLY_KUBUN") = csvIn.strShinseiApplyKubun
                            dr2(0)("START_YM") = csvIn.strShinseiStartYm
                            dr2(0)("STATUS") = "2"
                            dr2(0)("SETVALUE") = csvIn.strShinseiSetValue
                            dr2(0)("SETVALUE2") = csvIn.strShinseiSetValue2
                            dr2(0)("SETVALUE3") = csvIn.strShinseiSetValue3
                            dr2(0)("SETVALUE4") = csvIn.strShinseiSetValue4
                            dr2(0)("SETVALUE5") = csvIn.strShinseiSetValue5
                            dr2(0)("SCHOOL_SERIAL_NUMBER") = csvIn.strShinseiSchoolSerialNumber
                            dr2(0)("BIKOU") = csvIn.strShinseiBikou
                        Else
                            If g_strCreditFlag = "1" Then
                                Dim drGroup As DataRow
                                ' The new group row takes ROW_ID from the base row, which ties it
                                ' to that ledger entry.
                                drGroup = g_dstData.Tables("T_GROUP_INFO").NewRow
                                drGroup("CERTIFICATION_ID") = strCertificationId
                                drGroup("GROUP_ID") = csvIn.strGroupId
                                drGroup("GROUP_NAME") = csvIn.strGroupName
                                drGroup("UNITS") = csvIn.strUnits
                                drGroup("START_YM") = csvIn.strGroupStartYm
                                drGroup("REGISTER_KIKAN") = csvIn.strRegisterKikan
                                drGroup("BIKOU") = csvIn.strGroupBikou
                                drGroup("ROW_ID") = dr1(0)("ROW_ID")
                                g_dstData.Tables("T_GROUP_INFO").Rows.Add(drGroup)
                            End If
                        End If
                    Else
                        ' An entry whose ID has no base row aborts the whole import at the first
                        ' such ID. Both datasets are cleared so nothing partial remains to be
                        ' saved.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", strCertificationId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        g_intDispMode = enDispMode.eDefault
                        g_dstData.Clear()
                        g_dstCopy.Clear()
                        flagbreak = True
                        Exit For
                    End If
                Next

                If flagbreak Then
                    Return False
                End If

                ' AcceptChanges runs before and after the calculations so no row carries pending
                ' change state. UpdateDB writes rows with explicit delete and insert statements
                ' and does not rely on row states.
                g_dstData.AcceptChanges()

                ' CalcData or CalcDataUnit receives each application row's index, chosen by the
                ' single g_strCreditFlag.
                For i As Integer = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                    If g_strCreditFlag = "0" Then
                        CalcData(i)
                    Else
                        CalcDataUnit(i)
                    End If
                Next
                g_dstData.AcceptChanges()

                ' The master file is touched only after all in-memory work has succeeded. Entries
                ' 1 and 2 carry the data for the two separate updates.
                UpdateSclSettisya(lstLines(1))

                UpdateSchool(lstLines(2))

                setDataGridView()

                ' The input CSV is removed only on this success path; early returns leave it in
                ' place.
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
            Else
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                boolProcess = False
            End If

        Catch ex As Exception
            boolProcess = False
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]CsvFileInput：終了", Nothing)
        End Try
        Return boolProcess
    End Function
    ''' <summary>
    ''' データ更新処理
    ''' </summary>
    ''' <param name="p_intUpdateCount">[IN/OUT]更新件数</param>
    ''' <returns>True：更新成功、False：更新失敗</returns>
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean
        Dim blnRet As Boolean = False
        ' The output CSV path is built up front so the Catch block can delete a partly written
        ' file.
        Dim strCsvFullName As String = Path.Combine(g_strCsvOutputPath, g_strCSVFullFileName)

        Using db = New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateDB：開始", Nothing)

                'スクールファイルオープン
                db.Open(g_strSchoolFile)

                'トランザクション開始
                db.BeginTransaction()

                'シリアル番号の削除
                db.Execute("DELETE FROM T_STATE_MANAGE" & _
                           " WHERE SERIAL_NUMBER = '" & CStr(g_intStateSerialNo) & "'")

                'T_事業計画状況管理 Insert
                db.Execute(CreateSQL_InsertStateManage)

                ' Each application is written by delete-then-insert within the one transaction. A
                ' failure on any application therefore rolls back every earlier one, as well as
                ' the T_STATE_MANAGE replacement.
                For Each drData As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    Dim strCertificationId As String = CStr(drData("CERTIFICATION_ID"))
                    ' The ID is escaped twice over: RpKg for SQL literals sent to the database,
                    ' and EscapeFilterValue for DataTable.Select filters.
                    Dim strIdSql As String = clsDBCommon.RpKg(strCertificationId)
                    Dim strIdFilter As String = EscapeFilterValue(strCertificationId)
                    Dim dr1() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                    Dim startDt As DateTime = CType(dr1(0)("START_DT"), DateTime)
                    Dim strshinseiCase As String = drData("APPLY_KUBUN").ToString()
                    Dim intSerialNum As Integer = CInt(drData("SERIAL_NUMBER"))
                    Dim startYm As DateTime = CType(drData("START_YM"), DateTime)

                    ' The application row is keyed by the form's serial number, the ID and the
                    ' row's own serial number.
                    db.Execute("DELETE FROM T_SHINSEIINFO WHERE SCHOOL_SERIAL_NUMBER = " & CStr(g_intStateSerialNo) & " AND CERTIFICATION_ID = '" & strIdSql & "' AND SERIAL_NUMBER = " & CStr(intSerialNum))
                    db.Execute(CreateSQL_InsertSinseiInfo(drData))

                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID = '" & strIdSql & "' AND SERIAL_NUMBER = " & CStr(intSerialNum))
                    ' Before-amount rows are built from the detail table in g_dstCopy rather than
                    ' the recalculated g_dstData, then read back from g_dstData. Only the first
                    ' matching row is inserted, so at least one must exist.
                    setShinseiInfo_BefKingaku(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSerialNum, startYm)
                    Dim drBefShinseiInfo() = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                    db.Execute(CreateSQL_InsertSinseiInfo_BefKingaku(drBefShinseiInfo(0)))

                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU_DTL WHERE CERTIFICATION_ID = '" & strIdSql & "' AND SERIAL_NUMBER = " & CStr(intSerialNum))
                    ' Every before-amount detail row for the ID is inserted, not just the first.
                    setShinseiInfo_BefKingakuDtl(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSerialNum)
                    Dim drBefShinseiInfoDtls() = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                    For Each drBefShinseiInfoDtl As DataRow In drBefShinseiInfoDtls
                        db.Execute(CreateSQL_InsertSinseiInfo_BefKingakuDtl(drBefShinseiInfoDtl))
                    Next

                    db.Execute(CreateSQL_UpdateJksDaityo_Base(dr1(0)))

                    ' T_JKSDAITYO_STATE, T_JKSDAITYO_DETAIL and T_JKSDAITYO_TEISHI are replaced
                    ' wholesale per ID. Every stored row for the ID is deleted and the in-memory
                    ' rows reinserted, so a row absent from memory disappears from the file.
                    db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strIdSql & "'")
                    For Each drData2 As DataRow In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                        db.Execute(CreateSQL_InsertJksDaityo_State(drData2))
                    Next

                    db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strIdSql & "'")
                    For Each drData3 As DataRow In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                        db.Execute(CreateSQL_InsertJksDaityo_Detail(drData3))
                    Next

                    db.Execute("DELETE FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID = '" & strIdSql & "'")
                    For Each drDataT As DataRow In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                        db.Execute(CreateSQL_InsertJksDaityo_Teishi(drDataT))
                    Next

                    ' Group and unit rows are replaced the same way, but only for credit-based
                    ' data.
                    If g_strCreditFlag = "1" Then
                        db.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & strIdSql & "'")
                        For Each drData2 As DataRow In g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                            db.Execute(CreateSQL_InsertGroupInfo(drData2))
                        Next
                        db.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strIdSql & "'")
                        For Each drDataT As DataRow In g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID = '" & strIdFilter & "'")
                            db.Execute(CreateSQL_InsertJksDaityo_Tanni(drDataT))
                        Next
                    End If
                    ' The count is added to the caller's value rather than reset. If a later
                    ' application fails, it already includes the applications written before it.
                    p_intUpdateCount += 1
                Next
                ' The datasets are cleared and reloaded in decide mode through the same
                ' connection, inside the uncommitted transaction, so the reload sees the new rows.
                ' Passing "0" skips the group and unit tables.
                g_dstData.Clear()
                g_dstCopy.Clear()

                g_intDispMode = enDispMode.eDecide
                DataSearch(db, g_dstData, g_intDispMode, "0", "")

                ' The success message and CsvFileOut both come before Commit. If CsvFileOut
                ' throws, the database changes are rolled back and the file at strCsvFullName is
                ' deleted.
                If p_intUpdateCount > 0 Then
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    CsvFileOut()
                End If

                'トランザクションコミット
                db.Commit()

                blnRet = True
            Catch ex As Exception
                Call db.Rollback()
                ' CSVファイル削除
                Call clsCsvCommon.DeleteFile(strCsvFullName)
                Throw ex
            Finally
                'ADOクローズ
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateDB：終了", Nothing)
            End Try
        End Using

        Return blnRet
    End Function

    ''' <summary>
    ''' Rewrites every in-memory application row through CreateSQL_UpdateShinseiInfo_FileOut in one
    ''' transaction. Either all rows are updated or, on any failure, none are; the result is True
    ''' only after the commit.
    ''' </summary>
    Private Function UpdateShinseiInfo() As Boolean
        Dim blnRet As Boolean = False
        Using db = New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateShinseiInfo：開始", Nothing)

                'スクールファイルオープン
                db.Open(g_strSchoolFile)

                'トランザクション開始
                db.BeginTransaction()

                For Each dr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    db.Execute(CreateSQL_UpdateShinseiInfo_FileOut(dr))
                Next

                'トランザクションコミット
                db.Commit()

                blnRet = True
            Catch ex As Exception
                'ロールバック
                Call db.Rollback()
                Throw ex
            Finally
                'ADOクローズ
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]UpdateShinseiInfo：終了", Nothing)
            End Try
        End Using
        Return blnRet
    End Function

    ''' <summary>
    ''' T_事業計画状況管理INSERT用のSQLを作成します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertStateManage() As String
        Dim strSQL As System.Text.StringBuilder
        Try
            ' Builds one INSERT from clsDefine globals and the form's header fields. The
            ' prefecture ID, school type and both CSV names pass through RpKg; the serial number
            ' is written unquoted as a number, and the other values are quoted.
            strSQL = New System.Text.StringBuilder()
            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_STATE_MANAGE ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , SYORI_KBN ")
            strSQL.AppendLine(" , MODIFY_TIMES ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            strSQL.AppendLine(" , SHINSA_CSV_FILE_NAME ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ") '都道府県ID
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ") '学校種
            strSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ") '学校ID
            strSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ") '課程
            strSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString & "' ") '年度
            strSQL.AppendLine(" , " & g_intStateSerialNo.ToString) 'シリアル番号
            strSQL.AppendLine(" ,0 ") '削除フラグ
            ' SYORI_KBN is always written as "06" for rows this form creates.
            strSQL.AppendLine(" ,'" & "06" & "' ") '処理区分
            strSQL.AppendLine(" ,'" & g_intModifyNo.ToString & "' ") '修正回数
            strSQL.AppendLine(" ,'" & "2 " & "' ") '状態
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvName) & "'") 'CSVファイル名
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strOutCsvName) & "'") 'CSVファイル名
            ' datetime('now', 'localtime') is SQLite's function, so both timestamps are taken by
            ' the database at execution time in local time.
            strSQL.AppendLine(" ,   datetime('now' , 'localtime') ")   '登録年月日
            strSQL.AppendLine(" ,   '" & clsDefine._strUserID & "' ")                  '登録者
            strSQL.AppendLine(" ,   datetime('now' , 'localtime') ")   '更新年月日
            strSQL.AppendLine(" ,   '" & clsDefine._strUserID & "' ")                  '更新者
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
