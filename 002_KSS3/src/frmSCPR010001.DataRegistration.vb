' Writes the report data held in the form's dataset g_dstData into the school database, and
' removes it again on cancel. It also builds the SELECT statements that read the student rows
' back. DataInsert and DataCancel each open g_strSchoolFile, do all their work in one transaction,
' and write the CSV before committing. On any exception they roll back, delete that CSV file and
' rethrow. Both loop over the rows of T_JKSDAITYO_BASE in g_dstData and address each student's
' rows by CERTIFICATION_ID plus an application number taken from the maximum SERIAL_NUMBER in
' T_SHINSEIINFO. The two SQL builders choose their query by display mode, and every filter value
' comes from the shared clsDefine settings.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

#Region "定数定義"
#End Region

#Region "変数定義"

#End Region
    ''' <summary>
    ''' データ登録（更新）処理
    ''' </summary>
    ''' <param name="p_strMsg">出力メッセージ格納用変数</param>
    ''' <returns>処理結果</returns>
    ''' <remarks>排他エラーと同時にアプリケーションエラーが発生した場合に、アプリケーションエラーを優先</remarks>
    Private Function DataInsert(ByRef p_strMsg As String) As Integer

        ' Result code for the caller. 0 means registered, 2 means the user cancelled at the
        ' overwrite prompt, and 6 means a blocking application was found. The 2 and 6 cases return
        ' early, so this variable is set to 0 only after a successful commit.
        Dim lngRet As Integer = 1                                           '戻値

        '使用変数定義
        Dim blnNewEntry As Boolean
        ' Scratch table reused by each check query; it is cleared before every Fill so rows from
        ' the previous query do not add to the row count.
        Dim dtChk As DataTable
        ' Application number for the current student. It is one past the stored maximum for a new
        ' entry, or the stored maximum itself when overwriting.
        Dim iApplyTimes As Integer
        ' Next SEQ value for the row inserted by CreateSQL_InsertKakuteiRecord; it is recomputed
        ' for each student.
        Dim iNewSeq As Integer
        Dim strCertificationId As String
        Dim StateStatus As String
        Dim dtTmpTable As DataTable
        ' 0 means no existing record was found for this report. Otherwise it holds the
        ' SERIAL_NUMBER from the first row of that query.
        Dim intSerialNum As Integer                                         '登録しようとしたデータが未申請状態の管理台帳にすでに登録されている場合の調査結果

        ' The outer Try only guarantees the end-of-processing trace log; rollback and cleanup are
        ' handled by the inner Try.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]DataInsert：開始", Nothing)

            '共通DB接続クラスインスタンス化
            Using cls_DB As New clsDBCommon

                ' Everything from here to the commit runs on one connection and one transaction,
                ' so an early Return or an exception leaves the database unchanged.
                Try

                    ' New registration is the default. Only a confirmed overwrite of an existing
                    ' record with STATUS "1" turns this off.
                    blnNewEntry = True
                    dtChk = New DataTable

                    ' Cleared on every call, so after a return of 6 the list holds only the
                    ' certification IDs from the check that failed in this call.
                    g_alCertification.Clear()

                    '学校メインDBオープン
                    cls_DB.Open(g_strSchoolFile)

                    '-------------------------------
                    ' トランザクション開始
                    '-------------------------------
                    cls_DB.BeginTransaction()

                    ' Holds the single-row result of the max modify-number query.
                    Dim dtMaxModifyNo As New DataTable

                    ' Runs inside the transaction, before any insert, so the number derived from
                    ' it is in place before the insert statements are built.
                    cls_DB.Fill(CreateSQL_SelectStateManage_GetMaxModify(), dtMaxModifyNo)

                    ' Next modify number is the stored maximum plus one; a maximum of 4 gives
                    ' g_iModifyNo = 5. The code reads Rows(0), so the query must always return one
                    ' row.
                    g_iModifyNo = dtMaxModifyNo.Rows(0)("MDFY_MAX") + 1

                    '他に申請がある場合、終了
                    dtChk.Clear()
                    ' First blocking check. Any returned row stops registration: the rows become
                    ' both the message text and the ID list, the transaction is rolled back, and 6
                    ' is returned.
                    cls_DB.Fill(CreateSQL_SelectStateManage_CheckOtherApply, dtChk)
                    ' Only the row count matters here; the contents are passed on unchanged to the
                    ' message and ID-list helpers.
                    If (dtChk.Rows.Count > 0) Then

                        ' Message is written to the ByRef argument so the caller can display it
                        ' after the return.
                        p_strMsg = clsMsgCommon.getOtherApplyMessage(dtChk, True)
                        ' Replaces the cleared list with the IDs from the conflicting rows.
                        g_alCertification = clsCommon.getCertificationIdList(dtChk)

                        'ロールバック
                        cls_DB.Rollback()
                        'エラーメッセージ出力
                        Return 6
                    End If

                    '対象年度で申請がある場合、終了
                    dtChk.Clear()
                    ' Second blocking check, for the target year. It ends the same way as the
                    ' first check, so the caller sees code 6 whichever check matched.
                    cls_DB.Fill(CreateSQL_SelectStateManage_CheckTargetYear, dtChk)
                    If (dtChk.Rows.Count > 0) Then

                        ' Same message builder as the first check, called with the same True flag.
                        p_strMsg = clsMsgCommon.getOtherApplyMessage(dtChk, True)
                        ' Overwrites the list again; only one of the two checks can reach this
                        ' point, because the first one returns.
                        g_alCertification = clsCommon.getCertificationIdList(dtChk)

                        'ロールバック
                        cls_DB.Rollback()
                        'エラーメッセージ出力
                        Return 6
                    End If

                    '未申請データが存在するかの確認
                    dtChk.Clear()
                    ' Looks for an existing record of this report. Only the first row is read, so
                    ' any further rows have no effect on the decision below.
                    cls_DB.Fill(CreateSQL_SelectStateManage_GetJissekiHoukoku, dtChk)
                    If dtChk.Rows.Count > 0 Then
                        ' A SERIAL_NUMBER greater than 0 together with STATUS "1" is the only
                        ' combination that leads to the overwrite prompt.
                        intSerialNum = dtChk.Rows(0)("SERIAL_NUMBER")
                        ' STATUS is compared as the string "1", not as a number.
                        StateStatus = dtChk.Rows(0)("STATUS")
                    Else
                        ' No existing record: 0 and an empty status make the prompt condition
                        ' false, so a new entry is numbered.
                        intSerialNum = 0        '採番用）枝番
                        ' Empty status can never equal "1".
                        StateStatus = ""
                    End If

                    '未申請データが存在する場合、利用者に確認
                    If intSerialNum > 0 AndAlso StateStatus = "1" Then

                        ' Cancel is the default button, so pressing Enter keeps the existing data.
                        ' Cancel rolls back and returns 2; OK switches to overwrite mode.
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                                                                MessageBoxIcon.Question, _
                                                                MessageBoxButtons.OKCancel, _
                                                                MessageBoxDefaultButton.Button2) _
                        = Windows.Forms.DialogResult.Cancel Then
                            'ロールバック
                            cls_DB.Rollback()
                            'Cancelの場合、処理終了
                            Return 2
                        Else
                            ' Overwrite mode reuses the existing numbering. It deletes the current
                            ' rows at those numbers instead of allocating new ones.
                            blnNewEntry = False
                        End If

                    End If


                    ' New entry: the next management serial is the table maximum plus one, so 12
                    ' becomes 13. Overwrite: the old management row is deleted, and
                    ' g_iSchoolSerialNo keeps its current value for the re-insert and the report
                    ' parameter.
                    If blnNewEntry = True Then
                        '新規登録の場合

                        '台帳管理マスタ採番
                        dtChk.Clear()
                        ' Read inside the transaction, just before CreateSQL_InsertStateManage
                        ' runs, so the derived serial is the one written.
                        cls_DB.Fill(Me.CreateSQL_SelectStateManage_GetMaxSerialNo, dtChk)
                        ' Assigned to the form-level field, which is later copied into
                        ' g_arReportsParam at index 4.
                        g_iSchoolSerialNo = dtChk.Rows(0)("SERIAL_NUMBER") + 1

                    Else
                        '上書き保存の場合

                        '台帳管理マスタ削除
                        cls_DB.Execute(CreateSQL_DeleteStateManage())

                    End If


                    '実績状況情報削除
                    cls_DB.Execute(CreateSQL_DeleteJissekiInfo())
                    '基金補助金積み残し削除
                    cls_DB.Execute(CreateSQL_DeleteKanendoSikyuInfo())

                    '台帳管理マスタインサート
                    cls_DB.Execute(CreateSQL_InsertStateManage())

                    '-------------------------------
                    '生徒毎処理
                    '-------------------------------
                    For Each dtRowStudent As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                        ' Key used for every per-student query, delete and dataset lookup in this
                        ' pass.
                        strCertificationId = dtRowStudent.Item("CERTIFICATION_ID")

                        ' A new table on each pass, so the Rows(0) read below comes from this
                        ' student's query only.
                        dtTmpTable = New DataTable

                        'シリアル番号最大値の取得
                        cls_DB.Fill(CreateSQL_SelectShinseiInfo_GetMaxSerialNo(strCertificationId), dtTmpTable)
                        ' Current highest application number for this student. With a stored
                        ' maximum of 3, a new entry writes number 4, while an overwrite deletes
                        ' and rewrites number 3.
                        iApplyTimes = dtTmpTable.Rows(0)("SERIAL_NUMBER")

                        ' The branch taken here matches the blnNewEntry decision made for the
                        ' management row above.
                        If blnNewEntry = True Then
                            ' Increment happens before any insert, so every table below receives
                            ' the same new number for this student.
                            iApplyTimes = iApplyTimes + 1
                        Else
                            ' The four deletes run before the inserts so that rows at the reused
                            ' number do not remain alongside the new ones.
                            cls_DB.Execute(Me.CreateSQL_DeleteShinseiInfo(strCertificationId, iApplyTimes))
                            ' Same certification ID and application number as the delete above.
                            cls_DB.Execute(Me.CreateSQL_DeleteKojinKoufuInfo(strCertificationId, iApplyTimes))
                            ' Same certification ID and application number as the delete above.
                            cls_DB.Execute(Me.CreateSQL_DeleteKojinKoufuGokeiInfo(strCertificationId, iApplyTimes))
                            ' Same certification ID and application number as the delete above.
                            cls_DB.Execute(Me.CreateSQL_DeleteKakuteiRecord(strCertificationId, iApplyTimes))
                        End If

                        ' Set from the dataset or from CreateShinseiInfoTable; only element 0 is
                        ' used for the insert.
                        Dim WorkRow() As DataRow

                        ' The dataset row is preferred when T_SHINSEIINFO already holds one for
                        ' this student; otherwise one is built from the ID and application number.
                        If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                            ' Filter string compares CERTIFICATION_ID as text.
                            WorkRow = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")

                            ' A non-empty table can still lack this student, so the fallback is
                            ' applied here too.
                            If WorkRow.Length = 0 Then
                                ' Fallback rows are built with the application number already
                                ' decided above.
                                WorkRow = Me.CreateShinseiInfoTable(strCertificationId, iApplyTimes)
                            End If
                        Else
                            ' Empty table: every student gets a generated row.
                            WorkRow = Me.CreateShinseiInfoTable(strCertificationId, iApplyTimes)
                        End If

                        ' Application number is passed separately, so the value written follows
                        ' this call's numbering, not whatever the dataset row carried.
                        cls_DB.Execute(CreateSQL_InsertShinseiInfo(WorkRow(0), iApplyTimes))


                        '個人項目登録（個人項目データは呼び出し元で作成されており、DataSetに格納されているため、申請情報を再取得することはない）
                        Dim rowKojinKoufuInfo() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                        ' Only the first matching dataset row is inserted. If T_KOJINKOUFUINFO in
                        ' the dataset has no row for this ID, indexing (0) throws, and the catch
                        ' below rolls back the whole registration.
                        cls_DB.Execute(Me.CreateSQL_InsertKojinKoufuInfo(rowKojinKoufuInfo(0), iApplyTimes))

                        '個人項目合計データ登録（個人項目合計データは呼び出し元で作成されており、DataSetに格納されているため、申請情報を再取得することはない）
                        Dim rowKojinKoufuGokeiInfo() As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                        ' Same rule as the insert above: exactly the first matching row is used,
                        ' and a missing row aborts and rolls back everything.
                        cls_DB.Execute(Me.CreateSQL_InsertKojinKoufuGokeiInfo(rowKojinKoufuGokeiInfo(0), iApplyTimes))

                        ' New table on each pass, so Rows(0) is this pass's maximum.
                        Dim dtTmpKakuteiRecord As New DataTable
                        ' Queried again on each pass, not once before the loop, so the maximum is
                        ' taken after the previous student's insert in this transaction.
                        cls_DB.Fill(CreateSQL_SelectKakuteiRecord_GetMaxSeq(), dtTmpKakuteiRecord)
                        ' With SEQ_MAX 40, this student's row gets 41, and the next student's
                        ' query then starts from that row.
                        iNewSeq = dtTmpKakuteiRecord.Rows(0)("SEQ_MAX") + 1

                        ' Written last for each student, keyed by the new SEQ, the certification
                        ' ID and the same application number as the other three inserts.
                        cls_DB.Execute(Me.CreateSQL_InsertKakuteiRecord(iNewSeq, strCertificationId, iApplyTimes))

                    Next

                    '実績情報登録
                    cls_DB.Execute(CreateSQL_InsertJissekiInfo(g_dstData.Tables("T_JISSEIKIINFO").Rows(0)))

                    '基金／補助金積み残し登録
                    cls_DB.Execute(CreateSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)))

                    '表示モード変更（データ登録済）
                    g_iDispMode = enDispMode.eDecide

                    '作成した台帳管理マスタのシリアルを帳票パラメータに割り当てる
                    g_arReportsParam.Item(4) = g_iSchoolSerialNo

                    '画面項目クリア
                    Call ClearDispData()

                    'チェック状態初期化
                    Call g_dstData.AcceptChanges()

                    'データ検索
                    Call DataSearch(cls_DB, g_dstData, g_iDispMode)

                    'CSV出力
                    Call CsvFileOut(enDispMode.eDecide)


                    'クリア処理
                    Call WorkDataDelete(cls_DB)

                    ' トランザクション終了
                    cls_DB.Commit()

                    '登録完了メッセージ
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), _
                                                        MessageBoxIcon.Information, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)

                    ' Reached only after the totals and carry-over rows are inserted, the display
                    ' is reloaded, the CSV is written, the work data is cleared, the commit is
                    ' done and the completion message is shown.
                    lngRet = 0

                Catch ex As Exception

                    ' ロールバック
                    cls_DB.Rollback()

                    'CSVファイル削除
                    Call clsCsvCommon.DeleteFile(g_strCsvFullFileName)

                    ' The CSV written by CsvFileOut is deleted so no file remains for data that
                    ' was rolled back; the exception then goes to the caller.
                    Throw ex

                Finally

                    'DBクローズ
                    cls_DB.Close()

                End Try

            End Using

            ' Only reached after the inner block completes without returning or throwing, so the
            ' value here is 0.
            Return lngRet

        Catch ex As Exception
            'キャッチした例外をスロー
            Throw ex
        Finally
            ' Runs on every exit, including the early returns of 2 and 6 and rethrown exceptions,
            ' so each start log has a matching end log.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]DataInsert：終了", Nothing)
        End Try


    End Function
    ''' <summary>
    ''' キャンセル処理
    ''' </summary>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Private Function DataCancel() As Integer

        ' Set to 0 only after commit; any failure rethrows instead of returning 1.
        Dim lngRet As Integer = 1                                           '戻値

        ' Key for the per-student deletes.
        Dim strCertificationId As String
        ' Recreated per student to hold the max-serial result.
        Dim dtTmpTable As DataTable
        ' Latest application number per student, the only number whose rows are deleted.
        Dim iApplyTimes As Integer

        ' Outer Try exists only for the end trace log.
        Try

            ' Unlike DataInsert, this method makes no blocking-application check and asks for no
            ' confirmation before deleting.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]DataCancel：開始", Nothing)

            '共通DB接続クラスインスタンス化
            Using cls_DB As New clsDBCommon()

                ' All deletes share one transaction; any failure restores every table.
                Try

                    '学校メインDBオープン
                    cls_DB.Open(g_strSchoolFile)

                    '-------------------------------
                    ' トランザクション開始
                    '-------------------------------
                    cls_DB.BeginTransaction()

                    '台帳管理マスタ削除
                    cls_DB.Execute(CreateSQL_DeleteStateManage())

                    '実績状況削除
                    cls_DB.Execute(CreateSQL_DeleteJissekiInfo)

                    '基金／補助金積み残し削除
                    cls_DB.Execute(CreateSQL_DeleteKanendoSikyuInfo)

                    '-------------------------------
                    '生徒毎処理
                    '-------------------------------
                    For Each dtRowStudent As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                        ' Same student list as DataInsert, taken from the dataset and not
                        ' re-queried.
                        strCertificationId = dtRowStudent.Item("CERTIFICATION_ID")

                        ' Fresh table per student so Rows(0) is this student's result.
                        dtTmpTable = New DataTable

                        'シリアル番号最大値の取得
                        cls_DB.Fill(CreateSQL_SelectShinseiInfo_GetMaxSerialNo(strCertificationId), dtTmpTable)
                        ' No adjustment to the number: the rows at the current maximum are
                        ' removed. With a maximum of 4, only the number-4 rows in the four tables
                        ' go, and earlier applications stay.
                        iApplyTimes = dtTmpTable.Rows(0)("SERIAL_NUMBER")

                        ' Same four tables and keys that DataInsert clears when overwriting.
                        cls_DB.Execute(Me.CreateSQL_DeleteShinseiInfo(strCertificationId, iApplyTimes))
                        ' Same certification ID and application number as the delete above.
                        cls_DB.Execute(Me.CreateSQL_DeleteKojinKoufuInfo(strCertificationId, iApplyTimes))
                        ' Same certification ID and application number as the delete above.
                        cls_DB.Execute(Me.CreateSQL_DeleteKojinKoufuGokeiInfo(strCertificationId, iApplyTimes))
                        ' Same certification ID and application number as the delete above.
                        cls_DB.Execute(Me.CreateSQL_DeleteKakuteiRecord(strCertificationId, iApplyTimes))

                    Next

                    'メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_027", "", "", ""), _
                                                        MessageBoxIcon.Information, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)


                    '画面クリア
                    g_iDispMode = enDispMode.eCancel

                    ' Runs after the message and after the mode change to eCancel, so the CSV
                    ' written next is produced in cancel mode.
                    Call ClearDispData()

                    'CSV出力
                    Call CsvFileOut(g_iDispMode)

                    ' トランザクション終了
                    cls_DB.Commit()

                    ' The CSV is written before the commit; if the commit fails, the catch deletes
                    ' that file.
                    lngRet = 0

                Catch ex As Exception
                    'ロールバック
                    cls_DB.Rollback()

                    ''CSVファイル削除
                    Call clsCsvCommon.DeleteFile(g_strCsvFullFileName)

                    ' Rethrown after rollback and file deletion, so the caller never receives a
                    ' partial cancel.
                    Throw ex

                Finally

                    ' DBクローズ
                    cls_DB.Close()

                End Try

            End Using

            ' Only reached on success, so the value here is 0.
            Return lngRet

        Catch ex As Exception
            'キャッチした例外をスロー
            Throw ex
        Finally
            ' Logged on every exit path.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]DataCancel：終了", Nothing)
        End Try

    End Function


    ''' <summary>
    ''' 自立活動教師<T_JKSDAITYO_BASE>Select文作成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <param name="iSchoolSerialNo">台帳管理マスタSERIAL_NUMBER</param>
    ''' <returns>Select文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, _
                                                        ByVal iSchoolSerialNo As Integer) As String
        ' Wrapper only rethrows; string building itself has no failure path that depends on input.
        Try
            ' Stays empty unless the mode is one of the three handled, so any other mode returns
            ' an empty string.
            Dim sb As New StringBuilder

            ' eSearch mode reads students straight from T_JKSDAITYO_BASE and T_JKSDAITYO_STATE
            ' without any application rows. A student qualifies when at least one of the twelve
            ' JUKYU_STATE columns for the current year holds one of the four listed codes.
            If iDispMode = enDispMode.eSearch Then
                'データない時

                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_BASE.* ")
                ' ROWID of the base row is exposed as ROW_ID; the state query below exposes the
                ' same base ROWID, so rows from the two queries share a key for the same student.
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("        T_JKSDAITYO_BASE")
                sb.AppendLine("      INNER JOIN ")
                sb.AppendLine("        T_JKSDAITYO_STATE")
                sb.AppendLine("      ON ")
                sb.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                ' School type, school and course all come from clsDefine and are compared as
                ' quoted text.
                sb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                ' Year value is quoted, so the column is compared as a string.
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' The twelve JUKYU_STATE conditions are joined with OR and wrapped in one
                ' parenthesis, so the school and year conditions apply to every branch.
                sb.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sb.AppendLine("      '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22'))) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                ' Ordered by CERTIFICATION_ID, the same key both builders sort by.
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
        
            ElseIf iDispMode = enDispMode.eDecide OrElse _
                iDispMode = enDispMode.eDisp Then
                'データ有、更新可、更新不可

                sb.AppendLine("SELECT ")
                ' eDecide and eDisp read registered data: base rows joined to their application,
                ' personal rows and the management row, limited to the management serial passed
                ' in.
                sb.AppendLine("  T_JKSDAITYO_BASE.* ")
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("        ( ")
                sb.AppendLine("          T_JKSDAITYO_BASE")
                sb.AppendLine("            INNER JOIN ")
                sb.AppendLine("              T_SHINSEIINFO")
                sb.AppendLine("            ON ")
                sb.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sb.AppendLine("        ) ")
                sb.AppendLine("        INNER JOIN ")
                sb.AppendLine("          T_KOJINKOUFUINFO ")
                sb.AppendLine("        ON ")
                sb.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("    INNER JOIN ")
                sb.AppendLine("        T_STATE_MANAGE")
                sb.AppendLine("      ON ")
                ' Joining on SCHOOL_SERIAL_NUMBER ties each application row to the management row
                ' whose SERIAL_NUMBER DataInsert allocated or kept.
                sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                ' Management row must match the prefecture, school type, school, course and year
                ' from clsDefine.
                sb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' Pairs each application row with the personal row of the same number, matching
                ' how DataInsert writes both with iApplyTimes.
                sb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only application rows with APPLY_KUBUN '10' are returned.
                sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' Limits the result to one registration; the serial is converted to text and
                ' quoted.
                sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' Any mode other than eSearch, eDecide or eDisp yields an empty string.
            Return sb.ToString()

        Catch ex As Exception
            ' Rethrows to the caller.
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' 自立活動教師<T_JKSDAITYO_STATE>Select文作成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <param name="iSchoolSerialNo">台帳管理マスタのSERIAL_NUMBER</param>
    ''' <returns>Select文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State(ByVal iDispMode As Integer, _
                                                         ByVal iSchoolSerialNo As Integer) As String
        ' Wrapper only rethrows.
        Try
            ' Empty for unhandled modes, as in the base builder.
            Dim sb As New StringBuilder

            ' eSearch uses the same school, year and twelve-column filter as the base query, so
            ' both result sets describe the same students in CERTIFICATION_ID order.
            If iDispMode = enDispMode.eSearch Then

                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_STATE.* ")
                ' Base ROWID, not the state row's, so these rows can be matched to the base
                ' query's ROW_ID.
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("        T_JKSDAITYO_BASE")
                sb.AppendLine("  ) ")
                ' State rows are attached to each base row by CERTIFICATION_ID.
                sb.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                sb.AppendLine("    ON ")
                sb.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                sb.AppendLine(" ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                ' School filters are applied to the base table, as in the base query.
                sb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                ' Year filter on the state table.
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Same four codes tested across all twelve JUKYU_STATE columns.
                sb.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sb.AppendLine("      '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22'))) ")
                ' Year condition repeated; it matches the one above.
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                ' Same ordering as the base query.
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
        
            ElseIf iDispMode = enDispMode.eDecide OrElse _
                iDispMode = enDispMode.eDisp Then

                ' Registered-data variant: same application, personal and management joins as the
                ' base query, with state rows attached for display.
                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_STATE.* ")
                ' Same ROW_ID source as the eSearch branch.
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("      ( ")
                sb.AppendLine("        T_JKSDAITYO_BASE")
                sb.AppendLine("          INNER JOIN ")
                sb.AppendLine("            T_SHINSEIINFO")
                sb.AppendLine("          ON ")
                sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sb.AppendLine("      ) ")
                sb.AppendLine("      INNER JOIN ")
                sb.AppendLine("        T_KOJINKOUFUINFO ")
                sb.AppendLine("      ON ")
                sb.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("    INNER JOIN ")
                sb.AppendLine("      T_STATE_MANAGE")
                sb.AppendLine("    ON ")
                ' Same management-serial join as the base query.
                sb.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sb.AppendLine("  ) ")
                ' State rows are attached after the management join, by CERTIFICATION_ID.
                sb.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                sb.AppendLine("    ON ")
                sb.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                sb.AppendLine(" ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                ' Management filters are identical to the base query's registered-data branch.
                sb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Same number pairing of application and personal rows.
                sb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Same APPLY_KUBUN restriction as the base query.
                sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' Same single-registration restriction by serial.
                sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' State rows are additionally limited to the current year.
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR      = '" & clsDefine._intShoriNendo & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                ' Sorted like every other builder here.
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
    
            End If

            ' Empty string for unhandled modes.
            Return sb.ToString()

        Catch ex As Exception
            ' Rethrows to the caller.
            Throw ex
        End Try
    End Function
End Class
