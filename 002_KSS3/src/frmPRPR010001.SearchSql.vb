' Deletes one school's registered result set and builds the SQL text used by the
' result-registration screen. DataCancel reads the CSV named by its argument and takes the
' application count from the first record as the displayed school serial number
' (g_iSchoolSerialNo). Inside one transaction it re-reads the stored maximum serial twice, aborts
' with a warning if it no longer matches, and otherwise deletes the related table rows, commits,
' resets the screen and removes the CSV. CheckDispData validates the document-number box. The
' CreateSQL_ builders concatenate shared clsDefine keys (prefecture, school type, code, course,
' year) into quoted literals, and several of them branch on the screen mode.
Option Strict Off
Option Explicit On

Imports System.Text

#Region "実績登録"
Partial Public Class frmPRPR010001
    Inherits Form

#Region "定数"
#End Region


#Region "共通処理"

#Region "　削除処理　"

    ''' <summary>
    ''' 削除処理実行
    ''' </summary>
    ''' <param name="p_strFileName">(I)削除対象実績登録ファイル名</param>
    Private Function DataCancel(ByVal p_strFileName As Object) As Integer
        ' Returns 0 after a committed deletion, 2 when the serial check rejects the deletion (the
        ' CSV is removed and the transaction rolled back), and 1 when the CSV cannot be read or
        ' lacks a usable application count. Exceptions are logged, rolled back and rethrown to the
        ' caller.
        Const THIS_M_NAME As String = "DataCancel"
        ' The same zero serves as the minimum record count, the first row/record index and the "no
        ' serial stored" value in the comparisons below.
        Const INT_ZERO As Integer = 0   'ｶｳﾝﾄ値ｾｯﾄ用
        Dim intResult As Integer                                '処理終了ステータス
        Dim bErrorFlg As Boolean                                'エラーフラグ
        ' Records are read late-bound (for example .strSinSeiKai), which depends on Option Strict
        ' Off at the top of the file.
        Dim intInputCsvArray As ArrayList                       '読込データ
        Dim strErrorPlace As String                             'エラー発生箇所
        Dim intErrorValue As Integer
        Dim dtSelect As DataTable                               'セレクト格納用
        ' Receives the Long.TryParse result before it is narrowed to Integer for
        ' g_iSchoolSerialNo.
        Dim dblWork As Long
        Dim rowShinseiInfo As DataRow
        Dim strCertificationID As String
        Dim intSerialNumber As Integer

        ' Default result 1 is what the early return after a failed CSV check hands back.
        intResult = 1
        bErrorFlg = False
        strErrorPlace = String.Empty
        dblWork = 0
        ' One DataTable is reused for both serial queries and cleared before each Fill, so Rows(0)
        ' always refers to the latest result.
        dtSelect = New DataTable
        intSerialNumber = 0

        Try
            ' Start trace; the matching end trace in the outer Finally runs on every exit, early
            ' returns included.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]" & THIS_M_NAME & "：開始", Nothing)

            intInputCsvArray = New ArrayList         '必須インプット値チェック用
            ' A True result is treated as success; intErrorValue and strErrorPlace are only used
            ' to fill the MSG_005 warning when the check below fails.
            bErrorFlg = clsCsvCommon.InputCSV(18, _
                    p_strFileName, intInputCsvArray, intErrorValue, strErrorPlace)

            ' 申請回数の設定チェック(ゼロ・スペース以外とする)
            If bErrorFlg AndAlso intInputCsvArray.Count > INT_ZERO AndAlso clsCommon.CheckSetValue(intInputCsvArray.Item(INT_ZERO).strSinSeiKai) Then
                ' Reset first so a non-numeric count leaves the serial at 0; e.g. "12" gives 12,
                ' while "ab" passes CheckSetValue, fails TryParse and stays 0, which later fails
                ' the serial comparison.
                g_iSchoolSerialNo = INT_ZERO
                If Long.TryParse(intInputCsvArray.Item(INT_ZERO).strSinSeiKai, dblWork) Then
                    ' Narrowing a Long above Integer.MaxValue throws OverflowException, which
                    ' reaches the outer Catch and is rethrown.
                    g_iSchoolSerialNo = CInt(dblWork)
                End If
            Else
                ' Failure path: warn with the error value and place, switch the screen back to
                ' mode 0 and redraw it, then return 1 without opening the database.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", intErrorValue.ToString, strErrorPlace, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' g_iDispMode is shared with DispParts and with the SQL builders, so it must be
                ' set before the redraw call.
                g_iDispMode = 0

                '表示制御処理
                DispParts(g_iDispMode)

                Return intResult
            End If

            ' Using plus the inner Finally close the connection on every path, including the
            ' Return statements inside the transaction.
            Using cnDB As clsDBCommon = New clsDBCommon()
                Try
                    ' オープン
                    cnDB.Open(CStr(g_strSchoolFile))
                    ' トランザクション開始
                    cnDB.BeginTransaction()

                    ' スクール単位シリアル番号（画面表示時のシリアル番号）再取得
                    dtSelect.Clear()
                    ' Uses the current g_iDispMode; in mode 3 the query only counts state rows
                    ' that have matching T_JISSEIKIINFO rows. The IFNULL(MAX(...),0) query returns
                    ' exactly one row, so Rows(INT_ZERO) exists even when nothing matches.
                    cnDB.Fill(CreateSQL_SelectStateManage_Touroku(g_iDispMode), dtSelect)

                    ' スクール単位シリアル番号（画面表示時のシリアル番号）チェック  
                    intSerialNumber = CInt(dtSelect.Rows(INT_ZERO).Item("SERIAL_NUMBER"))
                    ' Example with displayed serial 5: stored max 0 or 3 means the data was
                    ' already deleted (MSG_016); stored max 7 means a newer registration exists
                    ' (MSG_017). Only an exact 5 continues.
                    If intSerialNumber = INT_ZERO OrElse intSerialNumber < g_iSchoolSerialNo Then
                        ' 既に削除されていた場合
                        ' 道府県IDとスクールコードで絞り込んだシリアル番号が画面表示時のシリアル番号と異なる場合
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Rollback before returning so nothing stays open; removing the CSV keeps
                        ' the rejected request from being processed again.
                        cnDB.Rollback()
                        'CSV削除
                        clsCsvCommon.funcRemoveFolderCSV(CStr(p_strFileName))
                        ' Result 2 tells the caller the deletion was refused, not that an error
                        ' occurred.
                        intResult = 2
                        Return intResult
                    ElseIf intSerialNumber > g_iSchoolSerialNo Then
                        ' 上段と下段で絞り込んだシリアル番号が画面表示時のシリアル番号より大きい場合
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Same rollback, CSV removal and result 2 as the already-deleted case;
                        ' only the message differs.
                        cnDB.Rollback()
                        'CSV削除
                        clsCsvCommon.funcRemoveFolderCSV(CStr(p_strFileName))
                        intResult = 2
                        Return intResult
                    End If

                    ' シリアル番号が現在の最大シリアル番号と異なる場合
                    dtSelect.Clear()
                    ' Second check with a different query for the maximum serial; any mismatch
                    ' with the displayed serial, higher or lower, aborts the same way.
                    cnDB.Fill(CreateSQL_SelectStateManage_GetMaxSerial(), dtSelect)
                    ' Reads the single SERIAL_NUMBER column of the first row, like the earlier
                    ' check.
                    intSerialNumber = CInt(dtSelect.Rows(INT_ZERO).Item("SERIAL_NUMBER"))

                    ' Example: displayed 5 and this query returns 6 or 4, so the deletion is
                    ' refused with MSG_017; only 5 reaches the deletes.
                    If intSerialNumber <> g_iSchoolSerialNo Then
                        ' スクール単位シリアル番号（上段と下段で絞り込んだ最大シリアル番号）が
                        ' 画面表示時のシリアル番号と異なる場合（新しい情報で更新されていた場合）
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Same rollback and CSV removal as the earlier refusals, so every refusal
                        ' leaves the database unchanged.
                        cnDB.Rollback()
                        'CSV削除
                        clsCsvCommon.funcRemoveFolderCSV(CStr(p_strFileName))
                        intResult = 2
                        Return intResult
                    End If

                    ' 完納状態管理テーブル、実績資料データテーブル、確定レコードテーブル削除

                    ' 完納状態管理テーブル削除
                    cnDB.Execute(CreateSQL_DeleteStateManage())

                    ' 実績資料データテーブル削除
                    cnDB.Execute(CreateSQL_DeleteJissekiInfo())

                    ' 認定対象者情報テーブル削除
                    Dim dicParam As New Dictionary(Of String, Object)
                    ' Dictionary is a reference type, so any entries the builder adds to dicParam
                    ' are the ones ExecuteParam binds. All deletes here and in the loop share the
                    ' open transaction, so the Commit or the Rollback covers them together.
                    cnDB.ExecuteParam(CreateSQL_DeleteKanendoSikyuInfo(dicParam), dicParam)

                    ' 該当校単位申請情報取得
                    cnDB.Fill(CreateSQL_SelectShinseiInfo_BySchoolSerialNo(g_iSchoolSerialNo), _
                              g_dstData.Tables("T_SHINSEIINFO"))

                    ' 申請情報の該当データ分ループ
                    For Each rowShinseiInfo In g_dstData.Tables("T_SHINSEIINFO").Rows

                        ' Each application row supplies the certificate ID and serial number that
                        ' key the four per-application deletes below. intSerialNumber is reused
                        ' here; the serial checks are already finished.
                        strCertificationID = CStr(rowShinseiInfo("CERTIFICATION_ID"))
                        intSerialNumber = CInt(rowShinseiInfo("SERIAL_NUMBER"))

                        '申請情報テーブル削除
                        cnDB.Execute(CreateSQL_DeleteShinseiInfo(strCertificationID, intSerialNumber))

                        '個人口座情報削除
                        cnDB.Execute(CreateSQL_DeleteKojinKoufuInfo(strCertificationID, intSerialNumber))

                        '個人口座合計情報削除
                        cnDB.Execute(CreateSQL_DeleteKojinKoufuGokeiInfo(strCertificationID, intSerialNumber))

                        '確定レコードテーブル削除
                        cnDB.Execute(CreateSQL_DeleteKakuteiRecord(strCertificationID, intSerialNumber))

                    Next

                    ' Commit is reached only after every delete succeeded; any exception before it
                    ' goes to the Catch, which rolls back.
                    cnDB.Commit()

                    'completeメッセージ表示
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    ' After the commit the screen returns to mode 0, displayed data is cleared and
                    ' controls are redrawn before the CSV is removed.
                    g_iDispMode = 0
                    ClearDispData()
                    '表示制御処理
                    DispParts(g_iDispMode)

                    'CSV削除
                    clsCsvCommon.funcRemoveFolderCSV(CStr(p_strFileName))

                    ' 処理終了ステータスは成功を返す
                    intResult = 0

                Catch ex As Exception
                    ' On any failure inside the transaction: log, roll back, delete the file at
                    ' g_strCsvOutFullFileName, then rethrow; the Finally still closes the
                    ' connection.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    ' ロールバック
                    cnDB.Rollback()
                    ' 読込ファイルを削除
                    clsCsvCommon.DeleteFile(g_strCsvOutFullFileName)

                    ' Rethrown so the caller's own handling runs; intResult is not returned on
                    ' this path.
                    Throw ex
                Finally
                    ' クローズ
                    cnDB.Close()
                End Try
            End Using
        Catch ex As Exception
            ' The outer handler only rethrows; its Finally writes the end trace.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]" & THIS_M_NAME & "：終了", Nothing)
        End Try

        ' Reached only after the success path has set intResult to 0.
        Return intResult
    End Function


#End Region

#Region "　データ確認処理　"

    ''' <summary>
    ''' データ確認処理実行
    ''' </summary>
    Private Function CheckDispData() As Boolean
        ' Returns False after showing MSG_013 when the document-number box fails CheckSetValue;
        ' otherwise returns True. blnRet is never set to False.
        Const THIS_M_NAME As String = "CheckDispData"
        Dim blnRet As Boolean = True                        'チェック結果

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]" & THIS_M_NAME & "：開始", Nothing)

            'チェックする（FALSEが返ってきたら終了）
            If Not clsCommon.CheckSetValue(txtBunsyoNo.Text) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' The Finally below still writes the end trace before this return completes.
                Return False
            End If

        Catch ex As Exception
            ' Exceptions from the check or the message call are passed on unchanged to the caller.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]" & THIS_M_NAME & "：終了", Nothing)
        End Try

        Return blnRet
    End Function

#End Region

#End Region

#Region "ＳＱＬ文作成処理"

    ''' <summary>
    ''' 申請情報班数情報取得SQL作成
    ''' </summary>
    ''' <param name="iDispMode">(I)作業モード</param>
    ''' <param name="iSchoolSerialNo">スクール単位シリアル番号</param>
    ''' <returns>String</returns>
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        ' Builds the base-ledger query for the screen mode: mode 1 searches by school keys and
        ' receipt state, modes 2 and 3 select one school serial's registered applications. For any
        ' other mode the builder stays empty and "" is returned.
        Const THIS_M_NAME As String = "frmPRPR010001.CreateSQL_SelectJksDaityo_Base"
        Dim sb As StringBuilder         'SQL作成用

        Try
            sb = New StringBuilder

            ' Search mode filters ledger rows directly through their state rows for the processing
            ' year.
            If iDispMode = 1 Then
                '検索モード

                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_BASE.* ")
                ' ROWID is exposed as ROW_ID so callers can identify the base row of each result.
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("        T_JKSDAITYO_BASE")
                sb.AppendLine("      INNER JOIN ")
                sb.AppendLine("        T_JKSDAITYO_STATE")
                sb.AppendLine("      ON ")
                sb.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")  '2015/9/3 削除データも含むように修正(S0139-0315)
                sb.AppendLine("    ) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                ' School type, code and course come from shared clsDefine settings and are
                ' embedded as quoted literals.
                sb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                ' The Integer year is turned into text by & and compared as a quoted string.
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                '↓　2015/9/3 削除データも含むように修正(S0139-0315)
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
                '↑　2015/9/3 削除データも含むように修正(S0139-0315)
                sb.AppendLine("  ) ")
                ' Ordering by certificate ID gives a stable row order for the base and detail
                ' queries, which both sort this way.
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf iDispMode = 2 OrElse iDispMode = 3 Then
                '登録・削除モード

                sb.AppendLine("SELECT ")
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
                ' Joins chain ledger, application info and personal info on CERTIFICATION_ID.
                sb.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sb.AppendLine("        ) ")
                sb.AppendLine("        INNER JOIN ")
                sb.AppendLine("          T_KOJINKOUFUINFO ")
                sb.AppendLine("        ON ")
                sb.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("    INNER JOIN ")
                ' 実績データ取込時に実績管理テーブルは作成していないためJOIN元をT_STATE_MANAGEに変更
                sb.AppendLine("        T_STATE_MANAGE")
                sb.AppendLine("      ON ")
                ' 実績管理テーブルは作成していないため申請情報テーブルのスクール単位シリアル番号と完納状態管理テーブルのシリアル番号でJOINする
                sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                sb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                sb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' Pairs each application with the personal row whose APPLY_TIMES equals the
                ' application's SERIAL_NUMBER, so other personal rows of the same certificate are
                ' dropped.
                sb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only applications whose APPLY_KUBUN is '10' are selected.
                sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' The school serial number is embedded as a quoted literal, e.g. 5 becomes '5'.
                sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' Returns "" for a mode other than 1, 2 or 3, because nothing was appended.
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 実績資料データ分離相乗情報取得
    ''' </summary>
    ''' <param name="iDispMode">(I)作業モード</param>
    ''' <param name="iSchoolSerialNo">スクール単位シリアル番号</param>
    Private Function CreateSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        ' Builds the detail-row query with the same mode split and filters as the base query,
        ' adding T_JKSDAITYO_DETAIL rows per certificate.
        Const THIS_M_NAME As String = "frmPRPR010001.CreateSQL_SelectJksDaityo_Detail"
        Dim sb As StringBuilder         'SQL作成用

        Try
            sb = New StringBuilder

            If iDispMode = 1 Then
                '検索モード

                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                ' ROW_ID comes from the base row, so several detail rows of one certificate carry
                ' the same ROW_ID.
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("          T_JKSDAITYO_BASE")
                sb.AppendLine("      INNER JOIN ")
                sb.AppendLine("        T_JKSDAITYO_STATE")
                sb.AppendLine("      ON ")
                sb.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")   '2015/9/3 削除データも含むように修正(S0139-0315)
                sb.AppendLine("    ) ")
                ' The detail table is LEFT JOINed, but the TARGET_YEAR condition in WHERE drops
                ' base rows that have no detail row for the processing year.
                sb.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                sb.AppendLine("    ON ")
                sb.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                sb.AppendLine(" ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                '↓　2015/9/3 削除データも含むように修正(S0139-0315)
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
                '↑　2015/9/3 削除データも含むように修正(S0139-0315)
                sb.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ElseIf iDispMode = 2 OrElse iDispMode = 3 Then
                '登録・削除モード

                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_DETAIL.* ")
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
                ' 実績データ取込時に実績管理テーブルは作成していないためJOIN元をT_STATE_MANAGEに変更
                sb.AppendLine("      T_STATE_MANAGE")
                sb.AppendLine("    ON ")
                ' 実績管理テーブルは作成していないため申請情報テーブルのスクール単位シリアル番号と完納状態管理テーブルのシリアル番号でJOINする
                sb.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sb.AppendLine("  ) ")
                ' Detail rows join after the state-manage join, still keyed on CERTIFICATION_ID.
                sb.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                sb.AppendLine("    ON ")
                sb.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                sb.AppendLine(" ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                sb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                sb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Same application/personal pairing rule as in the base query.
                sb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' Same year filter on detail rows as in search mode, with the same effect on base
                ' rows lacking details.
                sb.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                ' Same ordering as the base query for registration and deletion modes.
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' Returns "" when the mode is not 1, 2 or 3.
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' 完納状態管理結合情報取得SQL作成
    ''' </summary>
    ''' <param name="pIntSchoolSerialNo">スクール単位シリアル番号</param>
    ''' <returns>String</returns>
    Private Function CreateSQL_SelectStateManage_BySchoolSerialNo(ByVal pIntSchoolSerialNo As Integer) As String
        ' Builds a query for the state-manage rows matching all five school keys and one given
        ' serial number.
        Const THIS_M_NAME As String = "frmPRPR010001.CreateSQL_SelectStateManage_BySchoolSerialNo"
        Dim sb As StringBuilder         'SQL作成用

        Try
            sb = New StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_STATE_MANAGE.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_STATE_MANAGE ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The serial is embedded as a quoted string, e.g. 7 becomes '7'.
            sb.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & CStr(pIntSchoolSerialNo) & "' ")

            ' The returned text filters only by the shared clsDefine keys and the given serial.
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 登録時用確定レコードシリアル番号取得SQL作成処理
    ''' </summary>
    ''' <param name="iDispMode">(I)作業モード</param>
    ''' <returns>取得SQL</returns>
    Private Function CreateSQL_SelectStateManage_Touroku(ByVal iDispMode As Integer) As String
        ' Builds the one-row query that DataCancel uses to read the highest stored serial for the
        ' school; e.g. qualifying serials 3 and 5 give 5, none gives 0.
        Const THIS_M_NAME As String = "frmPRPR010001.CreateSQL_SelectStateManage_Touroku"
        Dim sb As StringBuilder         'SQL作成用

        Try
            sb = New StringBuilder

            sb.AppendLine("SELECT ")
            ' MAX without GROUP BY returns exactly one row, and IFNULL turns the empty case into
            ' 0.
            sb.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_STATE_MANAGE")
            ' In deletion mode only state rows that have a T_JISSEIKIINFO row with the same five
            ' school keys are counted.
            If iDispMode = 3 Then
                ' 削除時
                sb.AppendLine(" INNER JOIN ")
                sb.AppendLine("     T_JISSEIKIINFO")
                sb.AppendLine(" ON ")
                sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = T_JISSEIKIINFO.TDFK_ID ")
                sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = T_JISSEIKIINFO.SCHOOL_SYU ")
                sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = T_JISSEIKIINFO.SCHOOL_ID ")
                sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = T_JISSEIKIINFO.COURSE ")
                sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = T_JISSEIKIINFO.TARGET_YEAR ")
            End If
            sb.AppendLine("WHERE  ")
            sb.AppendLine("( ")
            ' The prefecture and school-type values pass through clsDBCommon.RpKg before being
            ' quoted; the other three keys are embedded directly.
            sb.AppendLine("      T_STATE_MANAGE.TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.COURSE      = '" & clsDefine._strSchoolCource & "' ")
            ' The year is converted explicitly with ToString before quoting.
            sb.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' Only state rows with SYORI_KBN '10' and STATUS '2' count toward the maximum.
            sb.AppendLine("  AND T_STATE_MANAGE.SYORI_KBN   = '10' ")
            sb.AppendLine("  AND T_STATE_MANAGE.STATUS      = '2' ")
            sb.AppendLine(") ")


            ' The returned text contains no ORDER BY; the single aggregate row is all the caller
            ' reads.
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class

#End Region
