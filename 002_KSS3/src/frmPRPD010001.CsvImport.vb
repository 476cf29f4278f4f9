' Loads an income-status CSV into the form's shared DataSet, recalculates fees and certificate
' status for each listed certification, and later writes decision and notice data back to the
' database. SetCsv2DSet reads the CSV, checks its serial numbers, and fetches matching database
' rows through the two DataSearch overloads in batches of 100 IDs. It then overwrites those rows
' with CSV values and runs the shared calculation routines against g_dstData and g_dstCopy.
' DataSearch refreshes g_dstCopy after each fill, so the copy holds database values from before
' the CSV edits. UpdatePrintData turns the in-memory rows into UPDATE statements built by the
' CreateSQL_ functions and runs them in one transaction. SetDisplayMode shows or hides controls
' for each enDispMode value.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Text
Imports GrapeCity.ActiveReports.Export.Excel

Imports System.Text
Imports CLException
Imports CLCsv
Imports CLFileInOut
Imports System.Data.SQLite
Imports System.Drawing.Imaging
Imports WK.Exception
Imports System.OperationalException
Imports KSS3.CL.CLCommon

Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

#Region "定数宣言"
#End Region

#Region "変数宣言"

#End Region

#Region "収入状況用CSVにてデータセット関連処理"
    ''' <summary>
    ''' 収入状況用CSV読込処理
    ''' </summary>
    ''' <param name="strFileName">対象のCSVファイルパス</param>
    ''' <returns>正常：True、異常：False</returns>
    ''' <remarks></remarks>
    Private Function SetCsv2DSet(ByVal strFileName As String) As Boolean

        ' Stays True unless the CSV cannot be read or the serial-number check fails; the
        ' missing-record path returns False on its own.
        Dim fReturn As Boolean = True 'リターン値
        Dim csvInData As clsCsvCommon.csvInSyunyuJoukyou    'CSV出力データ格納用
        Dim csvAryOutData As New ArrayList()            'CSV出力データ格納用List
        Dim csvAryCsvData As New ArrayList()            'CSV出力データ格納用List
        Dim strLineData As String = "0" '行データ

        ' Reused as the For Each variable of the batching loop and then reassigned in both
        ' row-matching loops, so its value at any point is whichever certification was handled
        ' last.
        Dim strCertificationId As String = ""  '認定ID
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetCsv2DSet：開始", Nothing)

            'CSVデータを取得
            If (clsCsvCommon.InputCSV(7, strFileName, csvAryOutData, 0, "")) Then
                '認定結果モード(1)に設定
                g_intDispMode = enDispMode.eCsvIn

                '読込データを初期化
                g_dstData.Clear()

                ' レコードの読み込み
                csvInData = csvAryOutData(0)
                ' Every field in this block comes from the first CSV record only: file name,
                ' application date, school serial number and modify count. The file is assumed to
                ' repeat them on every line.
                With csvInData
                    g_strInCsvName = .strCSVFileName             'ファイル名を設定
                    g_strSinseibi = .strCerDay                   '申請日を設定
                    ' CInt throws on a blank or non-numeric value, and the exception leaves
                    ' through the Catch below.
                    g_intSchoolSerialNo = CInt(.strSinSeiKai)    '取込に使用した通番
                    g_intModifyNo = CInt(.strSyuuseiKai)         '修正開始回

                    ' Holds each certification number once. It drives the batched database search.
                    Dim ahashNinteiNo As New ArrayList() '認定No重複チェック用
                    ' Maps certification number to serial number for CheckSerialNoForPR.
                    ' Hashtable.Add throws on a key that is already present, so a repeated
                    ' certification number ends the import with an exception.
                    Dim hashSerialNo As New Hashtable() '学校通番チェック用

                    ahashNinteiNo.Clear()
                    'CSV内データの認定Noをリスト化（重複チェックを兼ねる）
                    For Each line As clsCsvCommon.csvInSyunyuJoukyou In csvAryOutData
                        With line
                            ' Lines without both a certification number and a serial number are
                            ' left out of the search list and the serial check.
                            If clsCommon.CheckSetValue(.strNinteiNo) AndAlso clsCommon.CheckSetValue(.strSerialNumber) Then
                                hashSerialNo.Add(.strNinteiNo, CInt(.strSerialNumber))
                                ' 認定No重複の場合の考慮
                                If Not (ahashNinteiNo.Contains(.strNinteiNo)) Then ahashNinteiNo.Add(.strNinteiNo)
                            End If
                        End With
                    Next
                    ' Sorting makes the search batches run in ascending certification-number
                    ' order, whatever the order of lines in the CSV.
                    ahashNinteiNo.Sort()

                    'CSVデータの項目チェック(ユニット制）
                    Dim blnResult As Boolean = False 'CSV内のチェック結果
                    ' The file read at g_strSchoolFile and the flag meanings are inside
                    ' CheckSerialNoForPR. The code here only relies on False meaning the import
                    ' must stop.
                    blnResult = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, CInt(csvInData.strSinSeiKai), hashSerialNo, True, False)

                    ' By this point the mode is already eCsvIn and g_dstData has been cleared, and
                    ' neither is restored on this early return.
                    If Not blnResult Then
                        fReturn = False '戻り値を設定
                        Return fReturn
                    End If

                    ' Builds a quoted, comma-separated ID list for the search SQL, for example 'A'
                    ' , 'B' , 'C'. Embedded single quotes are doubled so an ID cannot end the
                    ' literal early.
                    Dim strCertificationIdBuffer As New StringBuilder()
                    Dim intCount As Integer = 0     '件数
                    Dim intRem As Integer = 0       '認定件数が100件毎の余り件数
                    ' With 250 IDs the search runs three times: after the 100th ID, after the
                    ' 200th ID, and after the 250th ID, where intCount equals the list count. An
                    ' empty list runs no search at all.
                    For Each strCertificationId In ahashNinteiNo
                        ' 認定IDリストでデータ検索を行う
                        intCount = intCount + 1
                        strCertificationIdBuffer.Append("'" + Replace(strCertificationId, "'", "''") + "' ")
                        ' intRem receives intCount mod 100. A remainder of 0 marks a full batch.
                        Math.DivRem(intCount, 100, intRem)
                        ' The trailing ", " is added only when the list continues, so each flushed
                        ' batch ends with an ID and not a comma.
                        If intRem = 0 OrElse intCount = ahashNinteiNo.Count Then
                            ' 検索処理を呼ぶ
                            DataSearch(g_dstData, g_intDispMode, strCertificationIdBuffer.ToString)
                            ' 認定IDリストバッファクリア
                            strCertificationIdBuffer.Clear()
                        Else
                            ' カンマ編集
                            strCertificationIdBuffer.Append(", ")
                        End If
                    Next

                    '各テーブルから対象レコードの抽出
                    Dim drTJksdaityoBase As DataRow = Nothing
                    Dim drTShinseiInfo As DataRow = Nothing
                    Dim drTJksdaityoSyunyu As DataRow = Nothing
                    ' Only the base-table row decides whether the CSV line is accepted. The
                    ' application-info row and the income row for the same ID are assumed to exist
                    ' once the base row does.
                    Dim blnFindBase As Boolean = False          'レコードが見つかればTrue

                    ' 以下の流れでソートされていない場合があるので、制限計算時は以下の流れを踏襲する必要がある
                    For Each line As clsCsvCommon.csvInSyunyuJoukyou In csvAryOutData
                        With line
                            ' Rows are found by a linear scan that compares column 0 of each table
                            ' with the certification ID, as text. Each scan stops at the first
                            ' match.
                            If .strNinteiNo <> "" AndAlso .strSerialNumber <> "" Then
                                strCertificationId = .strNinteiNo

                                drTJksdaityoBase = Nothing
                                drTShinseiInfo = Nothing
                                drTJksdaityoSyunyu = Nothing
                                blnFindBase = False

                                For Each drTBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                                    If drTBase.Item(0).ToString.Equals(strCertificationId) Then
                                        'T_JKSDAITYO_BASE
                                        drTJksdaityoBase = drTBase
                                        blnFindBase = True
                                        Exit For
                                    End If
                                Next
                                For Each drTInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                                    If drTInfo.Item(0).ToString.Equals(strCertificationId) Then
                                        'T_SHINSEIINFO
                                        drTShinseiInfo = drTInfo
                                        Exit For
                                    End If
                                Next
                                For Each drvSyunyuInfo As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                                    If drvSyunyuInfo.Item(0).ToString.Equals(strCertificationId) Then
                                        'T_JKSDAITYO_SYUNYU
                                        drTJksdaityoSyunyu = drvSyunyuInfo
                                        Exit For
                                    End If
                                Next

                                If blnFindBase Then
                                    ' A credit flag of "0" updates fee and reduction amounts. Any
                                    ' other value is treated as unit-based and updates the yearly
                                    ' and total unit limits instead.
                                    If .strCreditFlg = "0" Then
                                        drTJksdaityoBase.Item("FEES") = .strFees
                                        drTJksdaityoBase.Item("REDUCE_AMOUNT") = .strReduceAmount
                                    Else
                                        ' ユニットの場合
                                        drTJksdaityoBase.Item("YEAR_UNITS") = .strGendoTaniNen
                                        drTJksdaityoBase.Item("ALL_UNITS") = .strGendoTaniAll
                                    End If
                                    ' The constant codes written below ("04", "2", delete flag 0)
                                    ' are what the later calculation and update steps read back
                                    ' from these rows.
                                    drTShinseiInfo.Item("CERTIFICATION_ID") = strCertificationId
                                    drTShinseiInfo.Item("SERIAL_NUMBER") = .strSerialNumber
                                    drTShinseiInfo.Item("DELETE_FLG") = 0
                                    drTShinseiInfo.Item("APPLY_DAY") = g_strSinseibi
                                    drTShinseiInfo.Item("APPLY_KUBUN") = "04"
                                    drTShinseiInfo.Item("START_YM") = .strStartYm
                                    drTShinseiInfo.Item("STATUS") = "2"
                                    drTShinseiInfo.Item("REASON") = ""
                                    drTShinseiInfo.Item("SCHOOL_SERIAL_NUMBER") = g_intSchoolSerialNo
                                    drTShinseiInfo.Item("BIKOU") = .strBikou

                                    drTJksdaityoSyunyu.Item("CERTIFICATION_ID") = strCertificationId
                                    drTJksdaityoSyunyu.Item("SERIAL_NUMBER") = .strSerialNumber
                                    drTJksdaityoSyunyu.Item("DELETE_FLG") = 0
                                    drTJksdaityoSyunyu.Item("TARGET_YEAR") = clsDefine._intShoriNendo
                                    ' DateTime.Parse of the start month throws if the CSV value
                                    ' cannot be parsed as a date, which ends the import. The same
                                    ' parsed month also sets INCOME_KIKAN two lines below.
                                    drTJksdaityoSyunyu.Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(DateTime.Parse(.strStartYm))
                                    drTJksdaityoSyunyu.Item("SHINSEI_SHINAI_FLG") = .strShinseiShinaiHito
                                    drTJksdaityoSyunyu.Item("GUARDIAN_1_KAKUNIN") = .strShotokuKakuninP1
                                    drTJksdaityoSyunyu.Item("GUARDIAN_1_INCOME") = .strShotokuP1
                                    drTJksdaityoSyunyu.Item("GUARDIAN_1_INCOME_2") = .strShotokuP1_2
                                    drTJksdaityoSyunyu.Item("GUARDIAN_2_KAKUNIN") = .strShotokuKakuninP2
                                    drTJksdaityoSyunyu.Item("GUARDIAN_2_INCOME") = .strShotokuP2
                                    drTJksdaityoSyunyu.Item("GUARDIAN_2_INCOME_2") = .strShotokuP2_2
                                    drTJksdaityoSyunyu.Item("KASAN_KBN") = .strKasanKubun
                                    drTJksdaityoSyunyu.Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(DateTime.Parse(.strStartYm))

                                    ' CheckFutureJksSyunyuExistFlg returns 0 for every input, so
                                    ' this flag is always stored as 0.
                                    drTShinseiInfo.Item("FUTURE_SYUNYU_EXISTS_FLG") = CheckFutureJksSyunyuExistFlg(strCertificationId, clsDefine._intShoriNendo, clsCommon.funcGetKikanKbn(drTShinseiInfo.Item("START_YM")))
                                    ' A base-row flag of 1 marks the certification as already
                                    ' having a current application ("01"). Any other value gives
                                    ' "00". The refusal reasons below and the status logic later
                                    ' both branch on this value.
                                    If drTJksdaityoBase.Item("CERTIFICATION_ID_FLG") = 1 Then
                                        drTShinseiInfo.Item("CURRENT_APPLY_KUBUN") = "01"
                                    Else
                                        drTShinseiInfo.Item("CURRENT_APPLY_KUBUN") = "00"
                                    End If

                                    ' Only "01" rows get a refusal reason, checked in priority
                                    ' order. For example, SHINSEI_SHINAI_FLG "0", KASAN_KBN "1"
                                    ' and guardian 1 check "3" gives the income-limit reason,
                                    ' because the KASAN_KBN test comes before the document-check
                                    ' test. For "00" rows REASON stays "".
                                    If drTShinseiInfo.Item("CURRENT_APPLY_KUBUN") = "01" Then
                                        If drTJksdaityoSyunyu.Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                                            '不認定区分：同月内に2件申請
                                            drTShinseiInfo.Item("REASON") = clsDefine._strFuninteiRiyuShinseiNashi
                                        ElseIf drTJksdaityoSyunyu.Item("KASAN_KBN").ToString = "1" Then
                                            '不認定区分：制限
                                            drTShinseiInfo.Item("REASON") = clsDefine._strFuninteiRiyuSyotokuSeigen
                                        ElseIf drTJksdaityoSyunyu.Item("GUARDIAN_1_KAKUNIN").ToString = "3" Or drTJksdaityoSyunyu.Item("GUARDIAN_2_KAKUNIN").ToString = "3" Then
                                            '不認定区分：証類不備
                                            drTShinseiInfo.Item("REASON") = clsDefine._strFuninteiRiyuSyoruiFubi
                                        End If
                                    End If
                                Else
                                    ' If any CSV line has no base record, the whole import is
                                    ' abandoned. Both datasets are cleared, including edits
                                    ' already made for earlier lines, the screen returns to
                                    ' default mode, and the CSV file is not deleted.
                                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", strCertificationId, "", ""), _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)
                                    g_intDispMode = enDispMode.eDefault
                                    g_dstData.Clear()
                                    g_dstCopy.Clear()
                                    Return False
                                End If
                            End If
                        End With
                    Next

                    '読込データから料金情報を削除する
                    g_dstData.AcceptChanges()
                    ' The fee, addition, detail, unit and group tables are emptied so the
                    ' calculation routines below refill them from the edited rows.
                    ' T_JKSDAITYO_TEISHI is kept.
                    g_dstData.Tables("T_JKSDAITYO_STATE").Clear()
                    g_dstData.Tables("T_JKSDAITYO_KASAN").Clear()
                    g_dstData.Tables("T_JKSDAITYO_DETAIL").Clear()
                    g_dstData.Tables("T_JKSDAITYO_UNITS").Clear()
                    g_dstData.Tables("T_GROUP_INFO").Clear()

                    ' Loops by index because the calculation routines receive intIdx as the
                    ' T_SHINSEIINFO row position. Every loaded application row is recalculated,
                    ' not only those named in the CSV.
                    For intIdx As Integer = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                        strCertificationId = g_dstData.Tables("T_SHINSEIINFO").Rows(intIdx).Item("CERTIFICATION_ID")

                        drTJksdaityoBase = Nothing
                        drTShinseiInfo = Nothing
                        drTJksdaityoSyunyu = Nothing

                        For Each drTBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                            If drTBase.Item(0).ToString.Equals(strCertificationId) Then
                                'そのままの値が入っているはず
                                drTJksdaityoBase = drTBase
                                Exit For
                            End If
                        Next

                        '審査情報の読み込み時
                        drTShinseiInfo = g_dstData.Tables("T_SHINSEIINFO").Rows(intIdx)
                        ' The calculation further down chooses the fee routine or the unit routine
                        ' from the base row's CREDIT_FLAG, which the earlier pass filled only for
                        ' IDs found in the CSV.
                        For Each drvSyunyuInfo As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                            If drvSyunyuInfo.Item(0).ToString.Equals(strCertificationId) Then
                                'そのままの値が入っているはず
                                drTJksdaityoSyunyu = drvSyunyuInfo
                                Exit For
                            End If
                        Next

                        '計算
                        If drTJksdaityoBase("CREDIT_FLAG").ToString.Equals("0") Then
                            '料金計算を行う
                            clsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intIdx, False)
                        Else
                            '料金計算を行う（ユニット用）
                            clsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intIdx, False)
                        End If

                        ' For "01" rows, SETVALUE becomes "99" when KASAN_KBN is "1" or empty, and
                        ' "2" otherwise; that value is passed to the status conversion. For "00"
                        ' rows a literal "2" is passed and SETVALUE is not set here.
                        Dim strCertificateStatus As String
                        '申請状況をセットする
                        If drTShinseiInfo.Item("CURRENT_APPLY_KUBUN") = "01" Then
                            ' 制限の計算を行う
                            If (drTJksdaityoSyunyu.Item("KASAN_KBN").ToString = "1" OrElse drTJksdaityoSyunyu.Item("KASAN_KBN").ToString = "") Then
                                ' For example, KASAN_KBN "1" gives "99". CreateSQL_UpdateNoticeDay
                                ' later treats "99" as the not-approved case.
                                drTShinseiInfo.Item("SETVALUE") = "99"
                            Else
                                drTShinseiInfo.Item("SETVALUE") = "2"
                            End If
                            strCertificateStatus = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(drTJksdaityoBase.Item("CERTIFICATE_STATUS").ToString, drTJksdaityoSyunyu.Item("KASAN_KBN"), drTShinseiInfo.Item("SETVALUE"))
                        Else
                            strCertificateStatus = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(drTJksdaityoBase.Item("CERTIFICATE_STATUS").ToString, drTJksdaityoSyunyu.Item("KASAN_KBN"), "2")
                        End If
                        ' Overwrites the base row's status with the converted value. This is the
                        ' status that the display and later updates see.
                        drTJksdaityoBase.Item("CERTIFICATE_STATUS") = strCertificateStatus
                    Next

                    '状況毎の初期表示処理
                    SetStatus()
                    ' Marks all recalculated rows as unchanged after SetStatus has used them.
                    g_dstData.AcceptChanges()

                    'CSVファイルの削除
                    clsCsvCommon.funcRemoveFolderCSV(strFileName)
                End With

            Else
                ' When InputCSV fails, the mode and datasets are left untouched.
                fReturn = False
            End If

        Catch oExcept As Exception
            'エラーをスロー
            fReturn = False
            ' fReturn is irrelevant on this path; the exception reaches the caller after the
            ' Finally logs the end.
            Throw oExcept
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetCsv2DSet：終了", Nothing)
        End Try

        ' True means the CSV was applied, recalculated and deleted.
        Return fReturn
    End Function

#End Region

#Region "CSV出力用データセット関連処理"
    ''' <summary>
    ''' 一覧表示データ取得処理
    ''' </summary>
    ''' <param name="pDstData"></param>
    ''' <param name="pIntDisp"></param>
    ''' <param name="pStrCertificationIdList"></param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef pDstData As DataSet, ByVal pIntDisp As Integer, Optional ByVal pStrCertificationIdList As String = "")

        ' Opens a new connection for each call, so a CSV with 250 IDs opens and closes the
        ' database three times.
        Try
            Using clsDBCommon As New clsDBCommon
                Try
                    'DBへの接続
                    clsDBCommon.Open(g_strSchoolFile)

                    'データ検索
                    DataSearch(clsDBCommon, pDstData, pIntDisp, pStrCertificationIdList)

                Catch ex As Exception
                    ' The inner Finally closes the connection before the exception leaves the
                    ' Using block.
                    Throw ex
                Finally
                    'DBのクローズ
                    clsDBCommon.Close()

                End Try
            End Using

        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    ''' <summary>
    ''' データ検索処理
    ''' </summary>
    ''' <param name="pDbAcr"></param>
    ''' <param name="pDstData"></param>
    ''' <param name="pIntDisp"></param>
    ''' <param name="pStrCertificationIdList"></param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef pDbAcr As clsDBCommon, ByRef pDstData As DataSet, ByVal pIntDisp As Integer, Optional ByVal pStrCertificationIdList As String = "")

        ' Each batch is filled into the same g_dstData tables, and SetCsv2DSet's row lookups
        ' expect rows from every batch to be present together.
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]DataSearch：開始", Nothing)

            'T_SHINSEIINFO
            pDbAcr.Fill(CreateSQL_SearchSinseiInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_SHINSEIINFO"))

            ' When no application rows are present, none of the other tables are queried, but
            ' g_dstCopy is still refreshed below.
            If pDstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then
                'T_JKSDAITYO_BASE
                pDbAcr.Fill(CreateSQL_SearchJksBase(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_BASE"))

                'レコード中の「申請状況区分」が「確定後モード」と同じか判断
                For Each drTemp As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    ' In CSV-import mode CURRENT_APPLY_KUBUN is left alone here because
                    ' SetCsv2DSet sets it from CERTIFICATION_ID_FLG. The decided and display modes
                    ' derive it from the stored JUKYU_SERIAL_NUMBER instead.
                    Select Case pIntDisp
                        Case enDispMode.eCsvIn

                        Case enDispMode.eDecide, enDispMode.eDisp
                            '旧申請区分に取得したデータをセット
                            If drTemp.Item("JUKYU_SERIAL_NUMBER") <> 0 Then
                                drTemp.Item("CURRENT_APPLY_KUBUN") = "01"
                            Else
                                drTemp.Item("CURRENT_APPLY_KUBUN") = "00"
                            End If
                    End Select
                Next

                'T_JKSDAITYO_SYUNYU
                pDbAcr.Fill(CreateSQL_SearchJksSyunyu(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_SYUNYU"))

                'DispModeが1の場合に取得
                If pIntDisp = enDispMode.eCsvIn Then
                    'T_JKSDAITYO_STATE
                    pDbAcr.Fill(CreateSQL_SearchJksState(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_STATE"))
                    'T_JKSDAITYO_KASAN
                    pDbAcr.Fill(CreateSQL_SearchJksKasan(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_KASAN"))
                    'T_JKSDAITYO_TEISHI
                    pDbAcr.Fill(CreateSQL_SearchJksTeishi(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_TEISHI"))
                    'T_JKSDAITYO_DETAIL
                    pDbAcr.Fill(CreateSQL_SearchJksDetail(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_DETAIL"))
                    'T_GROUP_INFO
                    pDbAcr.Fill(CreateSQL_SearchGroupInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_GROUP_INFO"))
                    'T_JKSDAITYO_UNITS
                    pDbAcr.Fill(CreateSQL_SearchJksUnits(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_UNITS"))
                End If


            End If


            '計算用データセットにコピー
            g_dstCopy = g_dstData.Copy()

        Catch oExcept As Exception
            '呼び出し元で例外をキャッチし処理を行う
            Throw oExcept
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]DataSearch：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    '''  通知書印刷，配信確認の場合，印刷後処理として申請状況，決定日などの更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdatePrintData() As Boolean
        ' Becomes True only after the commit succeeds. Any failure rolls back every statement and
        ' rethrows, so the method never returns False.
        Dim fReturn As Boolean = False
        ' All rows are updated inside one transaction, so a failing row undoes the updates of the
        ' rows before it.
        Using clsDBCommon As New clsDBCommon
            Try
                'ログ出力
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]UpdatePrintData：開始", Nothing)

                'DBのオープン
                clsDBCommon.Open(g_strSchoolFile)

                'トランザクション開始
                clsDBCommon.BeginTransaction()

                '認定状況決定済にする
                For Each dr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' "01" rows are updated by school serial number, with SETVALUE choosing which
                    ' document number is written. Other rows are updated by serial number, with
                    ' KASAN_KBN from the matching income row making that choice.
                    If dr.Item("CURRENT_APPLY_KUBUN") = "01" Then
                        'その場合，状況，決定日，通知日を更新
                        clsDBCommon.Execute(CreateSQL_UpdateNoticeDay(dr.Item("CERTIFICATION_ID"), dr.Item("SCHOOL_SERIAL_NUMBER"), dr.Item("SETVALUE")))
                        clsDBCommon.Execute(CreateSQL_UpdateBunsyoBangou(dr.Item("CERTIFICATION_ID"), dr.Item("SETVALUE")))
                    Else
                        'その場合，状況，決定日，通知日を更新
                        Dim drJksSyunyu() As DataRow = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & dr.Item("CERTIFICATION_ID").ToString.Replace("'", "''") & "' AND SERIAL_NUMBER = " & dr.Item("SERIAL_NUMBER").ToString)
                        ' Index 0 assumes the DataTable.Select above matched at least one income
                        ' row. With no match an IndexOutOfRangeException triggers the rollback.
                        clsDBCommon.Execute(CreateSQL_UpdateNoticeDayForShinseiInfo(dr.Item("CERTIFICATION_ID"), dr.Item("SERIAL_NUMBER"), drJksSyunyu(0).Item("KASAN_KBN")))
                    End If
                Next

                'コミット
                clsDBCommon.Commit()
                fReturn = True

            Catch ex As Exception
                'ロールバック
                clsDBCommon.Rollback()
                Throw ex
            Finally
                'DBのクローズ
                clsDBCommon.Close()
                'ログ出力
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]UpdatePrintData：終了", Nothing)
            End Try
        End Using

        Return fReturn
    End Function


    ''' <summary>
    ''' 表示モード変更処理
    ''' </summary>
    ''' <param name="iDispMode"></param>
    ''' <remarks></remarks>
    Private Sub SetDisplayMode(ByVal iDispMode As Integer)
        ' Only eCsvIn shows the decide button and grid column 1. eDecide keeps the document-number
        ' boxes and dates that the user entered, while every other mode clears them.
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetDisplayMode：開始", Nothing)

            ' Values outside the four listed modes change nothing.
            Select Case iDispMode
                Case enDispMode.eDefault
                    '初期クリア
                    Me.btnDecide.Hide()
                    Me.btnFileOut.Hide()
                    Me.dgvRegister.Columns(1).Visible = False
                    Me.txtCBunSyoNoOk.Clear()
                    Me.txtCBunSyoNoNg.Clear()
                    Me.dtpCertificateDay.Text = ""
                    Me.dtpNoticeDay.Text = ""

                Case enDispMode.eCsvIn
                    '確定モード
                    Me.btnDecide.Show()
                    Me.btnFileOut.Hide()
                    Me.dgvRegister.Columns(1).Visible = True
                    Me.txtCBunSyoNoOk.Clear()
                    Me.txtCBunSyoNoNg.Clear()
                    Me.dtpCertificateDay.Text = ""
                    Me.dtpNoticeDay.Text = ""

                Case enDispMode.eDecide
                    '確定後モード
                    Me.btnDecide.Hide()
                    Me.btnFileOut.Show()
                    Me.dgvRegister.Columns(1).Visible = False

                Case enDispMode.eDisp
                    '配信データ作成モード
                    Me.btnDecide.Hide()
                    Me.btnFileOut.Show()
                    Me.dgvRegister.Columns(1).Visible = False
                    Me.txtCBunSyoNoOk.Clear()
                    Me.txtCBunSyoNoNg.Clear()
                    Me.dtpCertificateDay.Text = ""
                    Me.dtpNoticeDay.Text = ""

            End Select

        Catch oExcept As Exception
            Throw oExcept
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetDisplayMode：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 未来の収入状況存在フラグを返す
    ''' </summary>
    ''' <param name="pStrCertificationId">認定ID</param>
    ''' <param name="pStrTargetYear">対象年度</param>
    ''' <param name="pStrKikanKbn">期間区分</param>
    ''' <returns>1：存在する。0：存在しない</returns>
    ''' <remarks></remarks>
    Private Function CheckFutureJksSyunyuExistFlg(ByVal pStrCertificationId As String, _
                                                  ByVal pStrTargetYear As String, _
                                                  ByVal pStrKikanKbn As String) As Integer
        ' The ID, year and period arguments are not read, and the result is 0 on every call.
        Dim fRet As Integer = 0
        Try
            fRet = 0

            Return fRet

        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Function


    ''' <summary>
    ''' 通知日更新SQL作成(収入状況からの受取)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDayForShinseiInfo(ByVal pStrCertId As String, ByVal pIntSerialNo As Integer, ByVal pStrKasanKbn As String) As String
        ' DECIDE_DAY comes from the certificate-date picker and SETVALUE9 from the notice-date
        ' picker. CDate throws if either text is empty, which is the state the display modes other
        ' than eDecide leave them in.
        Dim fRet As String = ""
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]CreateSQL_UpdateNoticeDay：開始", Nothing)

            Dim strSql As New StringBuilder
            strSql.AppendLine("UPDATE T_SHINSEIINFO ")
            strSql.AppendLine("SET ")
            strSql.AppendLine("   DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            strSql.AppendLine(" , SETVALUE9 = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' KASAN_KBN values 2, 3, 4, 5 or 99 take the approved document number; any other
            ' value, for example "1" or "", takes the refusal number.
            If pStrKasanKbn = "2" OrElse pStrKasanKbn = "3" OrElse pStrKasanKbn = "4" OrElse pStrKasanKbn = "5" OrElse pStrKasanKbn = "99" Then
                strSql.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoOk.Text) & "' ")
            Else
                strSql.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoNg.Text) & "' ")
            End If
            strSql.AppendLine("WHERE CERTIFICATION_ID = '" & Replace(pStrCertId, "'", "''") & "'")
            ' The serial number is written as a quoted literal, not a bare number.
            strSql.AppendLine(" AND SERIAL_NUMBER = '" & pIntSerialNo & "'")

            fRet = strSql.ToString

        Catch oExcept As Exception
            '呼び出し元で例外をキャッチし処理を行う
            Throw oExcept
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]CreateSQL_UpdateNoticeDay：終了", Nothing)
        End Try

        Return fRet
    End Function


    ''' <summary>
    ''' 通知日更新SQL作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDay(ByVal dCertificationID As String, ByVal intSchoolSerialNo As Integer, ByVal status As String) As String
        ' Unlike the income-status variant, both DECIDE_DAY and SETVALUE9 are taken from the
        ' notice-date picker.
        Dim fRet As String = ""

        Try
            Dim strSql As New StringBuilder
            strSql.AppendLine("UPDATE T_SHINSEIINFO ")
            strSql.AppendLine("SET DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            strSql.AppendLine(" , SETVALUE9 = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' Status "2" or "11" writes the approved document number; any other value, including
            ' the "99" that SetCsv2DSet stores in SETVALUE, writes the refusal number.
            If status = "2" OrElse status = "11" Then
                strSql.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoOk.Text) & "' ")
            Else
                strSql.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoNg.Text) & "' ")
            End If
            strSql.AppendLine("WHERE CERTIFICATION_ID = '" & Replace(dCertificationID, "'", "''") & "'")
            ' Matches on school serial number, so every application row of this certification that
            ' carries that number is updated.
            strSql.AppendLine(" AND SCHOOL_SERIAL_NUMBER = '" & intSchoolSerialNo & "'")

            fRet = strSql.ToString

        Catch oExcept As Exception
            '呼び出し元で例外をキャッチし処理を行う
            Throw oExcept
        End Try

        Return fRet
    End Function
#End Region


End Class
