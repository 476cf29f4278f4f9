Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region " 定数定義 "

    '画面ID

#End Region

#Region " 変数定義 "

    '現在表示中のデータを格納するデータセット

    'コピー時に使用するデータセット

    '現在の画面モード

    '学校ファイルのパス

    '入力元CSVのパス

    '申請情報 申請連番

    '申請情報 修正回数

    '単位処理フラグ
    '"1"：加算単位制
    '"0"：加算期間制

#End Region

    '==========================================================================================
    '   機能      CSVファイルから支給停止の登録を行う
    '==========================================================================================
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean
        '変更申請登録 csv入力クラス
        Dim csvInData As clsCsvCommon.csvInHenkouShinsei

        ' blnRtn stays True on the success path and is returned at the end; every early exit
        ' returns False directly instead of going through it, and the Catch sets it to False only
        ' before rethrowing.
        Dim blnRtn As Boolean = True 'RETURN用
        ' Holds the result of clsCsvCommon.InputCSV; False skips all processing and shows the
        ' MSG_015 warning in the final Else branch.
        Dim blnFileOpen As Boolean = False
        Dim blnDataExist As Boolean = False
        Dim blnLoopEndFlg As Boolean = False
        ' intCount counts the IDs in the current DataSearch batch, and strCrtID collects them as
        ' quoted, comma-separated values; both are reset after each batch is sent.
        Dim intCount As Integer = 0
        Dim strCrtID As String = ""

        ' alCsv receives one csvInHenkouShinsei per CSV line. Elements 0 to 2 are the management
        ' and header records (0 supplies file name and counts, 1 goes to UpdateSclSettisya, 2 to
        ' UpdateSchool), and detail data starts at index 3.
        Dim alCsv As New ArrayList
        ' Distinct certification IDs, kept in first-seen order until sorted below; they drive the
        ' batched DataSearch calls.
        Dim alCertificationId As New ArrayList
        ' Maps each certification ID to its application serial number; it is handed to
        ' CheckSerialNoForPR to compare the file against the school file.
        Dim hstSerialNumber As New Hashtable

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]CsvFileInput：開始", Nothing)

            ' On success alCsv is filled. Fewer than 4 elements is rejected just below, because
            ' the three management/header records alone already take indexes 0 to 2.
            blnFileOpen = clsCsvCommon.InputCSV(9, p_strFileName, alCsv, 0, "")

            If blnFileOpen = True Then

                'ヘッダーが取れたか確認（ヘッダーが存在しない場合、データ部が1行存在したとしても４行にならないので、その場合処理終了）
                If alCsv.Count < 4 Then
                    '指定したCSVファイルにデータが存在しません。
                    Return False
                End If

                '表示モード 支給停止（１）
                g_intDispMode = enDispMode.eCsvIn

                '画面上のデータを全てクリアする
                g_dstData.Clear()
                ' The first element is read as the management record. Its CSV file name and its
                ' application sequence and modification counts become form-level state used later
                ' by UpdateDB and the SQL builders.
                csvInData = DirectCast(alCsv(0), clsCsvCommon.csvInHenkouShinsei)

                ' g_strInCsvName is later written to SHINSEI_CSV_FILE_NAME by
                ' CreateSQL_InsertStateManage.
                g_strInCsvName = csvInData.strCSVFileName

                ' CInt throws on a non-numeric value, which ends the import through the Catch.
                ' g_intStateSerialNo later keys the T_STATE_MANAGE delete, fills
                ' SCHOOL_SERIAL_NUMBER and is passed to CheckSerialNoForPR.
                g_intStateSerialNo = CInt(csvInData.strSinSeiKai)
                ' g_intModifyNo ends up in T_STATE_MANAGE.MODIFY_TIMES.
                g_intModifyNo = CInt(csvInData.strSyuuseiKai)

                '管理情報とヘッダー(3行目まで)を見てシリアルナンバーの変更がないかチェック
                alCertificationId.Clear()
                ' Every element is scanned, header records included. Only rows where both the
                ' certification ID and the serial number are set are used.
                For Each obj As Object In alCsv
                    csvInData = DirectCast(obj, clsCsvCommon.csvInHenkouShinsei)
                    If clsCommon.CheckSetValue(csvInData.strCertificationId) _
                        AndAlso clsCommon.CheckSetValue(csvInData.strShinseiSerialNumber) Then
                        ' Hashtable.Add throws ArgumentException on a key already present. So each
                        ' certification ID may carry a serial number on only one row of the file;
                        ' a second such row aborts the import.
                        hstSerialNumber.Add(csvInData.strCertificationId, CInt(csvInData.strShinseiSerialNumber))

                        ' Contains drops repeated IDs. g_strCreditFlag is reassigned each time a
                        ' new ID is first seen, so it ends with the flag of the last distinct ID
                        ' in file order. That single global then decides period versus unit
                        ' handling for the whole import.
                        If alCertificationId.Contains(csvInData.strCertificationId) = False Then
                            alCertificationId.Add(csvInData.strCertificationId)
                            g_strCreditFlag = csvInData.strCreditFlag
                        End If
                    End If
                Next

                '申請者IDで昇順
                alCertificationId.Sort()

                'シリアルナンバーチェック
                blnDataExist = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_intStateSerialNo, hstSerialNumber, True, False)

                ' CheckSerialNoForPR rejected the serial numbers. By this point g_dstData has
                ' already been cleared and g_intDispMode set to eCsvIn, and both are left that way
                ' on return.
                If Not blnDataExist Then
                    Return False
                End If

                ' IDs are sent to DataSearch in batches of at most 100, and each call adds its
                ' results to g_dstData. Example: 250 sorted IDs give calls after rows 99, 199 and
                ' 249, carrying 100, 100 and 50 IDs.
                For intRow As Integer = 0 To alCertificationId.Count - 1

                    '取得したCSVデータから、条件（管理情報（一部を除く）・ヘッダー部・履歴部）の全てに一致するデータを画面に表示する。
                    strCrtID += "'" & clsDBCommon.RpKg(alCertificationId.Item(intRow)) & "', "
                    ' Each ID is escaped with RpKg before quoting, so the batch string has the
                    ' form 'A', 'B', and so on.
                    intCount += 1

                    ' A batch is sent when it is full or the last ID is reached. The trailing ", "
                    ' is trimmed first. Example: "'A', 'B', " becomes "'A', 'B'".
                    If intCount = 100 OrElse intRow = alCertificationId.Count - 1 Then

                        '末尾の",", " "を取り除く
                        strCrtID = strCrtID.Substring(0, strCrtID.Length - 2)
                        '指定された条件に一致するデータを取得する。
                        DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, strCrtID)
                        ' Resetting both values starts the next batch empty, so no ID is searched
                        ' twice.
                        intCount = 0
                        strCrtID = ""

                    End If

                Next

                '表示する明細が１件も存在しない場合終了
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then

                    ' No base rows were found for any ID. The warning names the first ID in sorted
                    ' order, the screen returns to default mode and the import stops.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", CStr(alCertificationId(0)), "", ""), _
                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                    MessageBoxDefaultButton.Button1)

                    ' setDisplayMode is called here so the controls match the reset mode. The
                    ' later abort path at 207 changes only the variable.
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)

                    Return False
                End If

                ' The merge loop below starts at index 3, skipping the management and header
                ' records. Each detail or group row is matched by certification ID against the
                ' tables DataSearch loaded.
                Dim rowsJksDaityoBase() As DataRow
                Dim rowsShinseiInfo() As DataRow
                Dim strCertificationId As String = ""
                Dim i As Integer
                For i = 3 To alCsv.Count - 1
                    csvInData = DirectCast(alCsv(i), clsCsvCommon.csvInHenkouShinsei)
                    strCertificationId = csvInData.strCertificationId

                    ' Only element 0 of each Select result is used. For a given ID, the base table
                    ' and T_SHINSEIINFO are each expected to hold one row.
                    rowsJksDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select( _
                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    rowsShinseiInfo = g_dstData.Tables("T_SHINSEIINFO").Select( _
                        "CERTIFICATION_ID = '" + strCertificationId + "'")

                    ' A CSV row whose ID has no loaded base row aborts the whole import. Both
                    ' datasets are cleared and blnLoopEndFlg is set so the code after the loop
                    ' returns False.
                    If rowsJksDaityoBase.Length > 0 Then
                        '明細のデータ？
                        If Not clsCommon.CheckSetValue(csvInData.strGroupName) Then
                            ' A row with no group name is treated as the detail row for the ID.
                            ' Its status and amounts overwrite the loaded base row. Which amount
                            ' columns are written follows this row's own strCreditFlag, not the
                            ' global flag: "0" writes FEES and REDUCE_AMOUNT, any other value
                            ' writes the three unit columns.
                            rowsJksDaityoBase(0)("CERTIFICATE_STATUS") = csvInData.strCertificateStatus

                            '期間制か単位制かの再判定(変更申請の場合、単位、期間ステータスが異なる場合もあり)
                            If csvInData.strCreditFlag = "0" Then
                                '加算期間制
                                rowsJksDaityoBase(0)("FEES") = csvInData.strFees
                                rowsJksDaityoBase(0)("REDUCE_AMOUNT") = csvInData.strReduceAmount
                            Else
                                '加算単位制
                                rowsJksDaityoBase(0)("CREDIT_REGISTER_KIKAN") = csvInData.strCreditRegisterKikan
                                rowsJksDaityoBase(0)("CREDIT_REGISTER_UNITS") = csvInData.strCreditRegisterUnits
                                rowsJksDaityoBase(0)("RUISEKI_UNITS") = csvInData.strRuisekiUnits
                            End If

                            ' The three plan amounts are copied whatever the credit flag. Later,
                            ' CreateSQL_UpdateJksDaityo_Base writes them only when getKasanKubun
                            ' returns a value.
                            rowsJksDaityoBase(0)("PLAN_BASE_AMOUNT") = csvInData.strPlanBaseAmount
                            rowsJksDaityoBase(0)("PLAN_ADD_AMOUNT") = csvInData.strPlanAddAmount
                            rowsJksDaityoBase(0)("PLAN_PAY_AMOUNT") = csvInData.strPlanPayAmount

                            '申請情報(T_SHINSEIINFO)
                            rowsShinseiInfo(0)("SERIAL_NUMBER") = csvInData.strShinseiSerialNumber
                            ' rowsShinseiInfo(0) assumes a T_SHINSEIINFO row was loaded for every
                            ' ID that has a base row. If none was, the index access throws and the
                            ' import ends through the Catch.
                            rowsShinseiInfo(0)("APPLY_DAY") = csvInData.strShinseiApplyDay
                            rowsShinseiInfo(0)("APPLY_KUBUN") = csvInData.strShinseiApplyKubun
                            rowsShinseiInfo(0)("START_YM") = csvInData.strShinseiStartYm
                            ' STATUS is forced to "2" whatever the file holds, the same value
                            ' CreateSQL_InsertSinseiInfo writes as fixed.
                            rowsShinseiInfo(0)("STATUS") = "2"
                            rowsShinseiInfo(0)("SETVALUE") = csvInData.strShinseiSetValue
                            rowsShinseiInfo(0)("SETVALUE2") = csvInData.strShinseiSetValue2
                            rowsShinseiInfo(0)("SCHOOL_SERIAL_NUMBER") = csvInData.strShinseiSchoolSerialNumber
                            rowsShinseiInfo(0)("BIKOU") = csvInData.strShinseiBikou

                        Else
                            '単位制履歴のデータ？
                            If g_strCreditFlag = "1" Then

                                ' A row with a group name is added as a new T_GROUP_INFO row only
                                ' when the global flag is "1"; in period mode such rows are
                                ' ignored. Each CSV group row adds its own row, so repeated group
                                ' lines produce repeated rows.
                                Dim insDrGroupInfo As DataRow
                                insDrGroupInfo = g_dstData.Tables("T_GROUP_INFO").NewRow
                                insDrGroupInfo("CERTIFICATION_ID") = strCertificationId
                                insDrGroupInfo("GROUP_ID") = csvInData.strGroupId
                                insDrGroupInfo("GROUP_NAME") = csvInData.strGroupName
                                insDrGroupInfo("UNITS") = csvInData.strUnits
                                insDrGroupInfo("START_YM") = csvInData.strGroupStartYm
                                insDrGroupInfo("REGISTER_KIKAN") = csvInData.strRegisterKikan
                                insDrGroupInfo("BIKOU") = csvInData.strGroupBikou
                                ' ROW_ID is copied from the matching base row, which ties the new
                                ' group row to that header row on the screen.
                                insDrGroupInfo("ROW_ID") = rowsJksDaityoBase(0)("ROW_ID")

                                g_dstData.Tables("T_GROUP_INFO").Rows.Add(insDrGroupInfo)
                            End If
                        End If
                    Else
                        ' Warns about the first ID that has no base row. Rows merged before it are
                        ' discarded by the Clear calls that follow.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", strCertificationId, "", ""), _
                                        MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)

                        ' Only the mode variable is reset here; setDisplayMode is not called on
                        ' this path.
                        g_intDispMode = enDispMode.eDefault
                        '画面上のデータを全てクリアする
                        g_dstData.Clear()
                        g_dstCopy.Clear()
                        blnLoopEndFlg = True

                        Exit For
                    End If
                Next

                ' Reached only through the Exit For above; it returns after the loop has been
                ' left.
                If blnLoopEndFlg = True Then
                    Return False
                End If

                '現在の状態にてAccept(テーブルを確定)する
                g_dstData.AcceptChanges()

                '計算実行
                For i = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                    ' The edits are accepted before and after the calculations so every row ends
                    ' Unchanged. CalcData or CalcDataUnit runs once per T_SHINSEIINFO row index,
                    ' chosen by the global g_strCreditFlag rather than by each row.
                    If g_strCreditFlag = "0" Then
                        '期間制
                        CalcData(i)
                    Else
                        '単位制
                        CalcDataUnit(i)
                    End If

                Next

                '現在の状態にてAccept(テーブルを確定)する
                g_dstData.AcceptChanges()

                '計画書種別・計画書確認番号・計画書通知書を更新
                UpdateSclSettisya(alCsv(1))

                '通知日付・通知番号・事業者番号を更新
                UpdateSchool(alCsv(2))

                'データグリッドにデータをセットする
                setDataGridView()

                ' Runs only on the success path, after the grid has been filled; the failure
                ' returns above never reach it.
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                ' This is the only path that returns True.
                Return blnRtn

            Else
                ' InputCSV reported failure, so the MSG_015 warning is shown and nothing on screen
                ' is changed.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", _
                                                "", _
                                                "", _
                                                ""), _
                                         MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                         MessageBoxDefaultButton.Button1)

                Return False
            End If

        Catch ex As Exception
            ' The exception is rethrown to the caller. The Finally still writes the end-of-trace
            ' log on every path, including the early Return statements.
            blnRtn = False
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]CsvFileInput：終了", Nothing)
        End Try
    End Function

    '==========================================================================================
    '   機能      データの更新（INSERT）を行う
    '==========================================================================================
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean

        '戻り値（成否の設定）
        Dim blnRtn As Boolean = False

        ' Filled from each T_SHINSEIINFO row and used in every per-ID DELETE and Select below.
        Dim strCertificationId As String

        ' The Using block disposes the connection, and the Finally also closes it explicitly, on
        ' both success and failure.
        Using db As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]UpdateDB：開始", Nothing)

                ' Everything up to Commit runs in one transaction on the school file. A failure
                ' for any ID rolls back the state record and every ID processed before it.
                db.Open(g_strSchoolFile)
                db.BeginTransaction()

                ' Despite their str prefix, these hold an Integer and Dates. They are filled per
                ' ID from the application row and from the base row.
                Dim strSerialNumber As Integer
                Dim strApplyKubun As String
                Dim strStartYm As Date
                Dim strStartDt As Date

                'T_STATE_MANAGE(状態管理テータスを削除）
                db.Execute("DELETE FROM T_STATE_MANAGE WHERE SERIAL_NUMBER = '" & g_intStateSerialNo & "'")
                'T_STATE_MANAGE(状態管理テータスを作成）
                db.Execute(CreateSQL_InsertStateManage())

                ' Despite its name, this array holds T_JKSDAITYO_BASE rows for the ID. Element 0
                ' supplies START_DT and later the base UPDATE.
                Dim rowsCopyShinseiInfo() As DataRow = Nothing
                ' Each application row follows the same pattern for every table: delete by
                ' certification ID, then insert from g_dstData. Running the registration again
                ' therefore replaces records instead of adding duplicates.
                For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    strCertificationId = CStr(drShinseiInfo("CERTIFICATION_ID"))
                    rowsCopyShinseiInfo = g_dstData.Tables("T_JKSDAITYO_BASE").Select( _
                                                        "CERTIFICATION_ID = '" + strCertificationId + "'")

                    ' CDate throws if START_DT is null or not a date, which rolls back the whole
                    ' transaction.
                    strStartDt = CDate(rowsCopyShinseiInfo(0)("START_DT"))
                    strApplyKubun = drShinseiInfo("APPLY_KUBUN").ToString
                    ' The numeric SERIAL_NUMBER limits the T_SHINSEIINFO and BEF_KINGAKU deletes
                    ' to this application only. The later table deletes match on certification ID
                    ' alone.
                    strSerialNumber = CInt(drShinseiInfo("SERIAL_NUMBER"))
                    strStartYm = CDate(drShinseiInfo("START_YM"))

                    'T_SHINSEIINFO(申請情報：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                    db.Execute("DELETE FROM T_SHINSEIINFO WHERE SCHOOL_SERIAL_NUMBER = " & g_intStateSerialNo &
                               " AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) &
                               "' AND SERIAL_NUMBER = " & strSerialNumber)
                    'T_SHINSEIINFO(申請情報：キー[事業所認識番号]一致するテーブルのデータを作成）
                    db.Execute(CreateSQL_InsertSinseiInfo(drShinseiInfo))

                    'T_SHINSEIINFO_BEF_KINGAKU(申請情報_変更前金額情報：キー[事業所認識番号]一致するテーブルのデータ）
                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) &
                               "' AND SERIAL_NUMBER = " & strSerialNumber)
                    ' The helper reads g_dstCopy's detail table. The Select that follows reads
                    ' g_dstData's T_SHINSEIINFO_BEF_KINGAKU and inserts only its first row for the
                    ' ID, so at least one row must exist there by then.
                    setShinseiInfo_BefKingaku(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId,
                                              strSerialNumber, strStartYm)
                    Dim rowsShinseiInfo_BefKingaku() As DataRow
                    rowsShinseiInfo_BefKingaku = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Select( _
                                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    db.Execute(CreateSQL_InsertSinseiInfo_BefKingaku(rowsShinseiInfo_BefKingaku(0)))

                    'T_SHINSEIINFO_BEF_KINGAKU_DTL(申請情報_変更前金額内訳情報：キー[事業所認識番号]一致するテーブルのデータ）
                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU_DTL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) &
                               "' AND SERIAL_NUMBER = " & strSerialNumber)
                    ' Unlike the single BEF_KINGAKU row, every matching breakdown row found in
                    ' g_dstData is inserted.
                    setShinseiInfo_BefKingakuDtl(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, strSerialNumber)
                    Dim rowsShinseiInfo_BefKingakuDtl() As DataRow
                    rowsShinseiInfo_BefKingakuDtl = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Select( _
                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    Dim drShinseiInfo_BefKingakuDtl As DataRow
                    For Each drShinseiInfo_BefKingakuDtl In rowsShinseiInfo_BefKingakuDtl
                        db.Execute(CreateSQL_InsertSinseiInfo_BefKingakuDtl(drShinseiInfo_BefKingakuDtl))
                    Next

                    'T_JKSDAITYO_BASE(受給台帳ヘッダー情報：キー[事業所認識番号]一致するテーブルのデータを更新）
                    db.Execute(CreateSQL_UpdateJksDaityo_Base(rowsCopyShinseiInfo(0)))

                    'T_JKSDAITYO_STATE(受給台帳経過情報：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                    db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                    'T_JKSDAITYO_STATE(受給台帳経過情報：キー[事業所認識番号]一致するテーブルのデータを作成）
                    Dim rowsJksDaityo_State() As DataRow
                    ' T_JKSDAITYO_STATE for the ID was emptied just above. All its rows in
                    ' g_dstData are re-inserted; if there are none, the ID is left with no state
                    ' rows.
                    rowsJksDaityo_State = g_dstData.Tables("T_JKSDAITYO_STATE").Select( _
                                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    Dim drJksDaityo_State As DataRow
                    For Each drJksDaityo_State In rowsJksDaityo_State
                        db.Execute(CreateSQL_InsertJksDaityo_State(drJksDaityo_State))
                    Next

                    'T_JKSDAITYO_DETAIL(受給台帳明細情報：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                    db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                    'T_JKSDAITYO_DETAIL(受給台帳明細情報：キー[事業所認識番号]一致するテーブルのデータを作成）
                    Dim rowsJksDaityo_Detail() As DataRow
                    ' Detail rows are rebuilt the same way. They come from g_dstData, the dataset
                    ' the calculation step updated, not from g_dstCopy.
                    rowsJksDaityo_Detail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select( _
                                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    Dim drJksDaityo_Detail As DataRow
                    For Each drJksDaityo_Detail In rowsJksDaityo_Detail
                        db.Execute(CreateSQL_InsertJksDaityo_Detail(drJksDaityo_Detail))
                    Next

                    'T_JKSDAITYO_TEISHI(受給台帳停止情報：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                    db.Execute("DELETE FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                    'T_JKSDAITYO_TEISHI(受給台帳停止情報：キー[事業所認識番号]一致するテーブルのデータを作成）
                    Dim rowsJksDaityo_Teishi() As DataRow
                    ' Stop records follow the same delete-then-insert pattern, keyed by
                    ' certification ID only.
                    rowsJksDaityo_Teishi = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select( _
                                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                    Dim drJksDaityo_Teishi As DataRow
                    For Each drJksDaityo_Teishi In rowsJksDaityo_Teishi
                        db.Execute(CreateSQL_InsertJksDaityo_Teishi(drJksDaityo_Teishi))
                    Next

                    ' The unit tables are touched only in unit mode ("1"). In period mode,
                    ' existing T_GROUP_INFO and T_JKSDAITYO_UNITS rows for the ID stay unchanged.
                    If g_strCreditFlag = "1" Then
                        'T_GROUP_INFO(履修情報_群情報マスタ：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                        db.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                        'T_GROUP_INFO(履修情報_群情報マスタ：キー[事業所認識番号]一致するテーブルのデータを作成）
                        Dim rowsGroupInfo() As DataRow
                        rowsGroupInfo = g_dstData.Tables("T_GROUP_INFO").Select( _
                                            "CERTIFICATION_ID = '" + strCertificationId + "'")
                        Dim drGroupInfo As DataRow
                        For Each drGroupInfo In rowsGroupInfo
                            db.Execute(CreateSQL_InsertGroupInfo(drGroupInfo))
                        Next

                        'T_JKSDAITYO_UNITS(受給台帳単位情報：キー[事業所認識番号]一致するテーブルのデータを全件削除）
                        db.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                        'T_JKSDAITYO_UNITS(受給台帳単位情報：キー[事業所認識番号]一致するテーブルのデータを作成）
                        Dim rowsJksDaityoUnits() As DataRow
                        rowsJksDaityoUnits = g_dstData.Tables("T_JKSDAITYO_UNITS").Select( _
                                        "CERTIFICATION_ID = '" + strCertificationId + "'")
                        Dim drJksDaityoUnits As DataRow
                        For Each drJksDaityoUnits In rowsJksDaityoUnits
                            db.Execute(CreateSQL_InsertJksDaityo_Tanni(drJksDaityoUnits))
                        Next
                    End If

                    ' The count is ByRef and is added to, not reset, so the caller's starting
                    ' value carries over. It may already be incremented when a later ID fails and
                    ' the transaction rolls back.
                    p_intUpdateCount += 1

                Next

                '取得データクリア
                g_dstData.Clear()
                ' Both datasets are emptied before the screen is reloaded in eDecide mode.
                ' DataSearch then runs on the same open connection and transaction with flag "0"
                ' and an empty ID list.
                g_dstCopy.Clear()

                '表示モード 支給停止解除（２）
                g_intDispMode = enDispMode.eDecide

                '指定された条件に一致するデータを取得する。
                DataSearch(db, g_dstData, g_intDispMode, "0", "")

                ' The completion message is shown only when at least one row was processed, and it
                ' appears before Commit, while the transaction is still open.
                If p_intUpdateCount > 0 Then

                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", _
                                                    "", _
                                                    "", _
                                                    ""), _
                                             MessageBoxIcon.Information, MessageBoxButtons.OK, _
                                             MessageBoxDefaultButton.Button1)
                End If

                ' Committed only after every ID and the screen reload succeed.
                db.Commit()

                blnRtn = True

            Catch ex As Exception
                ' Any failure rolls back all deletes and inserts of this run and rethrows; blnRtn
                ' stays False.
                db.Rollback()
                Throw ex
            Finally
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]UpdateDB：終了", Nothing)
            End Try

        End Using

        ' True only when Commit was reached; an exception leaves the method before this line.
        Return blnRtn

    End Function

    '==========================================================================================
    '   機能      申請情報(T_SHINSEIINFO)の更新処理を行う
    '==========================================================================================
    Private Function UpdateShinseiInfo() As Boolean

        '戻り値（成否の設定）
        Dim blnRtn As Boolean = False

        ' Writes one UPDATE per T_SHINSEIINFO row in a single transaction. Either every row is
        ' updated or none are, and True is returned only after Commit.
        Using db As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]UpdateShinseiInfo：開始", Nothing)

                db.Open(g_strSchoolFile)
                db.BeginTransaction()

                For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    ' The statement text comes from CreateSQL_UpdateShinseiInfo_FileOut, built
                    ' from each row as it stands in g_dstData.
                    db.Execute(CreateSQL_UpdateShinseiInfo_FileOut(drShinseiInfo))

                Next

                db.Commit()

                blnRtn = True

            Catch ex As Exception
                db.Rollback()
                Throw ex
            Finally
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]UpdateShinseiInfo：終了", Nothing)
            End Try

        End Using

        Return blnRtn

    End Function

    '==========================================================================================
    '   機能      T_STATE_MANAGE(状態管理テータスへのInsert文を作成する
    '   戻り値    追加を行うSQL文
    '==========================================================================================
    Private Function CreateSQL_InsertStateManage() As String

        ' UpdateDB executes this right after deleting the T_STATE_MANAGE row with the same serial
        ' number, so each registration leaves a single state record for it.
        Try
            Dim strSQL As New StringBuilder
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
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' School identity and the processing year come from clsDefine shared values; the
            ' serial and modify counts come from what CsvFileInput read from the file.
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")            'TDFK_ID
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")           'SCHOOL_SYU
            strSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")                            'SCHOOL_ID
            strSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")                          'COURSE
            strSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")                 'TARGET_YEAR
            ' SERIAL_NUMBER is written unquoted as a number, while MODIFY_TIMES below is written
            ' as a quoted string.
            strSQL.AppendLine(" , " & g_intStateSerialNo.ToString())                              'SERIAL_NUMBER
            strSQL.AppendLine(" ,0 ")                                                             'DELETE_FLG
            strSQL.AppendLine(" ,'02' ")                                                          'SYORI_KBN
            strSQL.AppendLine(" ,'" & g_intModifyNo.ToString() & "' ")                            'MODIFY_TIMES
            strSQL.AppendLine(" ,'2 ' ")                                                          'STATUS
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvName) & "'")                     'SHINSEI_CSV_FILE_NAME
            ' datetime('now','localtime') is an SQLite function, so both timestamps use the
            ' machine's local time at execution.
            strSQL.AppendLine(" ,   datetime('now' , 'localtime') ")                                    'CREATE_DATE
            strSQL.AppendLine(" ,   '" & clsDefine._strUserID & "' ")                                   'CREATE_USER_ID
            strSQL.AppendLine(" ,   datetime('now' , 'localtime') ")                                    'UPDATE_DATE
            strSQL.AppendLine(" ,   '" & clsDefine._strUserID & "' ")                                   'UPDATE_USER_ID
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '==========================================================================================
    '   機能      T_SHINSEIINFO(申請情報へのInsert文を作成する
    '   引数      p_drRow : 追加するレコードのDatarow(Select文で取得したもの)
    '   戻り値    追加を行うSQL文
    '==========================================================================================
    Private Function CreateSQL_InsertSinseiInfo(ByVal p_drRow As DataRow) As String

        Try
            Dim strSQL As New StringBuilder
            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SETVALUE ")
            strSQL.AppendLine(" , SETVALUE2 ")
            strSQL.AppendLine(" , SETVALUE9 ")
            strSQL.AppendLine(" , SETVALUE10 ")
            strSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Most values come from the application row. APPLY_KUBUN and STATUS are fixed
            ' literals, whatever the row holds.
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")                                    'CERTIFICATION_ID
            strSQL.AppendLine(" ,  " & CInt(p_drRow("SERIAL_NUMBER")).ToString())                                                         'SERIAL_NUMBER
            strSQL.AppendLine(" ,   0 ")                                                                                                  'DELETE_FLG
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(p_drRow("APPLY_DAY").ToString))                                      'APPLY_DAY
            strSQL.AppendLine(" , '02' ")                                                                                                 'APPLY_KUBUN('02'でfix)
            ' START_YM is moved to the first of its month by funcStMonthFirst before conversion to
            ' the database date form.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(p_drRow("START_YM").ToString)))           'START_YM
            strSQL.AppendLine(" , '2' ")                                                                                                  'STATUS('2'でfix)
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE").ToString) & "' ")                                             'SETVALUE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE2").ToString) & "' ")                                            'SETVALUE2
            ' SETVALUE9 and SETVALUE10 come from form controls, not the row. CDate throws if
            ' dtpNoticeDay.Text is not a valid date, which rolls back UpdateDB.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))                              'SETVALUE9 (通知日付)
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")                                                                 'SETVALUE10 (計画書確認番号)
            ' SCHOOL_SERIAL_NUMBER is the same g_intStateSerialNo that UpdateDB's preceding DELETE
            ' matches on, so that delete targets the record this insert recreates.
            strSQL.AppendLine(" ,  " & g_intStateSerialNo)                                                                                  'SCHOOL_SERIAL_NUMBER
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")                                                'BIKOU
            strSQL.AppendLine(" , datetime('now' , 'localtime') ")                                                                        'CREATE_DATE
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")                                                                       'CREATE_USER_ID
            strSQL.AppendLine(" , datetime('now' , 'localtime') ")                                                                        'UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")                                                                       'UPDATE_USER_ID
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '==========================================================================================
    '   機能      T_JKSDAITYO_BASEへのUpdate文を作成する
    '   引数      p_drRow : 更新を行うレコードのDatarow
    '   戻り値    更新を行うSQL文
    '==========================================================================================
    Private Function CreateSQL_UpdateJksDaityo_Base(ByVal p_drRow As DataRow) As String

        ' Builds the UPDATE for one base row. The column set depends on two things: the addition
        ' class returned by getKasanKubun and the global credit flag.
        Dim strSQL As StringBuilder
        Dim strCertificationId As String = ""
        Dim strCertificateStatus As String = ""
        Dim strKasanKubun As String = ""

        Try
            '額の加算区分を取得する。
            strCertificationId = p_drRow("CERTIFICATION_ID").ToString

            strCertificateStatus = p_drRow("CERTIFICATE_STATUS").ToString
            ' An empty result from getKasanKubun leaves the three plan amount columns out of the
            ' UPDATE, so their stored values stay unchanged.
            strKasanKubun = getKasanKubun(strCertificationId)

            strSQL = New StringBuilder
            strSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")

            strSQL.AppendLine(" SET ")
            ' Status, FEES and REDUCE_AMOUNT are always written, in unit mode too, using whatever
            ' the row holds.
            strSQL.AppendLine("   CERTIFICATE_STATUS        = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATE_STATUS")) & "'")
            strSQL.AppendLine(" , FEES                      =  " & clsCommon.funcCnvToDBData(p_drRow("FEES")))
            strSQL.AppendLine(" , REDUCE_AMOUNT             =  " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT")))

            '認定の場合　各金額項目もセット
            If strKasanKubun <> "" Then
                ' Each plan amount passes through ConvAllowDBData with the addition class and
                ' status. The third argument is 0 for the base and pay amounts and 1 for the add
                ' amount.
                strSQL.AppendLine(" , PLAN_BASE_AMOUNT      =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_BASE_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus)))
                strSQL.AppendLine(" , PLAN_ADD_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_ADD_AMOUNT").ToString, strKasanKubun, 1, strCertificateStatus)))
                strSQL.AppendLine(" , PLAN_PAY_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_PAY_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus)))
            End If

            '加算単位フラグが「加算単位制」の時に変更前履修単位単位、単位認定期間単位
            If g_strCreditFlag = "1" Then
                ' The unit columns are included only when the global flag is "1", matching the
                ' branch CsvFileInput chose for group rows and calculation.
                strSQL.AppendLine(" , RUISEKI_UNITS         =  " & clsCommon.funcCnvToDBData(p_drRow("RUISEKI_UNITS")))
                strSQL.AppendLine(" , CREDIT_REGISTER_KIKAN =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_KIKAN")))
                strSQL.AppendLine(" , CREDIT_REGISTER_UNITS =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS")))
            End If

            ' UPDATE_DATE and UPDATE_USER_ID are set on every call, even when no other value
            ' changes.
            strSQL.AppendLine(" , UPDATE_DATE               = datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , UPDATE_USER_ID            = '" & clsDefine._strUserID & "' ")
            ' The WHERE clause also restricts by the current school kind and school code, so rows
            ' with the same certification ID under another school are not changed.
            strSQL.AppendLine(" WHERE CERTIFICATION_ID      = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" AND SCHOOL_SYU              = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine(" AND SCHOOL_ID               = '" & clsDefine._strSchoolCode & "' ")

            ' Returned to UpdateDB, which runs it once for each application row.
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
