Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    '画面ID

#Region "データ取消"
    ''' <summary>
    ''' データ取消
    ''' </summary>
    Private Function dataCancel() As Integer
        ' The result starts at 1 and only becomes 0 after the commit. Every failure path below
        ' rethrows, so a caller that gets a normal return always sees 0.
        Dim ret As Integer = 1

        ' The outer Try makes sure the end trace is logged on every path. It also keeps the
        ' information message and the screen reset from running when the database work fails.
        Try
            'ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[交付申請 ]" & "dataCancel：開始", Nothing)

            'ローカル側DB接続
            Using clsLoc1 As New clsDBCommon
                ' The inner Try ties a rollback and removal of the local CSV file to any failure
                ' in the deletes or the CSV output. Its Finally closes the connection before the
                ' Using block disposes the object.
                Try
                    Dim dtb As New DataTable

                    ' The file DB at g_strSchoolFile is opened and a transaction is started. All
                    ' the deletes below and the CSV output then succeed or fail as one unit.
                    Call clsLoc1.Open(g_strSchoolFile)
                    Call clsLoc1.BeginTransaction()


                    '由来とする最大修正番号取得
                    Dim dtbModifyMax As New DataTable
                    ' Reading Rows(0) needs the query to return at least one row. An empty result
                    ' throws, and the whole cancel is rolled back.
                    clsLoc1.Fill(createSQL_ModifyMaxGet(), dtbModifyMax)
                    ' The maximum is stored in the form-level field g_iModifyNo, not a local, so
                    ' the value outlives this call.
                    g_iModifyNo = dtbModifyMax.Rows(0).Item("MDFY_MAX")
                    '不整合事由の最大交付申請回数を取得
                    Dim dtbTimesMax As New DataTable
                    ' TIMES_MAX is read before any delete runs. Because of this, the two
                    ' table-level deletes below are built from the same count. The second delete
                    ' is not affected by rows the first one removed.
                    clsLoc1.Fill(createSQL_KoufuInfoMaxApplyTimesGet, dtbTimesMax)
                    ' A NULL aggregate comes back as DBNull, which cannot convert to Integer. That
                    ' raises an exception, which leads to rollback.
                    Dim iTimesMax As Integer = dtbTimesMax.Rows(0).Item("TIMES_MAX")


                    'ステート管理：交付状態(1～12) = 2_卒業データ,11_現場にて訂正した卒業データ, 21_審査中（中高） 22_交付可(中高）
                    clsLoc1.Execute(createSQL_DeleteSt)

                    'T_JKSDAITYO_BASEの数だけ繰り返す
                    'T_JKSDAITYO_STATE  T_JKSDAITYO_DETAILは削除しない


                    Call clsLoc1.Execute(createSQL_DeleteKoufuInfo(iTimesMax))
                    ' Both builders get the same iTimesMax. They run once, before the
                    ' per-certification loop, not once per certification.
                    Call clsLoc1.Execute(createSQL_DeleteKanendoSikyuInfo(iTimesMax))


                    ' The loop walks the in-memory T_JKSDAITYO_BASE table in g_dstData, not a new
                    ' query, so it processes exactly the certifications loaded on the form. An
                    ' empty table skips the loop, and only the table-level deletes above take
                    ' effect. If the DataSet has no table by that name, Tables returns Nothing and
                    ' the loop throws.
                    For Each drBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        ' The implicit conversion to String throws on a DBNull CERTIFICATION_ID,
                        ' which rolls back everything done so far.
                        Dim strCertificationID As String = drBase.Item("CERTIFICATION_ID")
                        'シリアル番号(枝番)を検索する
                        Dim dtbMax As New DataTable
                        ' The maximum SERIAL_NUMBER is looked up separately for each
                        ' certification, inside the open transaction. Deletes already run in this
                        ' transaction are visible to this lookup.
                        clsLoc1.Fill(createSQL_ShinseiInfoMaxGet(strCertificationID), dtbMax)
                        ' The same iSerialNumber goes to all four delete builders below. For
                        ' example, a certification whose maximum is 3 has all four deletes built
                        ' with serial 3.
                        Dim iSerialNumber As Integer = dtbMax.Rows(0).Item("SERIAL_NUMBER")
                        '交付申請共通の場合、最新交付回数かつ、申請状態=0、申請区分=08のレコードを削除する
                        Call clsLoc1.Execute(createSQL_DeleteShinseiInfo(strCertificationID, iSerialNumber))
                        '個人交付情報を削除する
                        Call clsLoc1.Execute(createSQL_DeleteKojinKoufuInfo(strCertificationID, iSerialNumber))
                        '個人交付合計情報を削除する
                        Call clsLoc1.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strCertificationID, iSerialNumber))
                        '確定レコードを削除する
                        Call clsLoc1.Execute(createSQL_DeleteKakuteiRecord(strCertificationID, iSerialNumber))

                    Next

                    ' The shared display mode is switched to eCancel before the CSV output. It
                    ' stays in that mode after this method returns, including when a later step
                    ' fails.
                    g_iDispMode = enDispMode.eCancel

                    'CSV出力
                    Call csvFileOut(g_iDispMode)

                    ' The commit comes after the CSV output. A failure while writing the CSV
                    ' therefore still rolls back every delete.
                    Call clsLoc1.Commit()

                    ' Success is recorded only once the commit has returned.
                    ret = 0
                Catch ex As Exception
                    ' Rollback undoes all the deletes. Then the CSV file named by
                    ' g_strCsvFullFileName is deleted, even when the failure happened before the
                    ' CSV step ran.
                    Call clsLoc1.Rollback()
                    'ローカルに出力したCSVファイルの削除
                    Call clsCsvCommon.DeleteFile(g_strCsvFullFileName)
                    ' The exception goes up to the outer Catch, which rethrows it again. The
                    ' Finally below runs first and closes the connection.
                    Throw ex
                Finally
                    ' Closing happens on both the success and the failure path.
                    Call clsLoc1.Close()
                End Try
            End Using

            'メッセージ
            Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_027", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            '画面を初期化
            Call clearDispData()

        Catch ex As Exception
            ' On this path the information message and clearDispData are skipped, but the end
            ' trace in Finally is still written.
            Throw ex
        Finally
            'ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[交付申請 ]" & "dataCancel：終了", Nothing)
        End Try

        ' The method reaches this point only after the commit, the message and the screen reset
        ' have all completed.
        Return ret

    End Function

    ''' <summary>
    ''' ローカル側SQL文を生成し返す(T_JKSDAITYO_BASE)
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    Private Function createSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer) As String
        ' The Catch only rethrows. Any exception while building the text goes straight to the
        ' caller.
        Try
            ' Each fragment is added with AppendLine, so every fragment ends with a line break.
            ' That break keeps the SQL tokens separated even where a fragment has no trailing
            ' space.
            Dim strSQL As New System.Text.StringBuilder

            '表示モードに応じて、取得するデータを決定する
            If iDispMode = enDispMode.eSearch Then
                '入力モード
                strSQL.AppendLine("SELECT ")
                ' All BASE columns are selected. The two modes return the same column set, so the
                ' same result table can be filled in either mode.
                strSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                ' The table's ROWID is exposed as ROW_ID. The State and Detail builders below
                ' alias the BASE ROWID under the same name, so rows from all three results can be
                ' matched to their BASE row.
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                ' These parentheses only group the join. They do not change which rows it
                ' produces.
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_JKSDAITYO_STATE")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                ' The school type, school ID and course are spliced into quoted literals from the
                ' shared clsDefine values. Each one is compared as text against the BASE columns.
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                ' The processing year is an Integer turned into text inside quotes. TARGET_YEAR is
                ' compared as a string literal here, not as a number.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' A row qualifies if any of the twelve JUKYU_STATE columns holds '2', '11', '21'
                ' or '22'. For example, a row whose only matching column is JUKYU_STATE_7 = '21'
                ' is included.
                strSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                strSQL.AppendLine("      '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                ' The third closing parenthesis ends the group opened before JUKYU_STATE_1. The
                ' whole OR chain is therefore ANDed with the school and year filters as a single
                ' condition.
                strSQL.AppendLine("      ,'22'))) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' Sorting by CERTIFICATION_ID gives the same row order as the State and Detail
                ' queries for the same mode.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '確認モード、取消モード
                strSQL.AppendLine("SELECT ")
                ' This branch runs for eDecide and eDisp. It reads existing application data
                ' instead of state codes: BASE is joined to T_SHINSEIINFO and T_KOJINKOUFUINFO by
                ' CERTIFICATION_ID, then to T_STATE_MANAGE by serial number.
                strSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    ( ")
                strSQL.AppendLine("        ( ")
                strSQL.AppendLine("          T_JKSDAITYO_BASE")
                strSQL.AppendLine("            INNER JOIN ")
                strSQL.AppendLine("              T_SHINSEIINFO")
                strSQL.AppendLine("            ON ")
                strSQL.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine("        ) ")
                strSQL.AppendLine("        INNER JOIN ")
                strSQL.AppendLine("          T_KOJINKOUFUINFO ")
                strSQL.AppendLine("        ON ")
                strSQL.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                strSQL.AppendLine("    INNER JOIN ")
                strSQL.AppendLine("        T_STATE_MANAGE")
                strSQL.AppendLine("      ON ")
                ' T_STATE_MANAGE is reached through SCHOOL_SERIAL_NUMBER. The school filters below
                ' therefore apply to the managing record, not to BASE's own school columns.
                strSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                ' Unlike the search branch, this branch also filters on the TDFK_ID code from
                ' clsDefine.
                strSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' Matching SERIAL_NUMBER to APPLY_TIMES pairs each application row with its own
                ' issue row. Without this, two application rows and two issue rows for one
                ' certification would join into four rows instead of two.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only applications with APPLY_KUBUN '08' are kept. A certification with more than
                ' one matching '08' application still appears once per match.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' For a mode other than eSearch, eDecide or eDisp, nothing is appended, and the
            ' function returns the builder's text without any SQL in it.
            createSQL_SelectJksDaityo_Base = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' ローカル側SQL文を生成し返す(T_JKSDAITYO_STATE)
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    Private Function createSQL_SelectJksDaityo_State(ByVal iDispMode As Integer) As String
        ' This builder follows the same mode split and filters as the BASE builder. It returns
        ' T_JKSDAITYO_STATE columns instead of BASE columns.
        Try
            Dim strSQL As New System.Text.StringBuilder

            '表示モードに応じて、取得するデータを決定する
            If iDispMode = enDispMode.eSearch Then
                '入力モード
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_STATE.* ")
                ' ROW_ID comes from BASE, not STATE, so each state row carries the key of the BASE
                ' row it belongs to.
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("  ) ")
                ' The join is written as LEFT JOIN, but the WHERE conditions on STATE columns
                ' reject NULLs. A BASE row with no STATE row is therefore excluded, just as with
                ' an inner join.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                ' The year and state-code conditions match the BASE search query. Both results
                ' should cover the same certifications in the same order.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' The same any-of-twelve rule applies as in the BASE query. A row is kept when at
                ' least one JUKYU_STATE column holds '2', '11', '21' or '22'.
                strSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                strSQL.AppendLine("      '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22'))) ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' Sorting by CERTIFICATION_ID matches the ordering of the BASE and Detail results.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '確認モード、取消モード
                strSQL.AppendLine("SELECT ")
                ' In eDecide and eDisp this repeats the BASE builder's application joins and
                ' filters, and adds STATE through a LEFT JOIN.
                strSQL.AppendLine("  T_JKSDAITYO_STATE.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    ( ")
                strSQL.AppendLine("      ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("          INNER JOIN ")
                strSQL.AppendLine("            T_SHINSEIINFO")
                strSQL.AppendLine("          ON ")
                strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine("      ) ")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_KOJINKOUFUINFO ")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                strSQL.AppendLine("    INNER JOIN ")
                strSQL.AppendLine("      T_STATE_MANAGE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                ' The join to STATE is on CERTIFICATION_ID only. The year condition in the WHERE
                ' clause decides which STATE row is kept.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                ' This pairs each application serial with its own issue row, the same as in the
                ' BASE builder, so both results have matching row counts.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only STATE rows for the processing year pass. A certification without such a row
                ' drops out of this result, even though it may appear in the BASE result.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' If no branch matched, the result holds no SQL text.
            createSQL_SelectJksDaityo_State = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ローカル側SQL文を生成し返す(T_JKSDAITYO_DETAIL)
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    Private Function createSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer) As String
        ' This builder returns T_JKSDAITYO_DETAIL columns under the same mode split. In search
        ' mode it keeps the inner join to STATE so the state-code filter can apply.
        Try
            Dim strSQL As New System.Text.StringBuilder

            '表示モードに応じて、取得するデータを決定する
            If iDispMode = enDispMode.eSearch Then
                '入力モード
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                ' The BASE ROWID is again exposed as ROW_ID, so detail rows can be linked to their
                ' BASE row.
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                ' BASE is joined to STATE by CERTIFICATION_ID inside these parentheses, before
                ' DETAIL is LEFT JOINed onto the result.
                strSQL.AppendLine("          T_JKSDAITYO_BASE")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_JKSDAITYO_STATE")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                ' DETAIL is joined by CERTIFICATION_ID only. A certification with several DETAIL
                ' rows yields one result row per DETAIL row that passes the filters.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                ' The year is checked on STATE here, and on DETAIL at the end of the WHERE clause.
                ' Both must equal the processing year.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' The same any-of-twelve state-code rule is used as in the BASE and State search
                ' queries.
                strSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22'))) ")
                ' Filtering on DETAIL.TARGET_YEAR rejects NULLs. A certification with no DETAIL
                ' row for the processing year is excluded from this result.
                strSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' The shared CERTIFICATION_ID ordering lines these rows up with the BASE and State
                ' results.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '確認モード、取消モード
                strSQL.AppendLine("SELECT ")
                ' For eDecide and eDisp, this uses the same application, issue and
                ' state-management joins as the other two builders, with DETAIL attached through a
                ' LEFT JOIN.
                strSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    ( ")
                strSQL.AppendLine("      ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("          INNER JOIN ")
                strSQL.AppendLine("            T_SHINSEIINFO")
                strSQL.AppendLine("          ON ")
                strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine("      ) ")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_KOJINKOUFUINFO ")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                strSQL.AppendLine("    INNER JOIN ")
                strSQL.AppendLine("      T_STATE_MANAGE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                ' DETAIL is attached after the inner joins, so it can only add rows for
                ' certifications that already passed the application joins.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Only application type '08' is kept, consistent with the other two builders in
                ' this mode.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                ' This pairs the application serial with the issue row's APPLY_TIMES, the same as
                ' in the BASE and State queries.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' As in search mode, only DETAIL rows of the processing year pass, so
                ' certifications without one are left out.
                strSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' The text is returned through the function name. If the mode matched neither branch,
            ' it holds no SQL.
            createSQL_SelectJksDaityo_Detail = strSQL.ToString()

        Catch ex As Exception
            ' The Catch only rethrows, so errors go unchanged to the caller that requested the
            ' SQL.
            Throw ex
        End Try
    End Function

#End Region

End Class
