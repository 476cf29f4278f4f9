Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

Imports System.IO

''' <summary>
''' Confirmation screen for a grant-decision notice. The user imports a CSV (btnCsvIn), displays
''' saved data (btnDisp) or confirms the imported data (btnDecide). All three flows share g_dstData,
''' which initMakeTable builds once on load. dataSearch fills g_dstData from the per-school
''' database, and setDispData copies it into the text boxes. g_iDispMode records which flow ran
''' last; dispParts and dataInsert read it back.
''' </summary>
Public Class frmSCGD030001
    ''' <summary>
    ''' Mode values are kept in g_iDispMode as plain Integers. dispParts shows btnDecide only for
    ''' eCsvIn. dataSearch and createSQL_SelectJksDaityo_Base pick their checks and SQL by this
    ''' value. eDefault has no SQL branch in createSQL_SelectJksDaityo_Base, so dataSearch is only
    ''' called with the other three modes.
    ''' </summary>
    Private Enum enDispMode
        eDefault = 0            '初期表示
        eCsvIn = 1              '決定通知取込
        eDecide = 2             '確定
        eDisp = 3               '表示
    End Enum

    ''' <summary>
    ''' Result codes of dataInsert, which btnDecide_Click turns into messages. dataInsert itself
    ''' returns eNormal, eCancel or eCsvDataError, or it throws. eAbnormal and eHenkouKoufu are
    ''' handled by the caller but are not produced by dataInsert.
    ''' </summary>
    Private Enum enEndCode
        eNormal = 0
        eAbnormal = 1
        eCancel = 2
        eHenkouKoufu = 3
        eCsvDataError = 4
    End Enum


    Private Const FRM_ID As String = "frmSCGD030001"        '画面ID
    Private Const FRM_NAME As String = "交付決定通知確認 "        '画面名

    ''' <summary>
    ''' Holds one DataTable per database table, each looked up later by its database table name.
    ''' Created in initMakeTable and emptied, not replaced, by clearDispData, so the schemas survive
    ''' between searches.
    ''' </summary>
    Private g_dstData As DataSet                            '各種データテーブル

    ''' <summary>
    ''' Written by every button handler and by dataInsert on success. btnDecide_Click passes it to
    ''' dataInsert, and it decides whether the CSV consistency check runs there.
    ''' </summary>
    Private g_iDispMode As Integer = enDispMode.eDefault

    ''' <summary>
    ''' Built once when the form is constructed by joining three clsDefine values with no separator.
    ''' For example, codes "13", "2" and "0001" give "1320001.db" under _strConfDbFolder. Every
    ''' connection opened on this screen uses this path.
    ''' </summary>
    Private g_strSchoolFile As String = Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))   '学校別データベースファイルパス
    ''' <summary>
    ''' Set from the first CSV record during import and written into SHINSA_CSV_FILE_NAME by
    ''' CreateSQL_UpdateSt when the user confirms.
    ''' </summary>
    Private g_strCsvFileName As String = Nothing          '認定・交付情報CSVファイル名称
    ''' <summary>
    ''' Serial number of the newest matching T_STATE_MANAGE row. dataSearch overwrites it on every
    ''' search, and it is 0 when no such row exists. CreateSQL_UpdateSt and
    ''' CreateSQL_InsertShinseiInfo read it directly, so a search must have run before dataInsert
    ''' builds its SQL.
    ''' </summary>
    Private g_iSchoolSerialNo As Integer = 0                'データベース出力の管理用シリアル番号
    ''' <summary>
    ''' Parsed from the CSV during import. Stays 0 when the CSV value is not numeric. dataInsert
    ''' compares it with g_iSchoolSerialNo before writing anything.
    ''' </summary>
    Private g_iCsvSchoolSerialNo As Integer = 0             'データベース出力の管理用シリアル番号（CSV登録時）
    ''' <summary>
    ''' Filled inside dataInsert from MAX(MODIFY_TIMES) just before the comparison with
    ''' g_iCsvModifyNo.
    ''' </summary>
    Private g_iModifyNo As Integer = 0    'データベース出力の更新回数
    ''' <summary>
    ''' Parsed from the CSV during import. 0 when the value is not numeric.
    ''' </summary>
    Private g_iCsvModifyNo As Integer = 0 'データベース出力の更新回数(CSV登録時)

    ''' <summary>
    ''' The order matters: initMakeTable must run before any button handler, because clearDispData
    ''' and dataSearch both assume g_dstData and its named tables already exist. Any exception goes
    ''' to clsCommon.subException rather than stopping the form from loading.
    ''' </summary>
    Private Sub frmSCGD030001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "frmSCGD030001_Load" _
                          & "：" _
                          & "開始", Nothing)
            '初期処理
            subInit()

            g_iDispMode = enDispMode.eDefault
            clsCommon.sysInitialize(Me)                                   '画面コントロールの初期化処理

            '数値データ初期処理
            initMakeTable()

            ' Starts in eDefault, so btnDecide is hidden until a CSV import succeeds.
            dispParts(g_iDispMode)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "frmSCGD030001_Load" _
                          & "：" _
                          & "終了", Nothing)
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnClose_Click" _
                          & "：" _
                          & "開始", Nothing)
            ' The default button is Button2 (Cancel), so pressing Enter on the prompt leaves the
            ' form open.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnClose_Click" _
                          & "：" _
                          & "終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Import path: confirm, clear, check both folders, resolve the newest matching CSV, search the
    ''' database in eCsvIn mode, read the CSV, then copy its values over the searched rows. Every
    ''' failure branch resets to eDefault and hides btnDecide. Exit Sub inside the Try still runs
    ''' the Finally, so the progress bar is always hidden again.
    ''' </summary>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        Dim strCSVFullPath As String = String.Empty '決定通知CSVファイルパス
        Dim iErrorCode As Integer = 0                           'エラーコード
        Dim strErrorParam As String = String.Empty      'エラーパラメータ
        Dim iApplyTimes As Long = 0
        Dim strFolderPath As String                             '検索対象のフォルダパス
        Dim auryResult As System.Collections.ArrayList          'CSVデータ
        Dim dtrDisp As DataRow                                  '設定すべきテーブル
        Dim drKanendoSikyu As DataRow                           '過年度支給情報テーブル

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnCsvIn_Click" _
                          & "：" _
                          & "開始", Nothing)
            ' The progress bar is shown before the confirmation question and hidden in Finally,
            ' whichever way the handler ends.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データ表示クリア処理
                Call clearDispData()

                ' Clearing happens before the folder checks, so a failed check still leaves the
                ' screen and g_dstData empty.
                Dim blnIsOk As Boolean = False
                '決定通知CSVファイル格納フォルダの存在チェック
                strFolderPath = Path.Combine(clsDefine._strConfCsvInFolder, "07_交付決定_県_学校")
                ' Both the incoming folder and its "99_取込済みCSV" subfolder must exist. Otherwise
                ' the import stops without reading any file. What the user sees on a missing
                ' folder is up to funcCheckFolder.
                If clsCommon.funcCheckFolder(strFolderPath) = False Then
                    g_iDispMode = enDispMode.eDefault
                    dispParts(g_iDispMode)
                    Exit Sub
                End If

                '決定通知CSVファイル取込済格納フォルダの存在チェック
                If clsCommon.funcCheckFolder(Path.Combine(strFolderPath, "99_取込済みCSV")) = False Then
                    ' Same reset as the first folder check. No CSV has been touched at this point.
                    g_iDispMode = enDispMode.eDefault
                    dispParts(g_iDispMode)
                    Exit Sub
                End If


                'CSVファイル取込処理
                clsCsvCommon.funcMakeCSVFileName(strCSVFullPath)

                ' Only the first 15 characters of the generated name are kept, and a wildcard tail
                ' is appended, so getLatestFilePath can pick one file from strFolderPath. A
                ' generated name shorter than 15 characters makes Substring throw
                ' ArgumentOutOfRangeException, and the import ends through subException.
                strCSVFullPath = strCSVFullPath.Substring(0, 15) & "*_B-13.csv"

                '取込対象のCSVファイルが存在するかチェック
                strCSVFullPath = clsCommon.getLatestFilePath(strFolderPath, strCSVFullPath)

                'CSVファイルが存在しないなら処理中断
                If File.Exists(strCSVFullPath) = False Then
                    ' This File.Exists test is what stops the import when the pattern resolves to
                    ' no existing file. The warning is MSG_003.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                    dispParts(g_iDispMode)
                    Exit Sub
                End If

                '照会対象データ取得
                dataSearch(g_dstData, enDispMode.eCsvIn)
                '対象データが取得できなかった場合
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' The database is searched before the CSV is read. In eCsvIn mode, dataSearch
                    ' exits early when no T_STATE_MANAGE row exists, which leaves T_JKSDAITYO_BASE
                    ' empty and lands here. It also lands here when no student matches the
                    ' JUKYU_STATE filter.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                    dispParts(g_iDispMode)
                    Exit Sub
                End If

                '決定通知CSV取込（交付決定通知は１件のみ）
                auryResult = New System.Collections.ArrayList()
                ' InputCSV fills auryResult with one object per record, plus an error code and
                ' parameter on failure. The code below indexes positions 0 and 2 to 5 and reads
                ' fields by name through late binding.
                blnIsOk = clsCsvCommon.InputCSV(clsDefine.enmCSVKbn.CSV_KOUFU_KETTEI_TUUCHI, strCSVFullPath, auryResult, iErrorCode, strErrorParam)


                ' The CSV values are copied only when exactly 6 records came back. With any other
                ' count, the rows loaded by dataSearch are displayed unchanged and the file is
                ' still moved. setDispData then needs row 0 of T_KOUFUINFO and of
                ' T_KANENDO_SIKYU_INFO to exist from that search.
                If blnIsOk = True Then
                    'CSV取込に成功した場合
                    If auryResult.Count = 6 Then
                        'CSVファイルの内容をコントロールへ反映する

                        g_strCsvFileName = auryResult(0).strCSVFileName

                        'シリアル番号
                        g_iCsvSchoolSerialNo = 0
                        ' Example: strSinSeiKai "7" gives 7. A non-numeric value leaves 0. A
                        ' number above Integer.MaxValue parses as Long but makes CInt throw
                        ' OverflowException. iApplyTimes is reused below as a scratch Long.
                        If Long.TryParse(auryResult(0).strSinSeiKai, iApplyTimes) = True Then
                            g_iCsvSchoolSerialNo = CInt(iApplyTimes)
                        End If

                        'データベース出力の更新回数(csv登録時)
                        g_iCsvModifyNo = 0
                        ' Same parse rule as the serial number. The result is later compared in
                        ' dataInsert with the current MAX(MODIFY_TIMES).
                        If Long.TryParse(auryResult(0).strSyuuseiKai, iApplyTimes) = True Then
                            g_iCsvModifyNo = CInt(iApplyTimes)
                        End If

                        Dim objKoufuKettei = auryResult(0)
                        Dim csvInKoufuKetteiVal As clsCsvCommon.csvInKoufuKettei
                        If objKoufuKettei Is Nothing Then
                            csvInKoufuKetteiVal = New clsCsvCommon.csvInKoufuKettei
                        Else
                            csvInKoufuKetteiVal = CType(objKoufuKettei, clsCsvCommon.csvInKoufuKettei)
                        End If

                        Dim blnIsOkCheckedSerialNo = False
                        ' When this check fails, the screen returns to eDefault and the CSV stays
                        ' in the incoming folder, so it is picked up again on the next import.
                        blnIsOkCheckedSerialNo = clsCsvCommon.CheckSerialNoForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, Nothing, False, True)
                        If blnIsOkCheckedSerialNo = False Then
                            g_iDispMode = enDispMode.eDefault
                            dispParts(g_iDispMode)
                            Exit Sub
                        End If

                        Dim blnIsOkChecked = False
                        ' Unlike the serial check above, a failed modify-times check first passes
                        ' the CSV to funcRemoveFolderCSV, the same call used after a successful
                        ' import, so the file is not offered again.
                        blnIsOkChecked = clsCsvCommon.CheckModifyTimesForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)
                        If blnIsOkChecked = False Then
                            clsCsvCommon.funcRemoveFolderCSV(strCSVFullPath)
                            g_iDispMode = enDispMode.eDefault
                            dispParts(g_iDispMode)
                            Exit Sub
                        End If


                        '交付決定情報
                        If g_dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                            ' T_KOUFUINFO holds the row dataSearch found for the latest
                            ' APPLY_TIMES, if any. A blank row is added when none exists, so index
                            ' 0 is always valid before the CSV values overwrite it.
                            g_dstData.Tables("T_KOUFUINFO").Rows.Add()
                        End If
                        dtrDisp = g_dstData.Tables("T_KOUFUINFO").Rows(0)
                        dtrDisp("TDFK_ID") = auryResult(2).strSchoolTdkfId        '都道府県ID
                        dtrDisp("SCHOOL_SYU") = auryResult(2).strSchoolSyu        '学校種
                        dtrDisp("SCHOOL_ID") = auryResult(2).strSchoolId        '学校コード
                        dtrDisp("COURSE") = auryResult(2).strSchoolCourse        '課程
                        dtrDisp("TARGET_YEAR") = auryResult(0).strTargetYear               '年度
                        dtrDisp("APPLY_TIMES") = auryResult(3).strApplyTimes              '申請回
                        dtrDisp("APPLY_BUNSYO_NO") = auryResult(3).strApplyBunsyoNo    '交付申請文書番号
                        dtrDisp("DECIDE_BUNSYO_NO") = auryResult(3).strDecideBunsyoNo    '交付決定文書番号
                        ' CDate throws InvalidCastException when strApplyDay is not a date string.
                        ' The exception reaches subException before AcceptChanges or the file
                        ' move, so the CSV stays in the incoming folder.
                        dtrDisp("APPLY_DAY") = CDate(auryResult(3).strApplyDay)        '交付申請日付
                        dtrDisp("DECIDE_DAY") = CDate(auryResult(3).strApplyDay)      '交付決定日付
                        dtrDisp("TARGET_STUDENT_CNT") = auryResult(3).strStudentNum    '対象生徒数
                        dtrDisp("APPLY_KINGAKU") = auryResult(3).strApplyAmount        '交付申請金額
                        dtrDisp("DECIDE_KINGAKU") = auryResult(3).strDecideAmount      '交付決定金額

                        dtrDisp = Nothing


                        '過年度支給情報
                        If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                            ' Same rule as T_KOUFUINFO: reuse the searched row or add a blank one,
                            ' so row 0 exists for setDispData and for the delete and insert SQL in
                            ' dataInsert.
                            g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()
                        End If
                        drKanendoSikyu = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                        drKanendoSikyu("TDFK_ID") = auryResult(2).strSchoolTdkfId        '都道府県ID
                        drKanendoSikyu("SCHOOL_SYU") = auryResult(2).strSchoolSyu        '学校種
                        drKanendoSikyu("SCHOOL_ID") = auryResult(2).strSchoolId        '学校コード
                        drKanendoSikyu("COURSE") = auryResult(2).strSchoolCourse        '課程
                        drKanendoSikyu("TARGET_YEAR") = auryResult(0).strTargetYear               '年度
                        drKanendoSikyu("APPLY_TIMES") = auryResult(3).strApplyTimes              '申請回
                        ' Amounts are written only when they parse as Long. Otherwise the column
                        ' keeps the value from the database, or stays DBNull on a freshly added
                        ' row, which funcCnvToDBData later receives.
                        If Long.TryParse(auryResult(4).strApplyAmountSum, iApplyTimes) = True Then
                            drKanendoSikyu("APPLY_KINGAKU") = iApplyTimes        '交付申請金額
                        End If
                        If Long.TryParse(auryResult(4).strDecideAmountSum, iApplyTimes) = True Then
                            drKanendoSikyu("DECIDE_KINGAKU") = iApplyTimes      '交付決定金額
                        End If
                        drKanendoSikyu("BIKOU") = auryResult(4).strBikou                                 '備考

                        drKanendoSikyu = Nothing

                        '個人交付情報の確定区分を交付可
                        Dim drKojin As DataRow
                        ' Every loaded T_SHINSEIINFO row gets the same two values from the sixth
                        ' CSV record. With no rows, nothing is set, and dataInsert's per-applicant
                        ' loop also does nothing.
                        For Each drKojin In g_dstData.Tables("T_SHINSEIINFO").Rows
                            drKojin("SETVALUE9") = auryResult(5).strSetValue9                   '確定区分
                            drKojin("SETVALUE10") = auryResult(5).strSetValue10                 '変更交付申請
                        Next drKojin

                    End If

                    '更新を通知
                    g_dstData.AcceptChanges()

                    ' AcceptChanges has just marked every edited row Unchanged. Rows are saved
                    ' through SQL text, not from row state. eCsvIn is set before dispParts so
                    ' btnDecide becomes visible, and dataInsert will then run the serial and
                    ' modify-count check.
                    g_iDispMode = enDispMode.eCsvIn
                    'データ設定
                    setDispData()

                    dispParts(g_iDispMode)

                    'CSVファイル取込済格納フォルダへの移動処理
                    Call clsCsvCommon.funcRemoveFolderCSV(strCSVFullPath)

                    '正常終了メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Else
                    'CSV取込に失敗した場合
                    'エラーメッセージ表示
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iErrorCode.ToString(), strErrorParam, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' On a read failure, the error code and parameter from InputCSV are passed as
                    ' message arguments. The file is not moved.
                    g_iDispMode = enDispMode.eDefault
                    dispParts(g_iDispMode)
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnCsvIn_Click" _
                          & "：" _
                          & "終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Shows saved data in eDisp mode. Data counts as present only when both T_JKSDAITYO_BASE and
    ''' T_KOJINKOUFUINFO returned rows. dataSearch returns early, leaving both empty, when no
    ''' T_STATE_MANAGE row exists or its STATUS is "1".
    ''' </summary>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDisp_Click" _
                          & "：" _
                          & "開始", Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                clearDispData()

                dataSearch(g_dstData, enDispMode.eDisp)
                ' Both tables must be non-empty. A state with applicants but no individual grant
                ' rows is reported as no data (MSG_007), and btnDecide stays hidden.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                    g_iDispMode = enDispMode.eDisp
                    setDispData()
                Else
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                End If
                dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDisp_Click" _
                          & "：" _
                          & "終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' btnDecide is visible only in eCsvIn mode, so in normal use this handler runs right after a
    ''' successful import. It uses the rows and fields that import left behind.
    ''' </summary>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        Dim iEndCode As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDecide_Click" _
                          & "：" _
                          & "開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                'データ登録処理
                iEndCode = dataInsert(g_iDispMode)

                ' eNormal and eCancel fall through without a message here. The success message is
                ' shown inside dataInsert, and a cancel needs none.
                If iEndCode = enEndCode.eCsvDataError Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf iEndCode = enEndCode.eHenkouKoufu Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf iEndCode = enEndCode.eAbnormal Then
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                ' dataInsert sets eDecide only on success. After a cancel, a consistency error or
                ' an exception, g_iDispMode is still eCsvIn, so btnDecide stays visible and the
                ' user can try again.
                dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDecide_Click" _
                          & "：" _
                          & "終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs first in Load. pnlKanendo is disabled here and nothing on this screen enables it again,
    ''' so its contents stay read-only.
    ''' </summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "subInit：開始", Nothing)
            Me.WindowState = FormWindowState.Maximized

            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            pnlKanendo.Enabled = False

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "subInit：終了", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Only btnDecide changes with the mode. It is shown for eCsvIn and hidden for the other three
    ''' modes. A value outside the enum matches no Case and leaves btnDecide as it was.
    ''' </summary>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = enDispMode.eDefault)

        Try
            '処理モードによってボタンの表示を切り替える
            Select Case iDispMode

                Case enDispMode.eDefault        '初期表示

                    btnDecide.Hide()

                Case enDispMode.eCsvIn          '決定通知取込後

                    btnDecide.Show()

                Case enDispMode.eDecide         '確定後

                    btnDecide.Hide()

                Case enDispMode.eDisp           '表示後

                    btnDecide.Hide()

            End Select

            ' The other three buttons are shown in every mode, so a new import or display is
            ' always possible.
            btnCsvIn.Show()         '決定通知取込ボタン表示
            btnDisp.Show()          '表示ボタン表示
            btnClose.Show()         '閉じるボタン表示

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Copies row 0 of T_KOUFUINFO and T_KANENDO_SIKYU_INFO into the text boxes. Both rows must
    ''' exist, or Rows(0) throws IndexOutOfRangeException, which the caller's Catch reports.
    ''' </summary>
    Private Sub setDispData()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "setDispData" _
                          & "：" _
                          & "開始", Nothing)

            Dim drSub As DataRow
            Dim drKoufuInfo As DataRow
            drKoufuInfo = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            drSub = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            ' BIKOU is copied only when CheckSetValue accepts it. Otherwise txtBikou keeps the
            ' empty text set by clearDispData.
            If clsCommon.CheckSetValue(drSub("BIKOU")) = True Then
                txtBikou.Text = CStr(drSub("BIKOU"))                                    '備考
            End If

            ' The count and the unit are joined before CStr. For example, 120 gives "120人".
            txtStudentNum.Text = CStr(drKoufuInfo("TARGET_STUDENT_CNT") & "人")    '対象生徒数

            ' Falls back to 0 when the column fails CheckSetValue or is not a whole number, so the
            ' sum below always has two numbers.
            Dim intDecideAmount As Long = 0
            If clsCommon.CheckSetValue(drKoufuInfo("DECIDE_KINGAKU")) = True Then
                Dim intDecideAmount_tmp As Long
                If Long.TryParse(CStr(drKoufuInfo("DECIDE_KINGAKU")), intDecideAmount_tmp) = True Then
                    intDecideAmount = intDecideAmount_tmp
                End If
            End If
            ' In this custom format, "\\" produces a literal backslash, "#,0" groups thousands,
            ' and the part after ";" is used for negatives. 1234567 gives "\1,234,567", and -500
            ' gives "\-500".
            txtDecideAmount.Text = intDecideAmount.ToString("\\#,0;\\-#,0")    '決定金額(当該年度支給)

            ' Same fallback rule as the current-year amount, but applied to the
            ' T_KANENDO_SIKYU_INFO row.
            Dim intKanendoDecideAmount As Long = 0
            If clsCommon.CheckSetValue(drSub("DECIDE_KINGAKU")) = True Then
                Dim intKanendoDecideAmount_tmp As Long
                If Long.TryParse(CStr(drSub("DECIDE_KINGAKU")), intKanendoDecideAmount_tmp) = True Then
                    intKanendoDecideAmount = intKanendoDecideAmount_tmp
                End If
            End If
            txtKanendoSum.Text = intKanendoDecideAmount.ToString("\\#,0;\\-#,0") '過年度支給

            ' The total is computed from the two parsed Long values, not re-read from any column.
            ' For example, 300000 and 50000 give "\350,000". A field that fell back to 0 adds
            ' nothing.
            txtDecideSum.Text = (intDecideAmount + intKanendoDecideAmount).ToString("\\#,0;\\-#,0")   '決定金額(合計)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "setDispData" _
                        & "：" _
                        & "終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens its own connection on g_strSchoolFile and hands it to the three-argument overload. The
    ''' Using block and Finally make sure the connection is closed even when the search throws. Used
    ''' by the import and display buttons. dataInsert calls the other overload with its open
    ''' transaction instead.
    ''' </summary>
    Private Sub dataSearch(ByRef dstData As DataSet, ByVal iDispMode As Integer)
        Try
            Using dbAccess As New clsDBCommon
                Try
                    dbAccess.Open(g_strSchoolFile)

                    dataSearch(dbAccess, dstData, iDispMode)

                Catch ex As Exception
                    dbAccess.Rollback()
                    Throw ex
                Finally
                    dbAccess.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' Reads the latest state row, decides from the mode and STATUS whether anything should be
    ''' loaded, then fills up to five tables of dstData. It sets g_iSchoolSerialNo as a side effect,
    ''' which later SQL builders depend on. Fill appends into the passed tables, so callers clear
    ''' g_dstData first.
    ''' </summary>
    Private Sub dataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet, ByVal iDispMode As Integer)
        Dim iApplyTimes As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "dataSearch" _
                            & "：" _
                            & "開始", Nothing)

            Dim intApplyTiems As Integer = 0
            Dim dt As DataTable
            Dim dtStatus As DataTable

            dt = New DataTable
            dtStatus = New DataTable

            ' Returns at most the T_STATE_MANAGE row holding the highest serial for this school,
            ' course, year and SYORI_KBN '08'. An empty result is treated below as serial 0 with
            ' an empty status.
            pDbAcr.Fill(createSQL_JksStateGetKoufu, dtStatus)
            Dim cstrStatus As String
            If dtStatus.Rows.Count > 0 Then
                g_iSchoolSerialNo = CInt(dtStatus.Rows(0)("SERIAL_NUMBER"))
                cstrStatus = CStr(dtStatus.Rows(0)("STATUS"))
            Else
                g_iSchoolSerialNo = 0
                cstrStatus = ""
            End If

            ' In eCsvIn mode, STATUS "3" on an existing serial only shows MSG_015 and the load
            ' continues. Serial 0 returns with nothing loaded. In eDecide and eDisp modes, serial
            ' 0 or STATUS "1" returns early. Any other combination goes on to load.
            If iDispMode = enDispMode.eCsvIn Then
                '決定通知取込の場合の確認処理
                If g_iSchoolSerialNo > 0 AndAlso cstrStatus = "3" Then
                    '処理済みであれば　交付決定を表示中とする。データ取得する
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf g_iSchoolSerialNo = 0 Then
                    '未申請であれば該当データなしとする。この先の検索は不要とする
                    Exit Sub
                End If
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '確定後画面の場合の確認処理
                If g_iSchoolSerialNo = 0 OrElse cstrStatus = "1" Then
                    'データ取得は不要とする。
                    Exit Sub
                End If
            End If
            ' MAX with IFNULL and no GROUP BY always yields exactly one row, so Rows(0) exists.
            ' For example, confirmed records with APPLY_TIMES 1 and 2 give 2. No records give 0,
            ' and the two lookups by APPLY_TIMES below then search for 0.
            pDbAcr.Fill(createSQL_KakuteiRecordKoufuGet(g_iSchoolSerialNo), dt)
            intApplyTiems = CInt(dt.Rows(0)("APPLY_TIMES"))


            ' 設定値
            pDbAcr.Fill(Me.createSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))

            ' The applicant, individual grant and individual total tables are keyed by
            ' g_iSchoolSerialNo. The grant and previous-year tables are keyed by the APPLY_TIMES
            ' found above. When no base rows match, none of the five tables is filled.
            If dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then

                '交付決定一覧用データが取得できた場合の追加処理

                '申請情報取得
                pDbAcr.Fill(Me.createSQL_SelectShinseiInfoBySchoolSerialNo(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))

                '個人交付情報取得(当該年度支給)
                pDbAcr.Fill(Me.createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))

                '個人交付合計情報取得(当該年度支給)
                pDbAcr.Fill(Me.createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                '交付情報取得
                pDbAcr.Fill(Me.CreateSQL_SelectKoufuInfo(intApplyTiems), dstData.Tables("T_KOUFUINFO"))

                '過年度支給情報取得
                pDbAcr.Fill(Me.CreateSQL_SelectKanendoSikyuInfo(intApplyTiems), dstData.Tables("T_KANENDO_SIKYU_INFO"))


            End If

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "dataSearch" _
                         & "：" _
                         & "終了", Nothing)

        End Try
    End Sub
    ''' <summary>
    ''' Builds g_dstData from schemas read out of the school database. No rows are loaded here.
    ''' Later code looks up each table by its database name, such as Tables("T_KOUFUINFO"), so each
    ''' schema table must carry that name.
    ''' </summary>
    Private Sub initMakeTable()
        Dim dtSTATE_MANAGE As DataTable
        Dim dtSHINSEIINFO As DataTable
        Dim dtJKSDAITYO_BASE As DataTable
        Dim dtKOJINKOUFUINFO As DataTable
        Dim dtKOJINKOUFUGOKEIINFO As DataTable
        Dim dtKOUFUINFO As DataTable
        Dim dtKANENDO_SIKYU_INFO As DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "initMakeTable" _
                          & "：" _
                          & "開始", Nothing)
            ' A new DataSet replaces any earlier one, so calling this again drops all loaded rows
            ' along with the old tables.
            g_dstData = New DataSet

            dtSTATE_MANAGE = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            dtSHINSEIINFO = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtJKSDAITYO_BASE = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' STATUS is added as Decimal to the base table schema only. It is a column of this
            ' in-memory table, not one read from the T_JKSDAITYO_BASE schema.
            dtJKSDAITYO_BASE.Columns.Add("STATUS", Type.GetType("System.Decimal"))
            dtKOJINKOUFUINFO = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKOJINKOUFUGOKEIINFO = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKOUFUINFO = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            dtKANENDO_SIKYU_INFO = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")

            ' T_STATE_MANAGE is added to the DataSet, but dataSearch reads state rows into local
            ' tables instead, so this table stays without rows.
            g_dstData.Tables.Add(dtSTATE_MANAGE)

            g_dstData.Tables.Add(dtSHINSEIINFO)

            '交付決定一覧
            g_dstData.Tables.Add(dtJKSDAITYO_BASE)


            g_dstData.Tables.Add(dtKOJINKOUFUINFO)
            '個人交付情報ごとの件数及び金額項目合計データテーブル
            g_dstData.Tables.Add(dtKOJINKOUFUGOKEIINFO)
            '交付情報データテーブル
            g_dstData.Tables.Add(dtKOUFUINFO)
            '過年度支給情報データテーブル
            g_dstData.Tables.Add(dtKANENDO_SIKYU_INFO)

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "initMakeTable" _
                          & "：" _
                          & "終了", Nothing)

        End Try
    End Sub
    ''' <summary>
    ''' Called before every new search and inside dataInsert before the re-read. It resets both the
    ''' data and the five display fields so no value from an earlier search survives.
    ''' </summary>
    Private Sub clearDispData()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "clearDispData" _
                          & "：" _
                          & "開始", Nothing)
            ' Clear removes all rows but keeps every table and column, so the next Fill starts
            ' from empty tables. AcceptChanges afterwards leaves no pending row state.
            g_dstData.Clear()
            g_dstData.AcceptChanges()

            txtStudentNum.Text = String.Empty
            txtDecideAmount.Text = String.Empty
            txtKanendoSum.Text = String.Empty
            txtDecideSum.Text = String.Empty
            txtBikou.Text = String.Empty
        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "clearDispData" _
                          & "：" _
                          & "終了", Nothing)

        End Try
    End Sub
    ''' <summary>
    ''' Runs all writes in one transaction on a new connection. It re-reads the state, optionally
    ''' asks the user, checks the CSV against the database, replaces the header and per-applicant
    ''' rows, then re-loads and displays the result before committing. Any exception rolls back and
    ''' is rethrown to btnDecide_Click.
    ''' </summary>
    Private Function dataInsert(ByVal iDispMode As Integer) As Integer

        ' Assigning to the function name sets the value returned when control reaches the end
        ' without a Return statement.
        dataInsert = enEndCode.eNormal
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "dataInsert" _
                          & "：" _
                          & "開始", Nothing)
            Using pDbAcr As New clsDBCommon
                Try
                    '事前処理
                    pDbAcr.Open(g_strSchoolFile)

                    ' The transaction opens before any read, so the state check, the modify-count
                    ' check and every write below see the same database state.
                    pDbAcr.BeginTransaction()

                    ' Requires row 0 of T_KOUFUINFO from the import. Its APPLY_TIMES keys the
                    ' header deletes and inserts and every T_KAKUTEIRECORD insert. A missing row
                    ' or a non-integer value throws and rolls back.
                    Dim iApplyTiems As Integer = CInt(g_dstData.Tables("T_KOUFUINFO").Rows(0)("APPLY_TIMES"))

                    Dim dt As DataTable
                    Dim dtStatus As DataTable

                    dtStatus = New DataTable

                    pDbAcr.Fill(createSQL_JksStateGetKoufu, dtStatus)


                    Dim iSchoolSerialNumber As Integer
                    Dim cstrStatus As String

                    If dtStatus.Rows.Count > 0 Then
                        iSchoolSerialNumber = CInt(dtStatus.Rows(0)("SERIAL_NUMBER"))
                        cstrStatus = CStr(dtStatus.Rows(0)("STATUS"))
                    Else
                        iSchoolSerialNumber = 0
                        cstrStatus = ""
                    End If

                    ' The serial and status here are read fresh inside the transaction. If the
                    ' latest state row already has STATUS "3", the user must agree to overwrite.
                    ' Cancel rolls back, and the Using and Finally still close the connection.
                    If iSchoolSerialNumber > 0 AndAlso cstrStatus = "3" Then
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                            pDbAcr.Rollback()
                            Return enEndCode.eCancel
                        End If
                    End If

                    '更新回数データの取得
                    dtStatus.Clear()
                    pDbAcr.Fill(Me.CreateSQL_ModifyMaxGet(), dtStatus)
                    ' MAX with IFNULL always returns one row, so Rows(0) is present. No state rows
                    ' give 0.
                    g_iModifyNo = CInt(dtStatus.Rows(0)("MDFY_MAX"))

                    'CSV取込時は取込時との整合性をチェックする
                    If iDispMode = enDispMode.eCsvIn Then
                        ' Only in eCsvIn mode. Both the school serial recorded during the last
                        ' search and the current maximum modify count must equal the CSV values.
                        ' For example, CSV serial 5 and modify 2 against database serial 5 and
                        ' maximum 3 return eCsvDataError (MSG_016) with everything rolled back.
                        If g_iSchoolSerialNo <> g_iCsvSchoolSerialNo OrElse g_iCsvModifyNo <> g_iModifyNo Then
                            pDbAcr.Rollback()
                            Return enEndCode.eCsvDataError
                        End If
                    End If

                    ' 設定値

                    '交付対象一覧情報
                    'Delete処理
                    pDbAcr.Execute(
                         Me.createSQL_DeleteKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTiems))

                    '過年度支給情報
                    'Delete処理
                    pDbAcr.Execute(
                         Me.createSQL_DeleteKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTiems))

                    'status 更新

                    'Update処理
                    pDbAcr.Execute(CreateSQL_UpdateSt)
                    'Apply_Kubun=08
                    Dim drCI As DataRow
                    ' By now the T_KOUFUINFO and T_KANENDO_SIKYU_INFO rows for iApplyTiems have
                    ' been deleted and the state row updated. Each T_SHINSEIINFO row loaded by the
                    ' import is then written back with delete-then-insert, so confirming twice
                    ' replaces rows instead of duplicating them.
                    Dim strCerId As String
                    Dim intSerialNo As Integer
                    For Each drCI In g_dstData.Tables("T_SHINSEIINFO").Rows
                        ' CStr and CInt throw on DBNull, so every applicant row needs
                        ' CERTIFICATION_ID and SERIAL_NUMBER. Otherwise the whole transaction is
                        ' rolled back.
                        strCerId = CStr(drCI("CERTIFICATION_ID"))
                        intSerialNo = CInt(drCI("SERIAL_NUMBER"))


                        'Delete処理
                        pDbAcr.Execute(
                            Me.createSQL_DeleteShinseiInfo(strCerId, intSerialNo))

                        ' The individual-grant and total deletes pass the applicant's
                        ' SERIAL_NUMBER as APPLY_TIMES. This matches the join in the select
                        ' builders, where APPLY_TIMES equals T_SHINSEIINFO.SERIAL_NUMBER.
                        pDbAcr.Execute(
                             Me.createSQL_DeleteKojinKoufuInfo(strCerId, intSerialNo)
                        )

                        pDbAcr.Execute(
                             Me.createSQL_DeleteKojinKoufuGokeiInfo(strCerId, intSerialNo)
                        )

                        ' The existing confirmation record for this applicant and serial is
                        ' removed before a new one is inserted with a fresh SEQ below.
                        pDbAcr.Execute(Me.createSQL_DeleteKakuteiRecord(strCerId, intSerialNo))

                        'Insert処理
                        pDbAcr.Execute(
                            Me.CreateSQL_InsertShinseiInfo(drCI, intSerialNo))

                        '個人交付情報(当該年度支給)

                        Dim drKojinList() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'")

                        ' Select must find a row for this certification ID, because index 0 is
                        ' read without a check. An applicant with no individual grant row throws
                        ' and rolls back everything.
                        pDbAcr.Execute(
                             Me.CreateSQL_InsertKojinKoufuInfo(drKojinList(0), intSerialNo)
                        )

                        '個人交付合計情報(当該年度支給)

                        Dim drCIGkList() As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCerId & "'")

                        ' Same requirement as above: each applicant needs at least one
                        ' T_KOJINKOUFUGOKEIINFO row with its certification ID.
                        pDbAcr.Execute(
                             Me.CreateSQL_InsertKojinKoufuGokeiInfo(drCIGkList(0), intSerialNo)
                        )

                        Dim iSeq As Integer
                        dt = New DataTable
                        pDbAcr.Fill(createSQL_KakuteiRecordMaxSeqGet(), dt)
                        ' SEQ is read again for every applicant inside the same transaction, so
                        ' each insert sees the previous one. A maximum of 40 gives 41, then 42 for
                        ' the next applicant. The late-bound addition works on the object from the
                        ' row before CInt converts it.
                        iSeq = CInt(dt.Rows(0)("SEQ_MAX") + 1)

                        pDbAcr.Execute(Me.CreateSQL_InsertKakuteiRecord(iSeq, strCerId, intSerialNo, iApplyTiems))

                    Next

                    '交付対象一覧情報
                    'Insert処理
                    pDbAcr.Execute(
                         Me.CreateSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTiems))

                    '過年度支給情報
                    'Insert処理
                    pDbAcr.Execute(
                         Me.CreateSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTiems))

                    ' The header rows for T_KOUFUINFO and T_KANENDO_SIKYU_INFO were inserted just
                    ' above, after the loop. The success message appears while the transaction is
                    ' still open.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Set before the re-read, so dataSearch takes the eDecide branch and dispParts
                    ' in the caller hides btnDecide.
                    g_iDispMode = enDispMode.eDecide

                    'データ表示クリア処理
                    Call clearDispData()
                    '更新を通知する。
                    g_dstData.AcceptChanges()

                    ' The re-read reuses the open connection, so it sees this transaction's
                    ' uncommitted rows, including the state row now at STATUS "3".
                    Me.dataSearch(pDbAcr, g_dstData, g_iDispMode)
                    setDispData()

                    ' Commit comes last, so a failure in the re-read or the display still rolls
                    ' back every write above.
                    pDbAcr.Commit()

                    dataInsert = enEndCode.eNormal
                Catch ex As Exception
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    ' Logs the exception at error level before rolling back, then rethrows it so
                    ' btnDecide_Click reports it through subException.
                    pDbAcr.Rollback()
                    Throw ex
                Finally
                    pDbAcr.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "dataInsert" _
                          & "：" _
                          & "終了", Nothing)

        End Try

    End Function
    ''' <summary>
    ''' Builds the student query for the given mode. eCsvIn joins the base and state tables. eDecide
    ''' and eDisp join through the applicant, individual grant and state-management tables. Any
    ''' other mode leaves the builder empty and returns an empty string. Both branches add the
    ''' SQLite ROWID as ROW_ID and sort by certification ID.
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            '対象データを抽出する
            Dim sbSQL As New System.Text.StringBuilder
            If iDispMode = enDispMode.eCsvIn Then
                sbSQL.AppendLine("SELECT ")
                sbSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                sbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("  ( ")
                sbSQL.AppendLine("    ( ")
                sbSQL.AppendLine("        T_JKSDAITYO_BASE")
                sbSQL.AppendLine("      INNER JOIN ")
                sbSQL.AppendLine("        T_JKSDAITYO_STATE")
                sbSQL.AppendLine("      ON ")
                sbSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sbSQL.AppendLine("    ) ")
                sbSQL.AppendLine("  ) ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("  ( ")
                ' This branch filters by school kind, code, course and year but not by prefecture,
                ' unlike the eDecide and eDisp branch, which also matches TDFK_ID.
                sbSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                sbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                sbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                sbSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' A student is selected when any of the twelve JUKYU_STATE columns holds one of
                ' the four listed codes. The same list is repeated for each column.
                sbSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sbSQL.AppendLine("      '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22')) ")
                sbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sbSQL.AppendLine("       '2' ")
                sbSQL.AppendLine("      ,'11' ")
                sbSQL.AppendLine("      ,'21' ")
                sbSQL.AppendLine("      ,'22'))) ")
                sbSQL.AppendLine("  ) ")
                sbSQL.AppendLine("ORDER BY ")
                sbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                ' The serial passed in, normally g_iSchoolSerialNo, limits the result to
                ' applicants attached to that state row with APPLY_KUBUN '08'.
                sbSQL.AppendLine("SELECT ")
                sbSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                sbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("  ( ")
                sbSQL.AppendLine("    ( ")
                sbSQL.AppendLine("        ( ")
                sbSQL.AppendLine("          T_JKSDAITYO_BASE")
                sbSQL.AppendLine("            INNER JOIN ")
                sbSQL.AppendLine("              T_SHINSEIINFO")
                sbSQL.AppendLine("            ON ")
                sbSQL.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSQL.AppendLine("        ) ")
                sbSQL.AppendLine("        INNER JOIN ")
                sbSQL.AppendLine("          T_KOJINKOUFUINFO ")
                sbSQL.AppendLine("        ON ")
                sbSQL.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sbSQL.AppendLine("    ) ")
                sbSQL.AppendLine("    INNER JOIN ")
                sbSQL.AppendLine("        T_STATE_MANAGE")
                sbSQL.AppendLine("      ON ")
                sbSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")


                sbSQL.AppendLine("  ) ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("  ( ")
                sbSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                sbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                sbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                sbSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                sbSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' Individual grant rows are joined to an applicant by certification ID and also by
                ' matching the applicant's SERIAL_NUMBER to APPLY_TIMES, the same pairing
                ' dataInsert uses when rewriting them.
                sbSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                sbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '08') ")
                sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                sbSQL.AppendLine("  ) ")
                sbSQL.AppendLine("ORDER BY ")
                sbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' A StringBuilder with nothing appended returns an empty string, which is what modes
            ' other than the three handled ones receive.
            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Selects the full T_STATE_MANAGE row whose serial is the highest for this school, course,
    ''' year and SYORI_KBN '08'. Both dataSearch and dataInsert read SERIAL_NUMBER and STATUS from
    ''' its first row.
    ''' </summary>
    Private Function createSQL_JksStateGetKoufu() As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("    * ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("WHERE  ")
            ' When no row matches, the subquery gives 0 through IFNULL, and the outer query
            ' returns only rows whose serial is 0.
            sbSQL.AppendLine("  SERIAL_NUMBER = ( ")
            sbSQL.AppendLine("  SELECT ")
            sbSQL.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sbSQL.AppendLine("  FROM ")
            sbSQL.AppendLine("    T_STATE_MANAGE")
            sbSQL.AppendLine("  WHERE  ")
            sbSQL.AppendLine("        TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("    AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("    AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("    AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("    AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sbSQL.AppendLine("    AND SYORI_KBN   = '08' ")
            sbSQL.AppendLine(") ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns one row with MDFY_MAX, the highest MODIFY_TIMES for the same school, course, year
    ''' and SYORI_KBN as the state query, or 0 when there is none.
    ''' </summary>
    Private Function CreateSQL_ModifyMaxGet() As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("  AND COURSE  = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sbSQL.AppendLine("  AND SYORI_KBN = '08' ")
            sbSQL.AppendLine(") ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets STATUS to '3', records the imported CSV name, and stamps local time and user on the
    ''' state row identified by g_iSchoolSerialNo. That field must hold the serial from the last
    ''' search.
    ''' </summary>
    Private Function CreateSQL_UpdateSt() As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("UPDATE T_STATE_MANAGE ")
            sbSQL.AppendLine(" SET ")
            sbSQL.AppendLine("     STATUS                  = '3'")
            sbSQL.AppendLine("   , SHINSA_CSV_FILE_NAME    = '" & clsDBCommon.RpKg(g_strCsvFileName) & "'")
            sbSQL.AppendLine("   , UPDATE_DATE             =   datetime('now' , 'localtime') ")
            sbSQL.AppendLine("   , UPDATE_USER_ID          = '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ")
            sbSQL.AppendLine(" WHERE ")
            sbSQL.AppendLine("     TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine(" AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine(" AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' The serial is appended as a bare number. All other keys are quoted text.
            sbSQL.AppendLine(" AND SERIAL_NUMBER   = " & g_iSchoolSerialNo.ToString)

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Loads the applicants attached to the given school serial with APPLY_KUBUN '08' and
    ''' DELETE_FLG 0. These rows drive the per-applicant loop in dataInsert. The iDispMode parameter
    ''' does not affect the SQL.
    ''' </summary>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            '申請情報を抽出する
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_SHINSEIINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds one applicant row with STATUS '3' and APPLY_KUBUN '08'. SCHOOL_SERIAL_NUMBER comes
    ''' from g_iSchoolSerialNo, not from drRow. iSerialNo is the applicant's own serial, which
    ''' dataInsert deleted just before.
    ''' </summary>
    Private Function CreateSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , SERIAL_NUMBER ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_DAY ")
            sbSQL.AppendLine(" , APPLY_KUBUN ")
            sbSQL.AppendLine(" , START_YM ")
            sbSQL.AppendLine(" , STATUS ")
            sbSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , " & iSerialNo)
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,0 ")
            ' APPLY_DAY and START_YM are emitted without surrounding quotes, so
            ' funcCnvDateToDBDate must return a complete SQL literal.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(drRow("APPLY_DAY").ToString()))
            sbSQL.AppendLine(" , '08' ")
            ' START_YM is the start day of the processing year, formatted "yyyy/MM" before
            ' conversion, so only year and month are stored.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))
            sbSQL.AppendLine(" , '3' ")
            ' Links the applicant to the state row whose STATUS CreateSQL_UpdateSt set, keeping
            ' later searches by school serial able to find it.
            sbSQL.AppendLine(" ,  " & g_iSchoolSerialNo)
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString()) & "' ")

            sbSQL.AppendLine(" ) ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Deletes one applicant row by certification ID and serial, with no school or year condition.
    ''' dataInsert re-inserts the row right after.
    ''' </summary>
    Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & strCerId & "') ")
            sbSQL.AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")
            sbSQL.AppendLine("  ) ")
            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Loads individual grant rows for the school and year whose applicant belongs to the given
    ''' school serial. The join pairs APPLY_TIMES with the applicant's SERIAL_NUMBER, so there is
    ''' one grant row per applicant serial.
    ''' </summary>
    Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        Try
            '個人交付情報を抽出する
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sbSQL.AppendLine("    INNER JOIN ")
            sbSQL.AppendLine("      T_SHINSEIINFO")
            sbSQL.AppendLine("      ON ")
            sbSQL.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            ' This second join condition keeps grant rows from other applications of the same
            ' student out of the result.
            sbSQL.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same selection as the individual grant query, for the monthly totals table. School fields
    ''' are not filtered here, since the join to the school serial already narrows the rows.
    ''' </summary>
    Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
        Try
            '個人交付合計情報を抽出する
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            sbSQL.AppendLine("    INNER JOIN ")
            sbSQL.AppendLine("      T_SHINSEIINFO")
            sbSQL.AppendLine("      ON ")
            sbSQL.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes one individual grant row. iApplyTimes is the applicant's serial, as dataInsert passes
    ''' it. The column list and the value list are built in the same order and must stay in step: 13
    ''' fixed columns, 48 monthly columns, 5 sums and BIKOU, 67 in all.
    ''' </summary>
    Private Function CreateSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        Dim i As Integer
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            ' The loop emits four columns per month, 1 to 12. For example, i = 1 gives BASE_1,
            ' ADDA_1, ADDB_1, ADDC_1, then i = 2 gives BASE_2. The value loop below must repeat
            ' this order.
            For i = 1 To 12
                sbSQL.AppendLine(" , BASE_" & i.ToString)
                sbSQL.AppendLine(" , ADDA_" & i.ToString)
                sbSQL.AppendLine(" , ADDB_" & i.ToString)
                sbSQL.AppendLine(" , ADDC_" & i.ToString)
            Next
            sbSQL.AppendLine(" , DECIDE_BASE_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDA_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDB_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDC_SUM ")
            sbSQL.AppendLine(" , DECIDE_SUM ")

            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' The key and school fields are quoted with ToString only. Just APPLY_BUNSYO_NO and
            ' BIKOU go through RpKg.
            sbSQL.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString() & "' ")
            sbSQL.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString() & "' ")
            sbSQL.AppendLine(" , " & iApplyTimes)
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , '0' ")
            sbSQL.AppendLine(" , '" & dtRow("SCHOOL_SYU").ToString() & "' ")
            sbSQL.AppendLine(" , '" & dtRow("SCHOOL_ID").ToString() & "' ")
            sbSQL.AppendLine(" , '" & dtRow("COURSE").ToString() & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & dtRow("APPLY_KINGAKU").ToString() & "' ")
            ' funcCnvToDBData output is appended without quotes, so it must return a finished SQL
            ' literal for each monthly amount in the same column order as above.
            For i = 1 To 12
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("BASE_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & i.ToString)))
            Next
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))

            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU").ToString()) & "' ")

            sbSQL.AppendLine(" ) ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes the individual grant row for one applicant in the processing year. iApplyTimes is
    ''' the applicant's serial, matching the value CreateSQL_InsertKojinKoufuInfo writes back.
    ''' </summary>
    Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & strCerId & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sbSQL.AppendLine("  ) ")
            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes one monthly totals row. The list has 8 fixed columns, SUM_1 to SUM_12 and DECIDE_SUM,
    ''' 21 in all, with values in the same order. iApplyTimes is the applicant's serial, as with the
    ''' individual grant row.
    ''' </summary>
    Private Function CreateSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , SUM_1 ")
            sbSQL.AppendLine(" , SUM_2 ")
            sbSQL.AppendLine(" , SUM_3 ")
            sbSQL.AppendLine(" , SUM_4 ")
            sbSQL.AppendLine(" , SUM_5 ")
            sbSQL.AppendLine(" , SUM_6 ")
            sbSQL.AppendLine(" , SUM_7 ")
            sbSQL.AppendLine(" , SUM_8 ")
            sbSQL.AppendLine(" , SUM_9 ")
            sbSQL.AppendLine(" , SUM_10 ")
            sbSQL.AppendLine(" , SUM_11 ")
            sbSQL.AppendLine(" , SUM_12 ")
            sbSQL.AppendLine(" , DECIDE_SUM ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString() & "' ")
            sbSQL.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString() & "' ")
            sbSQL.AppendLine(" , " & iApplyTimes)
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , '0' ")
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))


            sbSQL.AppendLine(" ) ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Mirror of the individual grant delete for the totals table, keyed by certification ID,
    ''' processing year and the applicant's serial.
    ''' </summary>
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & strCerId & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sbSQL.AppendLine("  ) ")
            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Scans the whole T_KAKUTEIRECORD table, not only this school, so SEQ values stay unique
    ''' across schools in the same database file. An empty table gives 0, and the first new SEQ
    ''' becomes 1.
    ''' </summary>
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KAKUTEIRECORD")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds the highest APPLY_TIMES among confirmation records whose applicant belongs to the
    ''' given state serial of this school, course and year. dataSearch uses the result to pick the
    ''' matching T_KOUFUINFO and T_KANENDO_SIKYU_INFO rows.
    ''' </summary>
    Private Function createSQL_KakuteiRecordKoufuGet(ByVal pIntSchoolSerialNo As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT DISTINCT ")
            ' An aggregate without GROUP BY returns exactly one row even with no matches. IFNULL
            ' then turns the empty MAX into 0, and DISTINCT cannot remove that row.
            sbSQL.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 0 ) as APPLY_TIMES ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KAKUTEIRECORD ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("  T_SHINSEIINFO ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sbSQL.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("  T_STATE_MANAGE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine("WHERE")
            sbSQL.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sbSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Inserts one confirmation record. DECIDE_KUBUN and APPLY_KUBUN are both '08' and DECIDE_FLAG
    ''' is '1'. SERIAL_NUMBER holds the applicant's serial, while APPLY_TIMES holds the grant's
    ''' application count from T_KOUFUINFO, so the two can differ.
    ''' </summary>
    Private Function CreateSQL_InsertKakuteiRecord(ByVal iSeq As Integer, ByVal strCerId As String, ByVal iSerialNo As Integer, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KAKUTEIRECORD")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   SEQ ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , DECIDE_KUBUN ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , CERTIFICATION_ID ")
            sbSQL.AppendLine(" , SERIAL_NUMBER ")
            sbSQL.AppendLine(" , APPLY_KUBUN ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , DECIDE_FLAG ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' SEQ comes from the caller as MAX(SEQ) + 1 read in the same transaction. This builder
            ' does not check for duplicates.
            sbSQL.AppendLine("    " & iSeq)
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , 0 ")
            sbSQL.AppendLine(" , '08' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" , '" & strCerId & "' ")
            sbSQL.AppendLine(" ,  " & iSerialNo)
            sbSQL.AppendLine(" , '08' ")
            sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine(" ,  " & iApplyTimes)
            sbSQL.AppendLine(" , '1' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes the confirmation record for one applicant serial, also restricted to this school,
    ''' course and processing year.
    ''' </summary>
    Private Function createSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KAKUTEIRECORD")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & strCerId & "') ")
            sbSQL.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ")")
            sbSQL.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
            sbSQL.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
            sbSQL.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "') ")
            sbSQL.AppendLine(" ) ")
            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Selects the grant header for this school, course, year and application count. dataSearch
    ''' fills T_KOUFUINFO with it, and the import then uses row 0, adding a blank row when none
    ''' exists.
    ''' </summary>
    Private Function CreateSQL_SelectKoufuInfo(ByVal iApplyTimes As Integer) As String
        Try
            '交付情報を抽出する
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOUFUINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("    (T_KOUFUINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            sbSQL.AppendLine("    AND (T_KOUFUINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            sbSQL.AppendLine("    AND (T_KOUFUINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            sbSQL.AppendLine("    AND (T_KOUFUINFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            sbSQL.AppendLine("    AND (T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            sbSQL.AppendLine("    AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the grant header from row 0 of T_KOUFUINFO with STATUS '1'. The period columns come
    ''' from the processing year's start and end days rather than from the row, and DECIDE_DAY is
    ''' not among the columns written.
    ''' </summary>
    Private Function CreateSQL_InsertKoufuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            sbSQL.AppendLine(" , STATUS ")

            sbSQL.AppendLine(" , APPLY_DAY ")
            sbSQL.AppendLine(" , KIKAN_START ")
            sbSQL.AppendLine(" , KIKAN_END ")
            sbSQL.AppendLine(" , TARGET_STUDENT_CNT ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            sbSQL.AppendLine(" , DECIDE_KINGAKU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine(" ,  " & iApplyTimes)
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , 0 ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("APPLY_BUNSYO_NO")) & "' ")
            sbSQL.AppendLine(" , '1' ")

            ' Format turns the stored date into "yyyy/MM/dd" before conversion. A DBNull APPLY_DAY
            ' gives a non-date string, so the converted value depends on funcCnvDateToDBDate.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drData("APPLY_DAY"), "yyyy/MM/dd")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            sbSQL.AppendLine(" ) ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes every grant header for this school, course, year and application count. drData is
    ''' not read, since the key comes only from clsDefine and iApplyTimes.
    ''' </summary>
    Private Function createSQL_DeleteKoufuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Selects the previous-year payment row for this school, course, year and application count.
    ''' It feeds T_KANENDO_SIKYU_INFO, whose row 0 setDispData shows as the previous-year amount.
    ''' </summary>
    Private Function CreateSQL_SelectKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String
        Try
            '過年度支給情報を抽出する
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("    (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            sbSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            sbSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            sbSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            sbSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            sbSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the previous-year payment row from row 0 of T_KANENDO_SIKYU_INFO. Amounts that the
    ''' import could not parse stay as loaded, or DBNull, and reach funcCnvToDBData unchanged.
    ''' </summary>
    Private Function CreateSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            sbSQL.AppendLine(" , DECIDE_KINGAKU ")
            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine(" ,  " & iApplyTimes)
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , 0 ")
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString()) & "' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes the previous-year payment rows for this school, course, year and application count.
    ''' As with the grant header delete, drData is not used in the SQL.
    ''' </summary>
    Private Function createSQL_DeleteKanendoSikyuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
