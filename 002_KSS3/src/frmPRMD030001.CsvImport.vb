Imports KSS3.clsDefine
Partial Public Class frmPRMD030001
    Inherits Form

#Region "定数"

    ' フォームID

#End Region

#Region "変数"

#End Region

#Region "CSV情報読み込み"

    ''' <summary>
    ''' CSV情報の読込みを行う
    ''' </summary>
    ''' <param name="p_strFileName">入力するファイル名</param>
    ''' <returns>True：読込処理  False：キャンセル</returns>
    ''' <remarks></remarks>
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean

        ' blnRet is the result only for paths that reach the end. The early Return False
        ' statements bypass it, and the Finally log line still runs for them.
        Dim blnRet As Boolean = True
        Dim rtn As Boolean = False
        Dim flg As Boolean = False
        Dim blnBreak As Boolean = False

        Dim intN As Integer = 0
        Dim defArr As String = ""
        Dim strCertificationId As String = ""
        Dim arrString As New ArrayList
        Dim arrSemiferous As New ArrayList
        Dim hs As New Hashtable
        Dim con As clsCsvCommon.csvInHenkouShinsei

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CsvFileInput：開始")

            ' CSV読み込み処理
            rtn = clsCsvCommon.InputCSV(9, p_strFileName, arrString, 0, "")

            ' CSVデータが取得できた場合、データセット作成
            If rtn = True Then

                '指定されたフォルダ内にCSVファイルが存在しない場合
                If arrString.Count < 4 Then
                    ' Fewer than four parsed entries returns False with no message. The code below
                    ' reads header data from entries 0 to 2 and person records from index 3
                    ' onward.
                    Return False
                End If

                ' Switching to eCsvIn makes the DataSearch calls below build IN-list queries.
                ' g_dstData is emptied first so the batches add only this file's rows.
                g_intDispMode = enDispMode.eCsvIn
                g_dstData.Clear()

                ' Entry 0 supplies the file name, the state serial number and the modify count.
                ' CInt throws InvalidCastException if either count is not numeric.
                con = arrString(0)
                g_strInCsvName = con.strCSVFileName
                g_intStateSerialNo = CInt(con.strSinSeiKai)
                g_intModifyNo = CInt(con.strSyuuseiKai)

                'CSVから一意の認定者を抽出する
                arrSemiferous.Clear()
                ' Walks every entry, header entries included. Only entries whose certification ID
                ' and application serial both pass CheckSetValue are collected.
                For Each s As clsCsvCommon.csvInHenkouShinsei In arrString
                    ' 認定者ID+シリアル番号が存在するか
                    If clsCommon.CheckSetValue(s.strCertificationId) AndAlso _
                       clsCommon.CheckSetValue(s.strShinseiSerialNumber) Then
                        ' Hashtable.Add throws ArgumentException when the same certification ID
                        ' appears twice, so a file that repeats an ID ends the import through the
                        ' Catch.
                        hs.Add(s.strCertificationId, CInt(s.strShinseiSerialNumber))
                        ' arrSemiferous keeps each ID once. g_strCreditFlag is overwritten for
                        ' each newly collected ID, so it ends up holding the flag of the last such
                        ' entry in file order.
                        If Not arrSemiferous.Contains(s.strCertificationId) Then
                            arrSemiferous.Add(s.strCertificationId)
                            g_strCreditFlag = s.strCreditFlag
                        End If
                        'インポートファイル内の認定者IDを収集する
                    End If
                Next

                ' Sorting puts the batches, and the ID named in the empty-result message, in
                ' ascending ID order.
                arrSemiferous.Sort()

                '対象CSVのシリアル番号チェック
                flg = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_intStateSerialNo, hs, True, False)
                ' The serial check receives the school file, g_intStateSerialNo and the
                ' ID-to-serial table. A False result stops the import with no further message
                ' here.
                If flg = False Then
                    Return False
                End If

                '100件ずつ認定者情報を抽出する
                For i As Integer = 0 To arrSemiferous.Count - 1

                    ' Builds a quoted, comma-separated list for the IN clause. For example, 250
                    ' IDs give batches of 100, 100 and 50, so DataSearch runs three times and
                    ' appends each batch to g_dstData. After the last two characters are trimmed,
                    ' a batch reads 'A', 'B'.
                    defArr += "'" & clsDBCommon.RpKg(CStr(arrSemiferous.Item(i))) & "', "
                    intN += 1

                    ' A batch is flushed at 100 IDs or at the last ID, whichever comes first. intN
                    ' and defArr are then reset so the next batch starts empty.
                    If intN = 100 OrElse i = arrSemiferous.Count - 1 Then

                        '最後の2文字（カンマ、半角スペース）を切り落とす
                        defArr = defArr.Substring(0, defArr.Length - 2)

                        '100件、もしくは最終件まで認定者情報を取得
                        Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, defArr)
                        intN = 0
                        defArr = ""
                    End If
                Next

                'データセット作成できなかった場合
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    'メッセージ出力
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", arrSemiferous.Item(0), "", ""),
                            MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The screen returns to the default mode before returning. The CSV file is
                    ' kept, because it is deleted only at the end of the successful path.
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return False
                End If

                ' Records start at index 3. Each record's ID must exist in the T_JKSDAITYO_BASE
                ' rows loaded above, and its matching T_SHINSEIINFO row is taken as
                ' aryDrShinsei(0).
                For i As Integer = 3 To arrString.Count - 1

                    Dim csv As clsCsvCommon.csvInHenkouShinsei = arrString(i)
                    strCertificationId = csv.strCertificationId

                    '認定者IDでデータ検索
                    Dim aryDr() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    Dim aryDrShinsei() As DataRow = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                    ' There are three outcomes. With no group name, the loaded base and
                    ' application rows are updated in place. With a group name and g_strCreditFlag
                    ' '1', a T_GROUP_INFO row is added. With a group name and any other flag,
                    ' nothing changes.
                    If aryDr.Length > 0 Then
                        'グループ名が空白の場合（既存の学生の場合）
                        If Not clsCommon.CheckSetValue(csv.strGroupName) Then

                            aryDr(0)("CERTIFICATE_STATUS") = csv.strCertificateStatus
                            ' The per-record flag chooses which base columns are overwritten,
                            ' while the group branch below tests the global g_strCreditFlag
                            ' instead.
                            If csv.strCreditFlag = "0" Then
                                '単位制でない場合、認定月額、減額月額をセット
                                aryDr(0)("FEES") = csv.strFees
                                aryDr(0)("REDUCE_AMOUNT") = csv.strReduceAmount
                            Else
                                '単位制の場合、登録期間、登録単位、既修得単位をセット
                                aryDr(0)("CREDIT_REGISTER_KIKAN") = csv.strCreditRegisterKikan
                                aryDr(0)("CREDIT_REGISTER_UNITS") = csv.strCreditRegisterUnits
                                aryDr(0)("RUISEKI_UNITS") = csv.strRuisekiUnits
                            End If

                            ' The plan amounts and DATE2 are set whatever the flag; DATE2 passes
                            ' through convNullToDBNull before assignment.
                            aryDr(0)("PLAN_BASE_AMOUNT") = csv.strPlanBaseAmount
                            aryDr(0)("PLAN_ADD_AMOUNT") = csv.strPlanAddAmount
                            aryDr(0)("PLAN_PAY_AMOUNT") = csv.strPlanPayAmount
                            aryDr(0)("DATE2") = clsCommon.convNullToDBNull(csv.strDate2)

                            aryDrShinsei(0)("SERIAL_NUMBER") = csv.strShinseiSerialNumber
                            aryDrShinsei(0)("APPLY_DAY") = csv.strShinseiApplyDay
                            aryDrShinsei(0)("APPLY_KUBUN") = csv.strShinseiApplyKubun
                            aryDrShinsei(0)("START_YM") = csv.strShinseiStartYm
                            ' STATUS is forced to '2' rather than taken from the CSV.
                            aryDrShinsei(0)("STATUS") = "2"
                            aryDrShinsei(0)("SETVALUE") = csv.strShinseiSetValue
                            aryDrShinsei(0)("SETVALUE2") = csv.strShinseiSetValue2
                            aryDrShinsei(0)("SETVALUE3") = csv.strShinseiSetValue3
                            aryDrShinsei(0)("SCHOOL_SERIAL_NUMBER") = csv.strShinseiSchoolSerialNumber
                            aryDrShinsei(0)("BIKOU") = csv.strShinseiBikou

                        ElseIf g_strCreditFlag = "1" Then

                            'グループ名を持っており、単位制の場合
                            Dim drNew As DataRow = g_dstData.Tables("T_GROUP_INFO").NewRow

                            drNew("CERTIFICATION_ID") = strCertificationId
                            drNew("GROUP_ID") = csv.strGroupId
                            drNew("GROUP_NAME") = csv.strGroupName
                            drNew("UNITS") = csv.strUnits
                            drNew("START_YM") = csv.strGroupStartYm
                            drNew("REGISTER_KIKAN") = csv.strRegisterKikan
                            drNew("BIKOU") = csv.strGroupBikou
                            ' ROW_ID is copied from the base row, where the base query selected
                            ' ROWID AS ROW_ID. T_GROUP_INFO columns not set here keep whatever the
                            ' new DataRow holds.
                            drNew("ROW_ID") = aryDr(0)("ROW_ID")
                            g_dstData.Tables("T_GROUP_INFO").Rows.Add(drNew)

                        End If
                    Else
                        'メッセージ出力
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", strCertificationId, "", ""), _
                                                    MessageBoxIcon.Exclamation, _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxDefaultButton.Button1)
                        ' An ID missing from the loaded data ends the whole import. Both DataSets
                        ' are cleared and Exit For leaves the loop, so changes applied to earlier
                        ' records are discarded too.
                        g_intDispMode = enDispMode.eDefault
                        g_dstData.Clear()
                        g_dstCopy.Clear()
                        blnBreak = True
                        Exit For
                    End If
                Next

                'データセット作成できなかった場合、処理終了
                If blnBreak = True Then
                    Return False
                End If

                ' AcceptChanges makes the CSV-applied values the rows' original values and sets
                ' every RowState to Unchanged before the amount calculation runs.
                g_dstData.AcceptChanges()

                '金額計算
                For i As Integer = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                    ' The global flag chooses CalcData or CalcDataUnit, and the chosen routine is
                    ' called with the row index into T_SHINSEIINFO. Every row uses the same
                    ' routine.
                    If g_strCreditFlag = "0" Then
                        '単位制でない場合
                        Call CalcData(i)
                    Else
                        '単位制の場合
                        Call CalcDataUnit(i)
                    End If
                Next

                ' A second AcceptChanges fixes the calculated values as the unchanged state of
                ' every row.
                g_dstData.AcceptChanges()

                ' Header entries 1 and 2 go to the settisya and school master updates.
                UpdateSclSettisya(arrString(1))
                UpdateSchool(arrString(2))

                ' データセットをDataGridViewに設定
                Call setDataGridView()

                '取込んだCSVファイルを削除
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

            Else
                'CSVデータが取得できなかった場合

                ' 取込対象のデータが存在しません
                ' 支給再開対象者が存在しません。
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                                                MessageBoxIcon.Exclamation, _
                                                MessageBoxButtons.OK, _
                                                MessageBoxDefaultButton.Button1)

                ' When InputCSV returns False, MSG_015 is shown and the function returns False,
                ' leaving g_dstData and the display mode untouched.
                blnRet = False

            End If
        Catch ex As Exception

            blnRet = False
            ' The flag is set and the exception rethrown; the Finally logging runs before the
            ' exception reaches the caller.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CsvFileInput：終了")
        End Try


        Return blnRet
    End Function

#End Region

#Region "DB更新"

    ''' <summary>
    ''' データの更新を実行します
    ''' </summary>
    ''' <param name="p_intUpdateCount">更新件数</param>
    ''' <returns>True:更新成功 False:更新失敗</returns>
    ''' <remarks></remarks>
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean
        Dim blnRet As Boolean = False

        Using cDB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateDB：開始")

                'DBとのコネクションをOpen
                cDB.Open(g_strSchoolFile)
                ' All deletes and inserts below run in one transaction on the school database
                ' file, so an exception rolls every one of them back.
                cDB.BeginTransaction()

                ' The state record for g_intStateSerialNo is replaced. The old row is deleted and
                ' CreateSQL_InsertStateManage inserts a new one carrying the current modify count
                ' and CSV name.
                cDB.Execute("DELETE FROM T_STATE_MANAGE WHERE SERIAL_NUMBER = '" & CStr(g_intStateSerialNo) & "'")
                cDB.Execute(CreateSQL_InsertStateManage)

                ' For each application row, every table tied to the certification ID is rewritten
                ' by delete-then-insert, so the database ends up holding the DataSet's rows for
                ' that ID.
                For Each dr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    Dim aryDr() As DataRow
                    Dim dateOrgBornDay As Date
                    Dim dateOrgStartYm As Date
                    Dim strApplyKubun As String
                    Dim strCertificationId As String
                    Dim intSchoolSerialNumber As Integer
                    strCertificationId = dr("CERTIFICATION_ID")
                    ' The base row is found by ID and aryDr(0) is read directly. CsvFileInput has
                    ' already stopped the import when an ID had no base row.
                    aryDr = CType(g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())

                    '変更前の生年月日、開始年月、申請区分、シリアル番号を取得
                    dateOrgBornDay = aryDr(0)("START_DT")
                    strApplyKubun = dr("APPLY_KUBUN").ToString
                    ' SERIAL_NUMBER and START_YM are read from the DataSet row, which CsvFileInput
                    ' filled from the CSV.
                    intSchoolSerialNumber = CInt(dr("SERIAL_NUMBER"))
                    dateOrgStartYm = CDate(dr("START_YM"))

                    ' The old application row is removed by state serial, ID and application
                    ' serial before CreateSQL_InsertSinseiInfo writes the new one.
                    cDB.Execute("DELETE FROM T_SHINSEIINFO WHERE SCHOOL_SERIAL_NUMBER = " & g_intStateSerialNo & " AND CERTIFICATION_ID = '" & _
                                                                clsDBCommon.RpKg(strCertificationId) & "' AND SERIAL_NUMBER = " & intSchoolSerialNumber)

                    cDB.Execute(CreateSQL_InsertSinseiInfo(dr))

                    cDB.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & _
                                "' AND SERIAL_NUMBER = " & intSchoolSerialNumber)

                    '申請情報_変更前金額情報をセット
                    Call setShinseiInfo_BefKingaku(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSchoolSerialNumber, dateOrgStartYm)

                    ' setShinseiInfo_BefKingaku must run first, because it fills
                    ' T_SHINSEIINFO_BEF_KINGAKU in g_dstData from the detail table in g_dstCopy.
                    ' Only the first row selected for the ID is inserted.
                    Dim drSinseiBefKingaku() As DataRow = CType(g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())

                    cDB.Execute(CreateSQL_InsertSinseiInfo_BefKingaku(drSinseiBefKingaku(0)))

                    cDB.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU_DTL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "' AND SERIAL_NUMBER = " & intSchoolSerialNumber)

                    '申請情報_変更前金額明細情報をセット
                    Call setShinseiInfo_BefKingakuDtl(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSchoolSerialNumber)

                    ' The detail rows for the ID are built by setShinseiInfo_BefKingakuDtl just
                    ' above, and each one is inserted.
                    Dim drSinseiBefKingakuDtl() As DataRow = CType(g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())

                    For Each dr1 As DataRow In drSinseiBefKingakuDtl
                        cDB.Execute(CreateSQL_InsertSinseiInfo_BefKingakuDtl(dr1))
                    Next

                    'T_JKSDAITYO_BASEテーブルのレコードを更新
                    cDB.Execute(CreateSQL_UpdateJksDaityo_Base(aryDr(0)))

                    ' The state, detail and stop tables are each cleared for the ID and refilled
                    ' from the DataSet. An ID with no rows in one of these tables ends up with
                    ' none in the database.
                    cDB.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")

                    'T_JKSDAITYO_STATEテーブルのレコードを更新
                    Dim aryDrState() As DataRow = CType(g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())
                    For Each drState As DataRow In aryDrState
                        cDB.Execute(CreateSQL_InsertJksDaityo_State(drState))
                    Next

                    cDB.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")

                    'T_JKSDAITYO_DETAILテーブルのレコードを更新
                    Dim aryDrDetail() As DataRow = CType(g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())
                    For Each drDetail As DataRow In aryDrDetail
                        cDB.Execute(CreateSQL_InsertJksDaityo_Detail(drDetail))
                    Next

                    cDB.Execute("DELETE FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")

                    'T_JKSDAITYO_TEISHIテーブルのレコードを更新
                    Dim aryDrTeishi() As DataRow = CType(g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())
                    For Each drTeishi As DataRow In aryDrTeishi
                        cDB.Execute(CreateSQL_InsertJksDaityo_Teishi(drTeishi))
                    Next

                    '単位制に関わるテーブル
                    If g_strCreditFlag = "1" Then
                        ' The group and unit tables are rewritten only when the global
                        ' g_strCreditFlag is '1'; otherwise their stored rows are left untouched.
                        cDB.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                        Dim aryDrGroup() As DataRow = CType(g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())
                        For Each drGroup As DataRow In aryDrGroup
                            cDB.Execute(CreateSQL_InsertGroupInfo(drGroup))
                        Next

                        '単位制利用の学校の場合
                        cDB.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                        Dim aryDrTanni() As DataRow = CType(g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID = '" & strCertificationId & "'"), DataRow())
                        For Each drTanni As DataRow In aryDrTanni
                            cDB.Execute(CreateSQL_InsertJksDaityo_Tanni(drTanni))
                        Next
                    End If

                    ' p_intUpdateCount is ByRef and is incremented from the caller's value, not
                    ' reset. A caller passing 0 with five application rows gets 5.
                    p_intUpdateCount = p_intUpdateCount + 1
                Next

                ' Clearing both DataSets and switching to eDecide makes DataSearch reload the data
                ' just written. DataSearch is given the open cDB and runs before Commit.
                g_dstData.Clear()
                g_dstCopy.Clear()

                g_intDispMode = enDispMode.eDecide

                DataSearch(cDB, g_dstData, g_intDispMode, "0", "")

                'データが存在する場合のみ表示
                If p_intUpdateCount > 0 Then
                    ' MSG_016 appears only when at least one row was written, and it is shown
                    ' before Commit.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), _
                                               MessageBoxIcon.Information, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxDefaultButton.Button1)
                End If


                ' Commit comes last, after the reload and the message. An exception anywhere
                ' before it reaches the Catch and rolls everything back.
                cDB.Commit()

                blnRet = True
            Catch ex As Exception
                cDB.Rollback()
                Throw ex
            Finally
                ' Finally closes the connection on both paths, and the Using block then disposes
                ' cDB.
                cDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateDB：終了")
            End Try
        End Using

        Return blnRet
    End Function

    ''' <summary>
    ''' 申請情報更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateShinseiInfo() As Boolean

        Dim blnRet As Boolean = False

        Using cDB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateShinseiInfo：開始")

                'DBとのコネクションをOpen
                cDB.Open(g_strSchoolFile)
                cDB.BeginTransaction()

                ' Every loaded application row gets the same notice date and document number from
                ' the form inside one transaction, so either all rows change or none do.
                For Each dr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    cDB.Execute(CreateSQL_UpdateShinseiInfo_FileOut(dr))
                Next

                cDB.Commit()

                blnRet = True
            Catch ex As Exception
                cDB.Rollback()
                Throw ex
            Finally
                cDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateShinseiInfo：終了")
            End Try
        End Using

        Return blnRet
    End Function

#End Region

#Region "SQL文(Insert)"

    ''' <summary>
    ''' データ登録SQL文を作成して返します(状態管理)
    ''' </summary>
    ''' <returns>データ登録SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertStateManage() As String

        Dim strSQL As String

        Try
            With New Text.StringBuilder

                .AppendLine("")
                .AppendLine("INSERT INTO T_STATE_MANAGE ")
                .AppendLine("(")
                .AppendLine("   TDFK_ID ")
                .AppendLine(" , SCHOOL_SYU ")
                .AppendLine(" , SCHOOL_ID ")
                .AppendLine(" , COURSE ")
                .AppendLine(" , TARGET_YEAR ")
                .AppendLine(" , SERIAL_NUMBER ")
                .AppendLine(" , DELETE_FLG ")
                .AppendLine(" , SYORI_KBN ")
                .AppendLine(" , MODIFY_TIMES ")
                .AppendLine(" , STATUS ")
                .AppendLine(" , SHINSEI_CSV_FILE_NAME ")
                .AppendLine(" , CREATE_DATE ")
                .AppendLine(" , CREATE_USER_ID ")
                .AppendLine(" , UPDATE_DATE ")
                .AppendLine(" , UPDATE_USER_ID ")

                .AppendLine(" ) ")
                .AppendLine("VALUES ")
                .AppendLine(" ( ")
                ' _strTDFKCode, _strSchoolShu, _strSchoolCode, _strSchoolCource, _intShoriNendo
                ' and _strUserID come from the imported clsDefine. The state serial is written
                ' unquoted as a number; the others are written as quoted text.
                .AppendLine("  '" & clsDBCommon.RpKg(_strTDFKCode) & "' ")
                .AppendLine(" ,'" & clsDBCommon.RpKg(_strSchoolShu) & "' ")
                .AppendLine(" ,'" & _strSchoolCode & "' ")
                .AppendLine(" ,'" & _strSchoolCource & "' ")
                .AppendLine(" ,'" & _intShoriNendo.ToString & "' ")
                .AppendLine(" , " & g_intStateSerialNo.ToString)
                .AppendLine(" ,0 ")
                ' SYORI_KBN is fixed at '03', and MODIFY_TIMES takes g_intModifyNo, which was read
                ' from CSV header entry 0.
                .AppendLine(" ,'03' ")
                .AppendLine(" ,'" & g_intModifyNo.ToString & "' ")
                .AppendLine(" ,'2 ' ")
                ' SHINSEI_CSV_FILE_NAME records the file name taken from the CSV header.
                .AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvName) & "'")
                .AppendLine(" ,   datetime('now' , 'localtime') ")
                .AppendLine(" ,   '" & _strUserID & "' ")
                .AppendLine(" ,   datetime('now' , 'localtime') ")
                .AppendLine(" ,   '" & _strUserID & "' ")
                .AppendLine(" ) ")

                strSQL = .ToString

            End With

        Catch ex As Exception

            Throw ex

        End Try

        ' strSQL is assigned inside the With block, and an exception is rethrown before this
        ' Return, so only a fully built statement is returned.
        Return strSQL

    End Function

    ''' <summary>
    ''' データ登録SQL文を作成して返します(申請情報)
    ''' </summary>
    ''' <param name="p_drRow">データを作成するためのデータレコード</param>
    ''' <returns>データ登録SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfo(ByVal p_drRow As DataRow) As String

        Dim strSQL As String

        Try
            With New Text.StringBuilder

                .AppendLine("")
                .AppendLine("INSERT INTO T_SHINSEIINFO ")
                .AppendLine("(")
                .AppendLine("   CERTIFICATION_ID ")
                .AppendLine(" , SERIAL_NUMBER ")
                .AppendLine(" , DELETE_FLG ")
                .AppendLine(" , APPLY_DAY ")
                .AppendLine(" , APPLY_KUBUN ")
                .AppendLine(" , START_YM ")
                .AppendLine(" , STATUS ")
                .AppendLine(" , SETVALUE ")
                .AppendLine(" , SETVALUE2 ")
                .AppendLine(" , SETVALUE3 ")
                .AppendLine(" , SETVALUE9 ")
                .AppendLine(" , SETVALUE10 ")
                .AppendLine(" , SCHOOL_SERIAL_NUMBER ")
                .AppendLine(" , BIKOU ")
                .AppendLine(" , CREATE_DATE ")
                .AppendLine(" , CREATE_USER_ID ")
                .AppendLine(" , UPDATE_DATE ")
                .AppendLine(" , UPDATE_USER_ID ")

                .AppendLine(" ) ")
                .AppendLine("VALUES ")
                .AppendLine(" ( ")
                .AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
                ' SERIAL_NUMBER passes through CInt, so a non-numeric value throws
                ' InvalidCastException; the value is written unquoted.
                .AppendLine(" ,  " & CInt(p_drRow("SERIAL_NUMBER")).ToString)
                .AppendLine(" ,   0 ")
                .AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(p_drRow("APPLY_DAY").ToString))
                ' APPLY_KUBUN '03' and STATUS '2' are fixed here regardless of the row's values,
                ' matching the filters in the base and state select queries.
                .AppendLine(" , '03' ")
                ' START_YM is parsed with CDate and passed through funcStMonthFirst before the
                ' date conversion; text that CDate cannot parse throws.
                .AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(p_drRow("START_YM").ToString))))
                .AppendLine(" , '2' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE2").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE3").ToString) & "' ")
                ' SETVALUE9 and SETVALUE10 come from the same form controls that
                ' CreateSQL_UpdateShinseiInfo_FileOut reads.
                .AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(Me.dtpNoticeDay.Text), "yyyy/MM/dd")))
                .AppendLine(" , '" & clsDBCommon.RpKg(Me.txtCBunSyoNoOk.Text) & "' ")
                ' SCHOOL_SERIAL_NUMBER is set to g_intStateSerialNo, the value the select queries
                ' join to T_STATE_MANAGE.SERIAL_NUMBER.
                .AppendLine(" ,  " & g_intStateSerialNo)
                .AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")
                .AppendLine(" , datetime('now' , 'localtime') ")
                .AppendLine(" , '" & _strUserID & "' ")
                .AppendLine(" , datetime('now' , 'localtime') ")
                .AppendLine(" , '" & _strUserID & "' ")
                .AppendLine(" ) ")

                strSQL = .ToString

            End With

        Catch ex As Exception

            Throw ex

        End Try

        Return strSQL

    End Function

#End Region

End Class
