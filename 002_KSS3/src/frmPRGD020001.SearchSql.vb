' Cancels a previously processed change-grant CSV for the current school and builds the SQL text
' that reads and checks that school's records. dataCancel reads the CSV into a list and takes the
' school serial and modify count from its first record into form fields. It checks that serial
' against two maximum-serial queries, then deletes the matching rows inside one transaction,
' resets the screen, commits and removes the CSV file. The createSQL_ functions only return query
' strings; the school keys (prefecture, type, code, course, processing year) come from shared
' fields on clsDefine, so those must be set before any query is built. Callers run the strings
' through a clsDBCommon instance.
Imports KSS3
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports Microsoft.VisualBasic.FileIO
Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

    '↓2016/07/20 高等学校データセットの整理対応
#Region "固有定数定義"
    '固有定数宣言(FRM_ID)
#End Region
#Region "メンバー変数定義..." 


    '1.1.3 初期処理


    '1.2.7 変更交付申請確認情報[CSV取消]
#End Region

    ''' <summary>
    ''' Returns True only after the whole cancel has committed. Every rejection shows a warning and
    ''' returns False; the checks after the database opens also roll back and remove the CSV first.
    ''' Exceptions are rethrown to the caller after the transaction has been rolled back. Side
    ''' effects on success are that g_iSchoolSerialNo and g_iCsvModifyNo hold the CSV values,
    ''' g_iDispMode is back to eDefault and the screen is cleared.
    ''' </summary>
    Private Function dataCancel(ByVal p_strFileName As String) As Boolean

        '------------------------------------------------
        '処理概要：「ＣＳＶ取消」ボタンクリック時の処理
        '------------------------------------------------
        Dim blnRet As Boolean = False           'csv成否返り値
        Dim intErr As Integer = 0               'エラー数
        Dim strErrMsg As String = String.Empty  'エラーメッセージ
        Dim alList As ArrayList                 'クラス型リスト

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認" & " ]dataCancel：開始", Nothing)

            'CSVファイル読込

            Try
                alList = New ArrayList
                ' The first argument selects the CSV layout inside clsCsvCommon; intErr and
                ' strErrMsg are the values shown in MSG_005 when the read fails.
                blnRet = clsCsvCommon.InputCSV(11, p_strFileName, alList, intErr, strErrMsg)

                If blnRet = False Then

                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", intErr.ToString, strErrMsg, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                Dim lngRet As Long
                ' The file must yield at least three entries. Only the first entry is read, for
                ' its serial and modify counts. A shorter list is treated like a failed read and
                ' shows the same MSG_005 message.
                If alList.Count >= 3 Then

                    'シリアル番号が取れた時
                    lngRet = 0
                    ' Both serial fields are reset before parsing, so a value from an earlier run
                    ' cannot carry over when the CSV field is not numeric.
                    g_iCsvSchoolSerialNo = 0
                    g_iSchoolSerialNo = 0
                    '変更申請回数（学校）
                    If Long.TryParse(alList(0).strSinSeiKai, lngRet) Then
                        ' If strSinSeiKai does not parse, g_iSchoolSerialNo stays at 0 and the
                        ' serial checks below reject it. A parsed value outside the Integer range makes
                        ' CInt throw OverflowException, which the outer handler rethrows.
                        g_iSchoolSerialNo = CInt(lngRet)
                    End If

                    '変更回数（学校）
                    g_iCsvModifyNo = 0
                    ' The modify count follows the serial rule: it stays 0 when the field does not
                    ' parse and overflows into the outer handler when it is outside the Integer
                    ' range. alList holds Object items, so these member reads are late-bound and
                    ' fail at run time if the entry lacks the property.
                    If Long.TryParse(alList(0).strSyuuseiKai, lngRet) Then
                        g_iCsvModifyNo = CInt(lngRet)
                    End If
                Else
                    'シリアル番号が取れない時
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", intErr.ToString, strErrMsg, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try

            ' The Using block disposes the connection object even when one of the early Return
            ' False paths leaves the block.
            Using dbCom As New clsDBCommon

                Try

                    Dim dtSystemControl As DataTable
                    dtSystemControl = New DataTable()

                    ' Every query below runs on this one connection inside one transaction, so the
                    ' checks and deletes see the same data and either all commit or all roll back.
                    dbCom.Open(Me.g_strSchoolFile)

                    'トランを張る
                    dbCom.BeginTransaction()

                    dtSystemControl.Clear()

                    'その学校の最新のシリアルを取得
                    dbCom.Fill(createSQL_JksStateGetTouroku(),
                                dtSystemControl)

                    Dim iMaxSerialNo As Integer
                    ' createSQL_JksStateGetTouroku wraps MAX in IFNULL, so it returns exactly one
                    ' row and Rows(0) exists even when the school has no matching state rows. In
                    ' that case the value is 0.
                    iMaxSerialNo = dtSystemControl.Rows(0)("SERIAL_NUMBER")

                    ' Three outcomes, with a database maximum of 5 as the example. A CSV serial of
                    ' 5 passes on. A CSV serial of 6, or a maximum of 0, gives MSG_020. A CSV
                    ' serial of 3, or 0 from an unparsed field, falls to the ElseIf and gives
                    ' MSG_019. Only an exact match reaches the second check.
                    If iMaxSerialNo = 0 OrElse iMaxSerialNo < g_iSchoolSerialNo Then
                        '最新シリアルが取れなかった場合

                        'シリアル番号が取れない時
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        'クリアする
                        dbCom.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False

                    ElseIf iMaxSerialNo > g_iSchoolSerialNo Then
                        '最新シリアルを超えてる場合
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        'クリアする
                        dbCom.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False

                    End If

                    ' The same DataTable is reused, so it is cleared first; otherwise Rows(0)
                    ' would still be the row from the previous query.
                    dtSystemControl.Clear()

                    'その学校の最新のシリアルを取得
                    dbCom.Fill(createSQL_JksStateMaxGet(),
                                dtSystemControl)

                    iMaxSerialNo = dtSystemControl.Rows(0)("SERIAL_NUMBER")

                    ' The second maximum must also equal the CSV serial exactly. Any difference in
                    ' either direction gives MSG_019 and the same rollback and file removal.
                    If iMaxSerialNo <> g_iSchoolSerialNo Then
                        '最新シリアルじゃない場合

                        'シリアル番号が違う時
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        'クリアする
                        dbCom.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                        Return False

                    End If

                    '処理状態から御使用中の回数を取得
                    Dim dtJksHistoryInfo As DataTable
                    dtJksHistoryInfo = New DataTable()

                    '申請回数初期化
                    Dim iKoufuTimes As Integer = 1

                    ' iKoufuTimes stays at 1 when this query returns no rows. A row whose
                    ' APPLY_TIMES is 0 is rejected below, and any other value decides which grant
                    ' and prior-year rows the next deletes remove.
                    dbCom.Fill(createSQL_KakuteiRecordHenkouKoufuGet(g_iSchoolSerialNo),
                                dtJksHistoryInfo)

                    'ヒットしたら値を更新
                    If dtJksHistoryInfo.Rows.Count > 0 Then
                        ' The column value is converted to Integer implicitly; a DBNull here would
                        ' throw and reach the rollback handler.
                        iKoufuTimes = dtJksHistoryInfo.Rows(0)("APPLY_TIMES")
                    End If

                    If iKoufuTimes = 0 Then


                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        'クリアする
                        dbCom.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False

                    End If

                    ' Deletes run in this fixed order before the per-application loop. All of them
                    ' share the open transaction, so a failure in any later step undoes these as
                    ' well.
                    dbCom.Execute(createSQL_DeleteSt())

                    dbCom.Execute(createSQL_DeleteKoufuInfo(iKoufuTimes))

                    dbCom.Execute(createSQL_DeleteKanendoSikyuInfo(iKoufuTimes))

                    Dim dtShinseiInfo As DataTable
                    dtShinseiInfo = New DataTable()
                    '新テーブルから再取得
                    dbCom.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo),
                               dtShinseiInfo)

                    ' For each application, four deletes run with the same certification ID and
                    ' serial number pair. With no rows the loop does nothing and the cancel still
                    ' commits.
                    For Each dr As DataRow In dtShinseiInfo.Rows
                        Dim strShinseiId As String = dr("CERTIFICATION_ID")
                        Dim iShinseiNO As Integer = dr("SERIAL_NUMBER")
                        dbCom.Execute(createSQL_DeleteShinseiInfo(strShinseiId, iShinseiNO))
                        dbCom.Execute(createSQL_DeleteKojinKoufuInfo(strShinseiId, iShinseiNO))
                        dbCom.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strShinseiId, iShinseiNO))

                        dbCom.Execute(createSQL_DeleteKakuteiRecord(strShinseiId, iShinseiNO))

                    Next

                    ' The display is reset inside the Try before Commit, so an exception from
                    ' clearDispData or dispParts also rolls back the deletes.
                    g_iDispMode = enDispMode.eDefault
                    clearDispData()
                    '初期表示の時はタブを開かない
                    dispParts(Me.g_iDispMode)
                    ' The CSV is removed and the success message shown only after Commit returns,
                    ' so a failed commit leaves the file in place for the handler below.
                    dbCom.Commit()

                    'キャンセルCSVファイル削除
                    clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                    '成功メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Catch ex As Exception

                    'ロールバック
                    dbCom.Rollback()

                    'キャンセルCSVファイル削除
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)

                    'サーバーエラー
                    Throw ex

                Finally
                    ' Close runs on every exit path from the inner Try, including the early Return
                    ' False branches and rethrown exceptions, before the Using block disposes
                    ' dbCom.
                    dbCom.Close()
                End Try

            End Using

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認" & " ]dataCancel：終了", Nothing)
        End Try
        ' Reached only when no check returned False and no exception escaped.
        Return True

    End Function
    ''' <summary>
    ''' Builds the base-ledger query for the given display mode. eCsvIn selects by the ledger state
    ''' table. eDecide and eDisp select through the application, personal grant and state tables for
    ''' one school serial. Any other mode appends nothing and returns an empty string. Both branches
    ''' add the SQLite ROWID of T_JKSDAITYO_BASE as ROW_ID and sort by certification ID.
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, iSchoolSerialNo As Integer) As String

        Try
            Dim strSQL As New StringBuilder

            If iDispMode = enDispMode.eCsvIn Then

                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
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
                ' School keys and the processing year are placed directly inside quoted literals,
                ' so the year Integer is compared as text, for example TARGET_YEAR = '28' when the
                ' year field holds 28.
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' A row qualifies when any one of the twelve JUKYU_STATE columns holds one of the
                ' four listed codes. The parenthesised OR group is ANDed with the school and year
                ' filters, so adding a column means extending this group in both eCsvIn queries.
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
                strSQL.AppendLine("      ,'22'))) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then

                ' The joins are nested with parentheses. The base ledger joins the application
                ' info by certification ID, then the personal grant info by certification ID, then
                ' the state table by school serial number.
                strSQL.AppendLine("SELECT ")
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
                ' Because the state table is joined on the application's school serial, the school
                ' and year filters below apply to the state row and not to the ledger row.
                strSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' Only the personal grant row whose APPLY_TIMES equals the application's serial
                ' number is kept, so each application pairs with its matching grant record rather
                ' than every grant for that ID.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' The serial is written as a quoted literal; a parameter of 5 produces
                ' SCHOOL_SERIAL_NUMBER = '5'.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds the ledger-detail query with the same mode split, joins and filters as
    ''' createSQL_SelectJksDaityo_Base, and likewise returns an empty string for any other mode. Its
    ''' ROW_ID is also the base row's ROWID, so detail rows carry the same key as the base rows
    ''' returned by the other builder.
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer, iSchoolSerialNo As Integer) As String

        Try
            Dim strSQL As New StringBuilder

            If iDispMode = enDispMode.eCsvIn Then

                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("          T_JKSDAITYO_BASE")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_JKSDAITYO_STATE")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                ' Although this is a LEFT JOIN, the WHERE clause below tests
                ' T_JKSDAITYO_DETAIL.TARGET_YEAR, so base rows with no detail row for the
                ' processing year are not returned. A certification ID with several detail rows
                ' for that year returns one row per detail row.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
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
                ' This year filter on the detail table is what limits the detail rows to the
                ' processing year; the state table year filter above applies only to the ledger
                ' state.
                strSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then

                strSQL.AppendLine("SELECT ")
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
                ' The detail table is joined last, outside the nested inner joins, on the base
                ' ledger's certification ID.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
                ' As in the eCsvIn branch, this detail year test in WHERE removes base rows with
                ' no detail row for the processing year.
                strSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the query for every column of the state rows matching the current school keys, the
    ''' processing year and the given school serial. No SYORI_KBN or STATUS filter is applied here,
    ''' unlike the two aggregate queries below.
    ''' </summary>
    Private Function createSQL_SelectStateManageBySchoolSerialNo(ByVal pIntSchoolSerialNo As Integer) As String

        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  T_STATE_MANAGE.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The Integer is concatenated into a quoted literal, so 7 becomes SERIAL_NUMBER = '7'.
            strSQL.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '学生シリアルMAXの処理状態取得SQL
    Private Function createSQL_JksStateGetTouroku() As String

        Try
            Dim strSQL As New StringBuilder

            ' Returns the highest state serial number for the current school and processing year
            ' among rows with SYORI_KBN '09' and STATUS '2'. dataCancel compares this value with
            ' the CSV serial before anything is deleted.
            strSQL.AppendLine("SELECT ")
            ' IFNULL turns the NULL that MAX gives over no rows into 0. That ensures one row is
            ' always returned, and 0 is the value dataCancel treats as no serial available.
            strSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            strSQL.AppendLine("( ")
            ' The prefecture and school type pass through clsDBCommon.RpKg before insertion, while
            ' the code, course and year are concatenated unchanged.
            strSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            strSQL.AppendLine("  AND SYORI_KBN   = '09' ")
            strSQL.AppendLine("  AND STATUS      = '2' ")
            strSQL.AppendLine(") ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest MODIFY_TIMES for one school serial under the same school, year,
    ''' SYORI_KBN and STATUS filters as createSQL_JksStateGetTouroku, as a single row in the
    ''' MDFY_MAX column.
    ''' </summary>
    Private Function createSQL_ModifyMaxGet(ByVal p_strSchoolSerialNo As String) As String

        Try
            Dim strSQL As New StringBuilder
            strSQL.AppendLine("SELECT ")
            ' As with the serial query, IFNULL yields 0 instead of NULL when no row matches, so
            ' the result always has one row.
            strSQL.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND COURSE  = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' The serial arrives as a String and is inserted without conversion or RpKg, so the
            ' caller must pass the digits as they should appear inside the quotes.
            strSQL.AppendLine("  AND SERIAL_NUMBER = '" & p_strSchoolSerialNo & "' ")
            strSQL.AppendLine("  AND SYORI_KBN = '09' ")
            strSQL.AppendLine("  AND STATUS = '2' ")
            strSQL.AppendLine(") ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function


End Class
