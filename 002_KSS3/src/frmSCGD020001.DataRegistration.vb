' Registers, cancels and reloads a school's change application as one database transaction, and
' writes a CSV file for each outcome. dataInsert checks the school's current application state,
' then either allocates new serial numbers or deletes the rows it is about to replace. It then
' writes one set of rows per certificate held in g_dstData. dataCancel deletes the same family of
' rows. Both rely on shared form state (g_iSchoolSerialNo, g_iModifyNo, g_iDispMode, g_dstData)
' and follow the same order: database work, then CSV output, then commit. On any exception the
' transaction is rolled back and the CSV file is deleted, so a file is never left behind for a
' database state that was not committed.
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports GrapeCity.ActiveReports

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' データ登録処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function dataInsert(ByRef p_strMsg As String) As Integer
        ' Result codes: 0 registered, 2 the user cancelled the overwrite prompt, 4 no grant
        ' application exists, 5 the latest grant application has status "1", 6 some certificate is
        ' in another application or target-year state. Exceptions are rethrown to the caller.
        dataInsert = 1
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]dataInsert：開始")

            Using clsDBC As New clsDBCommon
                Try
                    Dim p_isNewInsert As Boolean = True
                    '申請状況チェック
                    Dim dtSinsei As New DataTable
                    ' The list is cleared first, so after a return of 6 it holds only the
                    ' certificate IDs that blocked this attempt.
                    g_alCertification.Clear()
                    'ＤＢをオープン
                    clsDBC.Open(g_strSchoolFile)
                    ' Every read and write below runs inside this transaction, so each early
                    ' return must roll back before leaving.
                    clsDBC.BeginTransaction()
                    Dim dtKoufuMax As New DataTable
                    clsDBC.Fill(createSQL_KoufuInfoMaxApplyTimesGet, dtKoufuMax)
                    ' iKoufu is the current highest apply-times value. A new registration
                    ' increments it, while an overwrite reuses it to find the rows to delete. For
                    ' example, TIMES_MAX 2 gives 3 for a new insert and stays 2 for an overwrite.
                    Dim iKoufu As Integer = CInt(dtKoufuMax.Rows(0)("TIMES_MAX"))
                    '他の申請状態が中の人かどうかのチェックSQL
                    dtSinsei.Clear()
                    ' Any returned row means a certificate is tied up in another application. Its
                    ' rows feed both the message and the ID list handed back to the caller.
                    clsDBC.Fill(createSQL_JksStateCheckOtherApply, dtSinsei)
                    If dtSinsei.Rows.Count > 0 Then
                        p_strMsg = clsMsgCommon.getOtherApplyMessage(dtSinsei)
                        g_alCertification = clsCommon.getCertificationIdList(dtSinsei)
                        clsDBC.Rollback()
                        Return 6
                    End If


                    '申請状況チェック(助成対象選定の状況を追加)
                    dtSinsei.Clear()
                    ' A second blocking check, on target-year selection state, handled the same
                    ' way as the one above.
                    clsDBC.Fill(createSQL_JksStateCheckTargetYear, dtSinsei)
                    If dtSinsei.Rows.Count > 0 Then
                        p_strMsg = clsMsgCommon.getOtherApplyMessage(dtSinsei)
                        g_alCertification = clsCommon.getCertificationIdList(dtSinsei)
                        'トランザクション終了
                        clsDBC.Rollback()
                        Return 6
                    End If

                    Dim iKouSerialNum As Integer
                    Dim strKouState As String

                    '学校状況管理より最新の交付申請のシリアル番号と状況を取得
                    dtSinsei.Clear()
                    ' When no row comes back, serial 0 and an empty status are used, and the check
                    ' below turns that into result 4.
                    clsDBC.Fill(createSQL_JksStateGetKoufu(), dtSinsei)

                    If dtSinsei.Rows.Count > 0 Then
                        iKouSerialNum = CInt(dtSinsei.Rows(0)("SERIAL_NUMBER"))
                        strKouState = CStr(dtSinsei.Rows(0)("STATUS"))
                    Else
                        iKouSerialNum = 0
                        strKouState = ""
                    End If

                    If iKouSerialNum = 0 Then '交付申請データ無し
                        clsDBC.Rollback()
                        Return 4
                    End If

                    ' An approved grant application cannot move into a change application, so this
                    ' returns 5 without writing anything.
                    If strKouState = "1" Then '承認済
                        '変更申請に移れない
                        clsDBC.Rollback()
                        Return 5
                    End If

                    '学校状況管理より最新の変更申請のシリアル番号と状況を取得
                    dtSinsei.Clear()
                    ' The same two variables are reused here for the latest change application,
                    ' replacing the grant values checked above.
                    clsDBC.Fill(createSQL_StateGetHenkouKoufu(), dtSinsei)

                    If dtSinsei.Rows.Count > 0 Then
                        iKouSerialNum = CInt(dtSinsei.Rows(0)("SERIAL_NUMBER"))
                        strKouState = CStr(dtSinsei.Rows(0)("STATUS"))
                    Else
                        iKouSerialNum = 0
                        strKouState = ""
                    End If

                    ' Only an existing change application with status "1" leads to the prompt. OK
                    ' switches to the overwrite path and Cancel returns 2. With no change row, or
                    ' any other status, the code takes the new-insert path.
                    If iKouSerialNum > 0 AndAlso strKouState = "1" Then '承認済
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015"), _
                                                                 MessageBoxIcon.Question, _
                                                                 MessageBoxButtons.OKCancel, _
                                                                 MessageBoxDefaultButton.Button2) _
                            = DialogResult.Cancel Then
                            clsDBC.Rollback()
                            Return 2
                        Else
                            p_isNewInsert = False
                        End If
                    End If

                    ' The new path allocates fresh numbers. The overwrite path keeps
                    ' g_iSchoolSerialNo from the current screen and deletes the state, grant and
                    ' past-year payment rows before they are inserted again below.
                    If p_isNewInsert = True Then
                        '新規修正登録
                        '学校状況のシリアル番号の最大値を取得
                        dtSinsei.Clear()
                        clsDBC.Fill(createSQL_JksStateMaxGet, dtSinsei)
                        ' Next school serial is the current maximum plus one; for example, maximum
                        ' 7 gives 8. This value is also used later for the report parameter and
                        ' for the reload.
                        g_iSchoolSerialNo = CInt(dtSinsei.Rows(0)("SERIAL_NUMBER") + 1)
                        iKoufu += 1
                        g_iModifyNo = 1
                    Else
                        'すでに変更申請あり。
                        Dim dtModify As New DataTable
                        ' On overwrite the modify number moves on from the stored maximum; for
                        ' example, MDFY_MAX 2 gives 3. A new insert always starts at 1.
                        clsDBC.Fill(createSQL_ModifyMaxGet(CStr(g_iSchoolSerialNo)), dtModify)
                        g_iModifyNo = CInt(dtModify.Rows(0)("MDFY_MAX") + 1)
                        ' These deletes use the unincremented iKoufu, so they hit the rows for the
                        ' current apply-times value, which the inserts after the loop write again.
                        clsDBC.Execute(createSQL_DeleteSt())
                        clsDBC.Execute(createSQL_DeleteKoufuInfo(iKoufu))
                        clsDBC.Execute(createSQL_DeleteKanendoSikyuInfo(iKoufu))
                    End If

                    'T_STATE_MANAGE,T_KOUFUINFO,T_KANENDO_SIKYU_INFOの登録
                    clsDBC.Execute(createSQL_InsertSt())

                    ' One pass per certificate row held on the form. Each pass writes the
                    ' application, personal grant, personal total and confirmed-record rows for
                    ' that certificate.
                    For Each row1 As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                        '新規修正区分の取得
                        Dim p_strCerKbn As String = CStr(row1.Item("CERTIFICATION_ID"))
                        Dim iSinseiNum As Integer
                        Dim dtSinseiMax As DataTable
                        '修正の場合の申請情報のシリアルを取得する。（delete用）
                        dtSinseiMax = New DataTable
                        ' The latest application serial for this certificate. A new insert writes
                        ' at serial+1, while an overwrite deletes and rewrites at the same serial.
                        clsDBC.Fill(createSQL_ShinseiInfoMaxGet(p_strCerKbn), dtSinseiMax)
                        iSinseiNum = CInt(dtSinseiMax.Rows(0)("SERIAL_NUMBER"))
                        If p_isNewInsert = True Then '新規の場合
                            '申請情報のシリアルをカウントアップする。（インサート用）
                            iSinseiNum = iSinseiNum + 1
                        Else
                            'すでに申請情報が有る場合はその情報を削除する。
                            clsDBC.Execute(createSQL_DeleteShinseiInfo(p_strCerKbn, iSinseiNum))
                            clsDBC.Execute(createSQL_DeleteKojinKoufuInfo(p_strCerKbn, iSinseiNum))
                            clsDBC.Execute(createSQL_DeleteKojinKoufuGokeiInfo(p_strCerKbn, iSinseiNum))
                            '確定レコード情報関連テーブル削除
                            clsDBC.Execute(createSQL_DeleteKakuteiRecord(p_strCerKbn, iSinseiNum))
                        End If
                        'T_SHINSEIINFO登録、修正処理
                        '新規の場合、T_SHINSEIINFO情報を設定する
                        Dim drShinseiInfos As DataRow()
                        ' Form data is preferred when the form holds an application row for this
                        ' certificate. A row is built with createShinseiInfoTable only when none
                        ' exists. Only the first matching row is inserted.
                        If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                            drShinseiInfos = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & p_strCerKbn & "'")
                            If drShinseiInfos.Length = 0 Then
                                drShinseiInfos = createShinseiInfoTable(p_strCerKbn, iSinseiNum)
                            End If
                        Else
                            '新規の場合のみ作成する。
                            drShinseiInfos = createShinseiInfoTable(p_strCerKbn, iSinseiNum)
                        End If
                        clsDBC.Execute(createSQL_InsertShinseiInfo(drShinseiInfos(0), iSinseiNum))
                        'T_KOJINKOUFUINFO登録、修正処理
                        Dim drKjnInfos As DataRow()
                        ' Assumes the form holds at least one personal grant row for each
                        ' certificate. If none exists, indexing (0) throws, and the catch below
                        ' rolls back the whole registration.
                        drKjnInfos = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & p_strCerKbn & "'")
                        clsDBC.Execute(createSQL_InsertKojinKoufuInfo(drKjnInfos(0), iSinseiNum))


                        'T_KOJINKOUFUGOKEIINFO登録、修正処理
                        Dim drKjnSikyuInfos As DataRow()
                        Dim iKjnSeq As Integer
                        Dim dtKjnSeq As DataTable

                        ' Same first-row rule as above, applied to the personal total table.
                        drKjnSikyuInfos = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & p_strCerKbn & "'")
                        clsDBC.Execute(createSQL_InsertKojinKoufuGokeiInfo(drKjnSikyuInfos(0), iSinseiNum))

                        '確定レコード情報登録、修正処理
                        dtKjnSeq = New DataTable
                        ' The maximum sequence is read on every pass, so each certificate's
                        ' confirmed record gets the next number after the rows already inserted in
                        ' this transaction. For example, SEQ_MAX 10 gives 11, then 12 on the next
                        ' pass.
                        clsDBC.Fill(createSQL_KakuteiRecordMaxSeqGet(), dtKjnSeq)
                        iKjnSeq = CInt(dtKjnSeq.Rows(0)("SEQ_MAX") + 1)
                        clsDBC.Execute(createSQL_InsertKakuteiRecord(iKjnSeq, p_strCerKbn, iSinseiNum, iKoufu))
                    Next

                    'T_KOUFUINFO登録、修正処理
                    clsDBC.Execute(createSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iKoufu))

                    'T_KANENDO_SIKYU_INFO登録、修正処理
                    clsDBC.Execute(createSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iKoufu))

                    ' The grant and past-year payment rows are written once per registration, from
                    ' the first row of each form table and with the final iKoufu. After that the
                    ' screen switches to the decided mode.
                    g_iDispMode = enDispMode.eDecide
                    ' Index 4 of the report parameters receives the school serial that was just
                    ' written, whether it is new or reused.
                    g_arReportsParam(4) = g_iSchoolSerialNo


                    ' The display is cleared and pending changes are accepted before the reload,
                    ' so dataSearch fills g_dstData from the database rather than from the form's
                    ' edits.
                    clearDispData()
                    g_dstData.AcceptChanges()

                    ' The reload is given the same open clsDBC while the transaction is still
                    ' uncommitted.
                    Me.dataSearch(clsDBC, g_dstData, g_iDispMode)
                    ' The CSV is written before the commit. If writing it fails, the catch rolls
                    ' back the database and removes the file.
                    csvFileOut(enDispMode.eDecide)

                    '20140219 ダブルインタラプト対策追加
                    Call workDataDelete(clsDBC)


                    'コミット
                    clsDBC.Commit()
                    ' The message is shown only after the CSV and the commit have succeeded.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009"), _
                                                                             MessageBoxIcon.Information, _
                                                                             MessageBoxButtons.OK, _
                                                                             MessageBoxDefaultButton.Button1) 'MSG_009:登録しました。
                    ' The Finally block still closes the connection after this return.
                    Return 0

                Catch ex As Exception
                    'ロールバック
                    clsDBC.Rollback()
                    'CSVファイル削除
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)
                    ' Rollback and file deletion run for any failure, including those from the CSV
                    ' output, workDataDelete or the commit itself.
                    Throw ex
                Finally
                    'ＤＢクロ－ズ
                    clsDBC.Close()
                End Try
            End Using

        Catch ex As Exception
            ' The trace log in Finally records the end of the method on every path, including
            ' early returns and exceptions.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]dataInsert：終了")
        End Try

    End Function

    ''' <summary>
    ''' Returns False and shows MSG_020 when clsCommon.CheckSetValue rejects the text in
    ''' txtCBunSyoNo. Otherwise it returns True.
    ''' </summary>
    Private Function chkDispData() As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]chkDispData：開始")
            If clsCommon.CheckSetValue(txtCBunSyoNo.Text) = False Then
                '再登録者をチェック
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020"), MessageBoxIcon.Exclamation)
                Return False
            End If

            Return True

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]chkDispData：終了")
        End Try

    End Function

    ''' <summary>
    ''' 変更種類欄の表示コントロールに入力する値を取得する。
    ''' </summary>
    ''' <returns>変更種類欄の表示コントロールに入力する値</returns>
    ''' <remarks>現在表示されているレコードからT_STATE_MANAGEを参照し、変更種類を決定する。</remarks>
    Private Function GetModifyKbnStr() As String

        ' Reads without a transaction because it only decides which label to display.
        Dim strModifyKbnStr As String = String.Empty

        ''SQL実行処理
        Using clsDBC As New clsDBCommon
            Try
                'ＤＢをオープン
                clsDBC.Open(g_strSchoolFile)

                Dim dstSchoolStatus As New DataTable

                '学校状況管理より変更申請データの状態を取得
                clsDBC.Fill(createSQL_StateGetHenkouKoufu(), dstSchoolStatus)

                ' A missing change-application row is treated as status "3", so a school with no
                ' change application shows "新規".
                Dim strKouState As String = "3"
                If dstSchoolStatus.Rows.Count > 0 Then
                    strKouState = CStr(dstSchoolStatus.Rows(0)("STATUS"))
                End If

                ' Every status other than "3" maps to "修正"; for example, "1" and "2" both give
                ' "修正".
                If strKouState = "3" Then '未作成
                    strModifyKbnStr = "新規"
                Else '未承認・差戻し
                    strModifyKbnStr = "修正"
                End If
            Catch ex As Exception
                Throw ex
            Finally
                clsDBC.Close()
            End Try
        End Using

        Return strModifyKbnStr
    End Function

    ''' <summary>
    ''' データ取消処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function dataCancel() As Integer
        ' Returns 0 only after the commit, the completion message and the screen clear. Every
        ' failure is rethrown instead of producing another code.
        dataCancel = 1
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]dataCancel：開始")
            Using clsDBC As New clsDBCommon
                Try
                    Dim dtGyomuHead As New DataTable
                    Dim p_strCerKbn As String
                    'ＤＢをオープン
                    clsDBC.Open(g_strSchoolFile)

                    'トランザクション開始
                    clsDBC.BeginTransaction()

                    '修正番号取得
                    Dim dtModify As New DataTable
                    ' Unlike dataInsert, this keeps the stored maximum modify number without
                    ' adding one, so the value refers to the existing change application.
                    clsDBC.Fill(createSQL_ModifyMaxGet(CStr(g_iSchoolSerialNo)), dtModify)
                    g_iModifyNo = CInt(dtModify.Rows(0)("MDFY_MAX"))

                    '交付回数の最大値を取得する
                    Dim dtKoufuMax As New DataTable
                    clsDBC.Fill(createSQL_KoufuInfoMaxApplyTimesGet, dtKoufuMax)
                    ' The current highest apply-times value picks which grant and past-year
                    ' payment rows are deleted.
                    Dim iKoufu As Integer = CInt(dtKoufuMax.Rows(0)("TIMES_MAX"))

                    '削除SQL作成処理
                    'T_STATE_MANAGE, T_KOUFUINFO, T_KANENDO_SIKYU_INFO 削除処理
                    clsDBC.Execute(createSQL_DeleteSt())
                    clsDBC.Execute(createSQL_DeleteKoufuInfo(iKoufu))
                    clsDBC.Execute(createSQL_DeleteKanendoSikyuInfo(iKoufu))

                    ' For each certificate on the form, the rows at its latest application serial
                    ' are deleted, mirroring the overwrite branch of dataInsert.
                    For Each row1 As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                        p_strCerKbn = CStr(row1.Item("CERTIFICATION_ID"))

                        'T_SHINSEIINFO, T_KOJINKOUFUINFO, T_KOJINKOUFUGOKEIINFO の削除SQL
                        Dim iSinseiNum As Integer
                        Dim dtSinseiMax As New DataTable
                        clsDBC.Fill(createSQL_ShinseiInfoMaxGet(p_strCerKbn), dtSinseiMax)
                        iSinseiNum = CInt(dtSinseiMax.Rows(0)("SERIAL_NUMBER"))

                        'すでに申請情報が有る場合はその情報を削除する。
                        clsDBC.Execute(createSQL_DeleteShinseiInfo(p_strCerKbn, iSinseiNum))
                        clsDBC.Execute(createSQL_DeleteKojinKoufuInfo(p_strCerKbn, iSinseiNum))
                        clsDBC.Execute(createSQL_DeleteKojinKoufuGokeiInfo(p_strCerKbn, iSinseiNum))
                        '確定レコード情報関連テーブル削除
                        clsDBC.Execute(createSQL_DeleteKakuteiRecord(p_strCerKbn, iSinseiNum))

                    Next

                    ' The display mode is set before csvFileOut so that the cancel-mode output is
                    ' written. The file is written before the commit so that a failure can roll
                    ' both back.
                    g_iDispMode = enDispMode.eCancel
                    '20140108 CSVファイル出力文字コード対応
                    csvFileOut(g_iDispMode)

                    'コミット
                    clsDBC.Commit()

                Catch ex As Exception
                    'ロールバック
                    clsDBC.Rollback()

                    'CSVファイル削除
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)

                    ' The completion message and clearDispData below sit outside the Using block,
                    ' so they run only after a successful commit and after the connection is
                    ' closed.
                    Throw ex
                Finally
                    'ＤＢクロ－ズ
                    clsDBC.Close()
                End Try
            End Using

            '取消完了メッセージを表示する
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_027"), _
                                                          MessageBoxIcon.Information, _
                                                          MessageBoxButtons.OK, _
                                                          MessageBoxDefaultButton.Button1)

            'データクリア
            clearDispData()
            Return 0

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][変更交付申請 ]dataCancel：終了")
        End Try

    End Function

    ''' <summary>
    ''' 【交付申請】【経理書類】データ取得処理
    ''' 免許状情報を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, iSchoolSerialNo As Integer) As String
        ' Returns an empty string for any display mode other than search, decide or display.
        Try
            Dim sbSelect As New System.Text.StringBuilder()

            ' Search mode lists this school's certificates for the processing year whose state in
            ' any of the twelve JUKYU_STATE columns is one of the listed codes.
            If iDispMode = enDispMode.eSearch Then

                sbSelect.AppendLine("SELECT ")
                sbSelect.AppendLine("  T_JKSDAITYO_BASE.* ")
                ' ROWID is returned under a separate ROW_ID alias alongside all base columns.
                sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSelect.AppendLine("FROM ")
                sbSelect.AppendLine("  ( ")
                sbSelect.AppendLine("    ( ")
                sbSelect.AppendLine("        T_JKSDAITYO_BASE")
                sbSelect.AppendLine("      INNER JOIN ")
                sbSelect.AppendLine("        T_JKSDAITYO_STATE")
                sbSelect.AppendLine("      ON ")
                sbSelect.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sbSelect.AppendLine("    ) ")
                sbSelect.AppendLine("  ) ")
                sbSelect.AppendLine("WHERE ")
                sbSelect.AppendLine("  ( ")
                sbSelect.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                sbSelect.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                sbSelect.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                sbSelect.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' The same code list is repeated for columns 1 through 12, joined by OR, so a
                ' single matching column is enough to include the certificate.
                sbSelect.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sbSelect.AppendLine("      '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22')) ")
                sbSelect.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sbSelect.AppendLine("       '2' ")
                sbSelect.AppendLine("      ,'11' ")
                sbSelect.AppendLine("      ,'21' ")
                sbSelect.AppendLine("      ,'22'))) ")
                sbSelect.AppendLine("  ) ")
                sbSelect.AppendLine("ORDER BY ")
                sbSelect.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then

                ' Decide and display modes read certificates through the saved application rows
                ' rather than through their state. The parentheses group each INNER JOIN pairwise
                ' around the base table.
                sbSelect.AppendLine("SELECT ")
                sbSelect.AppendLine("  T_JKSDAITYO_BASE.* ")
                sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSelect.AppendLine("FROM ")
                sbSelect.AppendLine("  ( ")
                sbSelect.AppendLine("    ( ")
                sbSelect.AppendLine("        ( ")
                sbSelect.AppendLine("          T_JKSDAITYO_BASE")
                sbSelect.AppendLine("            INNER JOIN ")
                sbSelect.AppendLine("              T_SHINSEIINFO")
                sbSelect.AppendLine("            ON ")
                sbSelect.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelect.AppendLine("        ) ")
                sbSelect.AppendLine("        INNER JOIN ")
                sbSelect.AppendLine("          T_KOJINKOUFUINFO ")
                sbSelect.AppendLine("        ON ")
                sbSelect.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sbSelect.AppendLine("    ) ")
                sbSelect.AppendLine("    INNER JOIN ")
                sbSelect.AppendLine("        T_STATE_MANAGE")
                sbSelect.AppendLine("      ON ")
                sbSelect.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sbSelect.AppendLine("  ) ")
                sbSelect.AppendLine("WHERE ")
                sbSelect.AppendLine("  ( ")
                ' The state-management row must match the prefecture, school type, school, course
                ' and processing year held in clsDefine.
                sbSelect.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                sbSelect.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                sbSelect.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                sbSelect.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                sbSelect.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' The personal grant row is matched on its APPLY_TIMES equal to the application
                ' serial, which keeps each certificate's rows from different applications apart.
                sbSelect.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                sbSelect.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' The filter is limited to application kubun '09' rows written under the given
                ' school serial, which dataInsert stores in g_iSchoolSerialNo.
                sbSelect.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                sbSelect.AppendLine("  ) ")
                sbSelect.AppendLine("ORDER BY ")
                sbSelect.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' Both branches order by certificate ID, so the rows come back in the same order as
            ' the T_JKSDAITYO_BASE loops in dataInsert and dataCancel.
            createSQL_SelectJksDaityo_Base = sbSelect.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
