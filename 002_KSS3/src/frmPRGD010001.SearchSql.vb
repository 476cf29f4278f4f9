' Cancels a bulk ministry submission for the current school and year, and builds the SQL strings
' the form uses to read its records. dataCancel reads the CSV named by the caller and stores the
' school serial number and modify count from its first row in form-level globals. It then checks
' that serial against the T_STATE_MANAGE values returned by createSQL_JksStateGetTouroku and
' createSQL_JksStateMaxGet, and deletes the linked rows inside one transaction. Every SELECT
' builder filters by school keys held in clsDefine, so those keys must be set before any query is
' built. The two T_JKSDAITYO builders return a different join for each display mode, and an empty
' string for any other mode.
Option Explicit On
Imports System.Text

Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    '   フォームＩＤ

    '   CSVファイルフルパス


    ''' <summary>
    ''' データキャンセルドメイン
    ''' </summary>
    ''' <param name="p_strFileName">対象のファイル名</param>
    ''' <returns>True:正常終了、 False:異常終了</returns>
    ''' <remarks></remarks>
    Private Function dataCancel(ByVal p_strFileName As String) As Boolean

        ' Both values are passed to InputCSV and then shown in the MSG_005 warning, so whatever
        ' InputCSV leaves in them is what the user sees.
        Dim iErrCode As Integer = 0
        Dim strErrItemName As String = String.Empty
        Dim tfStatus As Boolean = False

        ' The outer Try exists so that its Finally writes the end trace on every exit: the early
        ' Return False paths, the success path and rethrown exceptions alike.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]dataCancel：開始", Nothing)

            ' The CSV stage touches no database, so this inner handler only rethrows and has
            ' nothing to roll back.
            Try
                '***********************************************************************
                '  ＣＳＶをデータテーブルに取込
                '***********************************************************************
                Dim ALTable As ArrayList = New ArrayList

                ' ALTable receives one parsed element per CSV row. Those elements are read
                ' late-bound below through strSinSeiKai and strSyuuseiKai, so the element type
                ' InputCSV produces must expose members with those names.
                tfStatus = clsCsvCommon.InputCSV(11, _
                                                 p_strFileName, ALTable, _
                                                 iErrCode, strErrItemName)

                If tfStatus = True Then
                    ' At least three rows are required even though only row 0 is read. A two-row
                    ' file gets MSG_005 and returns False before any database work, and the CSV is
                    ' left in place on this path.
                    If CType(ALTable.Count, Integer) >= 3 Then

                        ' ２:交付済みデータ対象にした時に３行目のデータを参照する必要有を省略
                        '     →学校申請段階で仮に文部省提出データのみで更新されたデータを対象としないよう
                        '       するための処理であったが、一括文部省提出ＣＳＶ入力時に「更新項目が存在する：この項目を
                        '       更新項目とする」を選択した場合に問題が発生するため処理を省略する

                        Dim i64TempNo As Int64 = 0
                        ' The globals are reset before parsing so that a value left by an earlier
                        ' call cannot carry over when the CSV field is not numeric.
                        g_iCsvSchoolSerialNo = 0
                        g_iSchoolSerialNo = 0
                        ' Only the first CSV row is read. The parsed value goes to
                        ' g_iSchoolSerialNo, which every check below compares against. If parsing
                        ' fails, it stays at 0 and the serial checks below reject it. CType throws
                        ' OverflowException for a number outside the Integer range.
                        If Int64.TryParse(ALTable(0).strSinSeiKai, i64TempNo) = True Then
                            g_iSchoolSerialNo = CType(i64TempNo, Integer)
                        End If
                        ' The modify count comes from the same first row and follows the same
                        ' rule: it stays 0 when the field does not parse. This method does not
                        ' check it any further.
                        g_iCsvModifyNo = 0
                        If Int64.TryParse(ALTable(0).strSyuuseiKai, i64TempNo) = True Then
                            g_iCsvModifyNo = CType(i64TempNo, Integer)
                        End If
                    Else
                        ' This is the same warning as a failed read. Returning here leaves the
                        ' database unopened and the CSV file where it is.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iErrCode.ToString(), strErrItemName, _
                                                                                ""), _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    ' A failed read shows the error code and item name reported by InputCSV.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iErrCode.ToString(), strErrItemName, _
                                                                            ""), _
                                                    MessageBoxIcon.Warning, MessageBoxButtons.OK, _
                                                    MessageBoxDefaultButton.Button1)
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try

            '***********************************************************************
            '  対象データの取得
            '***********************************************************************
            Using objDcm As New clsDBCommon
                ' Using disposes the connection object. The inner Try makes every exception roll
                ' back the transaction, and its Finally closes the database on all paths.
                Try
                    Dim objTable As New DataTable
                    Dim dtST As DataTable       ' 確定レコード
                    Dim dtSM As DataTable       ' 申請情報

                    objDcm.Open(g_strSchoolFile)        ' 大臣ＤＢオープン
                    ' Everything from here to Commit runs in one transaction. Each rejection below
                    ' rolls back, removes the CSV folder and returns False, so a rejected file
                    ' cannot be retried without being supplied again.
                    objDcm.BeginTransaction()           ' トランザクション開始

                    ' 学校状態管理（登録）を取得
                    objTable.Clear()
                    ' The query wraps MAX in IFNULL and uses no GROUP BY, so it always returns
                    ' exactly one row and Rows(0) is safe to read. The value 0 means no matching
                    ' state row exists.
                    objDcm.Fill(createSQL_JksStateGetTouroku(), objTable)

                    ' DB学校管理シリアル番号 が 0 or DB学校管理シリアル番号 < CSV学校管理シリアル番号 の場合、エラー
                    Dim iSerialNo As Integer
                    iSerialNo = CType(objTable.Rows(0)("SERIAL_NUMBER"), Integer)

                    ' Worked example: with registered serial 5 and CSV serial 6, the check 5 < 6
                    ' gives MSG_021. With registered serial 0, MSG_021 is shown whatever the CSV
                    ' holds.
                    If iSerialNo = 0 OrElse iSerialNo < g_iSchoolSerialNo Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Nothing has been written yet. The rollback simply ends the open
                        ' transaction before Finally closes the database.
                        objDcm.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False
                    End If

                    ' DB学校管理シリアル番号 > CSV学校管理シリアル番号 の場合、照会以降の操作の場合、エラー
                    If iSerialNo > g_iSchoolSerialNo Then
                        ' Worked example: with registered serial 5 and CSV serial 4, MSG_020 is
                        ' shown. Once this check and the previous one pass, the registered serial
                        ' equals the CSV serial.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        objDcm.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False
                    End If

                    ' 学校状態管理（最大）を取得
                    objTable.Clear()
                    ' The objTable.Clear() call just before this line is required. Fill appends to
                    ' the existing table, so without Clear, Rows(0) would still hold the
                    ' registration serial read above.
                    objDcm.Fill(createSQL_JksStateMaxGet(), objTable)

                    ' DB学校管理シリアル番号 と CSV学校管理シリアル番号 が異なる場合、エラー
                    iSerialNo = CType(objTable.Rows(0)("SERIAL_NUMBER"), Integer)
                    ' The serial from createSQL_JksStateMaxGet must also equal the CSV serial. For
                    ' example, with registered 5 and CSV 5 but this query returning 6, MSG_020 is
                    ' shown and nothing is deleted.
                    If iSerialNo <> g_iSchoolSerialNo Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        objDcm.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False
                    End If


                    ' 確定レコードを取得
                    dtST = New DataTable
                    ' The value starts at 1, so when createSQL_KakuteiRecordKoufuGet returns no
                    ' rows, deletion goes ahead with apply count 1. Only the first returned row is
                    ' read.
                    Dim iApplyTimes As Integer = 1
                    objDcm.Fill(createSQL_KakuteiRecordKoufuGet(g_iSchoolSerialNo), dtST)

                    If dtST.Rows.Count > 0 Then
                        ' A DBNull in APPLY_TIMES makes CType throw, which sends control to the
                        ' Catch that rolls back.
                        iApplyTimes = CType(dtST.Rows(0)("APPLY_TIMES"), Integer)
                    End If

                    ' Only an explicit APPLY_TIMES of 0 in the first row is rejected here, with
                    ' the same MSG_021 as a missing registration.
                    If iApplyTimes = 0 Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        objDcm.Rollback()
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        Return False
                    End If

                    ' 交付状態テーブルから削除
                    objDcm.Execute(createSQL_DeleteSt())
                    ' 交付情報テーブルから削除
                    objDcm.Execute(createSQL_DeleteKoufuInfo(iApplyTimes))
                    ' 個人別交付額情報テーブルから削除
                    objDcm.Execute(createSQL_DeleteKanendoSikyuInfo(iApplyTimes))
                    ' 申請情報を一括文部省提出で取得
                    dtSM = New DataTable
                    ' The state, grant-info and multi-year rows are deleted before this SELECT,
                    ' using iApplyTimes where given. The application rows fetched here belong to
                    ' the CSV serial, and each one drives the per-row deletes in the loop.
                    objDcm.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo), dtSM)

                    ' Each application row produces four deletes keyed by its certification ID and
                    ' its own serial number. If no rows come back, the loop is skipped and the
                    ' earlier deletes are still committed.
                    For Each dr As DataRow In dtSM.Rows
                        ' A DBNull in CERTIFICATION_ID or SERIAL_NUMBER makes CType throw, which
                        ' rolls back every delete already run in this transaction.
                        Dim strShinseiID As String = CType(dr.Item("CERTIFICATION_ID"), String)
                        Dim iSerialNumber As Integer = CType(dr.Item("SERIAL_NUMBER"), Integer)

                        ' 申請情報
                        objDcm.Execute(createSQL_DeleteShinseiInfo(strShinseiID, iSerialNumber))

                        ' 個人交付依頼情報テーブル
                        objDcm.Execute(createSQL_DeleteKojinKoufuInfo(strShinseiID, iSerialNumber))

                        '個人交付額情報テーブル
                        objDcm.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strShinseiID, iSerialNumber))

                        ' 文部省提出レコードをクリア
                        objDcm.Execute(createSQL_DeleteKakuteiRecord(strShinseiID, iSerialNumber))
                    Next

                    '      画面を初期化（照会モードへ）
                    g_iDispMode = C_INPUT_MODE
                    ' The screen is reset before Commit and inside the Try. An exception from
                    ' clearDispData or dispParts therefore also rolls back all the deletes above.
                    clearDispData()
                    dispParts(g_iDispMode)

                    '   トランザクションコミット
                    objDcm.Commit()

                    'フォルダごと削除
                    clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                    ' The success message appears only after Commit and the folder removal have
                    ' both completed.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", "", "", ""), _
                                                        MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return True

                Catch ex As Exception
                    ' Any exception rolls back, then deletes the file named by the global
                    ' g_strCsvFullFileName rather than removing the folder of p_strFileName, and
                    ' rethrows to the outer handler.
                    objDcm.Rollback()
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)
                    Throw ex
                Finally
                    ' データベースのクローズ
                    objDcm.Close()
                End Try

            End Using

        Catch ex As Exception

            ' 上位へスロー
            Throw ex
        Finally
            ' The end trace pairs with the start trace written at entry and is logged whether the
            ' method returns or throws.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]dataCancel：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 対象データ取得用ＳＱＬ作成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <param name="iSchoolSerialNo">学校シリアル番号</param>
    ''' <returns>対象データ取得用ＳＱＬ</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        ' The handler only rethrows. Building the string itself reads only clsDefine values and
        ' the two parameters.
        Try
            Dim stbSQL As New System.Text.StringBuilder

            ' Entry mode joins T_JKSDAITYO_BASE to T_JKSDAITYO_STATE by certification ID and
            ' returns every base column. The base ROWID is added as ROW_ID, and iSchoolSerialNo is
            ' not used in this mode.
            If iDispMode = C_ENTRY_MODE Then
                stbSQL.AppendLine("SELECT ")
                stbSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                stbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stbSQL.AppendLine("FROM ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("    ( ")
                stbSQL.AppendLine("        T_JKSDAITYO_BASE")
                stbSQL.AppendLine("      INNER JOIN ")
                stbSQL.AppendLine("        T_JKSDAITYO_STATE")
                stbSQL.AppendLine("      ON ")
                stbSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stbSQL.AppendLine("    ) ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("WHERE ")
                stbSQL.AppendLine("  ( ")
                ' School keys are inserted straight from clsDefine as quoted literals. The
                ' processing year is an Integer turned into text by &; for example, 26 becomes
                ' '26'.
                stbSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                ' A row qualifies when any of the twelve columns JUKYU_STATE_1 to JUKYU_STATE_12
                ' holds '2', '11', '21' or '22'. For example, a row whose JUKYU_STATE_4 is '21' is
                ' returned even if every other state column holds a value outside that set.
                stbSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stbSQL.AppendLine("      '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22'))) ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("ORDER BY ")
                stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf iDispMode = C_REPORT_MODE OrElse iDispMode = C_DISP_MODE Then

                ' Report and display modes start from the applications in T_SHINSEIINFO, with
                ' their personal request rows and their T_STATE_MANAGE row, instead of the state
                ' table used in entry mode.
                stbSQL.AppendLine("SELECT ")
                stbSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
                stbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stbSQL.AppendLine("FROM ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("    ( ")
                stbSQL.AppendLine("        ( ")
                stbSQL.AppendLine("          T_JKSDAITYO_BASE")
                stbSQL.AppendLine("            INNER JOIN ")
                stbSQL.AppendLine("              T_SHINSEIINFO")
                stbSQL.AppendLine("            ON ")
                stbSQL.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stbSQL.AppendLine("        ) ")
                stbSQL.AppendLine("        INNER JOIN ")
                stbSQL.AppendLine("          T_KOJINKOUFUINFO ")
                stbSQL.AppendLine("        ON ")
                stbSQL.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stbSQL.AppendLine("    ) ")
                stbSQL.AppendLine("    INNER JOIN ")
                stbSQL.AppendLine("        T_STATE_MANAGE")
                stbSQL.AppendLine("      ON ")
                stbSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("WHERE ")
                stbSQL.AppendLine("  ( ")
                ' Here the school keys, including the prefecture code, are matched on
                ' T_STATE_MANAGE rather than on the base table.
                stbSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' This condition pairs each application with the personal request row whose
                ' APPLY_TIMES equals the application's SERIAL_NUMBER. Other request rows for the
                ' same certification are dropped.
                stbSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                stbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '08') ")
                ' The school serial number is compared as a quoted literal; for example, 5 becomes
                ' '5'.
                stbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("ORDER BY ")
                stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' For a mode other than entry, report or display, nothing was appended and an empty
            ' string is returned.
            Return stbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 対象データ（大臣申請）取得用ＳＱＬ作成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <returns>対象データ取得用ＳＱＬ</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer) As String
        ' Like the base builder, this handler only rethrows.
        Try
            Dim stbSQL As New System.Text.StringBuilder

            ' Entry mode repeats the base entry filters but returns T_JKSDAITYO_DETAIL columns
            ' plus the base ROWID as ROW_ID. Both builders sort by CERTIFICATION_ID, so their rows
            ' can be matched by ROW_ID.
            If iDispMode = C_ENTRY_MODE Then
                stbSQL.AppendLine("SELECT ")
                stbSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                stbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stbSQL.AppendLine("FROM ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("          T_JKSDAITYO_BASE")
                stbSQL.AppendLine("      INNER JOIN ")
                stbSQL.AppendLine("        T_JKSDAITYO_STATE")
                stbSQL.AppendLine("      ON ")
                stbSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stbSQL.AppendLine("    ) ")
                ' Although this is a LEFT JOIN, the WHERE clause tests
                ' T_JKSDAITYO_DETAIL.TARGET_YEAR. A base row with no detail row for the processing
                ' year has NULL there and is excluded.
                stbSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stbSQL.AppendLine("    ON ")
                stbSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stbSQL.AppendLine(" ")
                stbSQL.AppendLine("WHERE ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stbSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22')) ")
                stbSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stbSQL.AppendLine("       '2' ")
                stbSQL.AppendLine("      ,'11' ")
                stbSQL.AppendLine("      ,'21' ")
                stbSQL.AppendLine("      ,'22'))) ")
                stbSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("ORDER BY ")
                stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ElseIf iDispMode = C_REPORT_MODE OrElse iDispMode = C_DISP_MODE Then

                ' Unlike the base builder, the report and display query takes no school serial
                ' number. It returns detail rows for all '08' applications that match the school
                ' keys and year, whatever their serial.
                stbSQL.AppendLine("SELECT ")
                stbSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                stbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stbSQL.AppendLine("FROM ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("    ( ")
                stbSQL.AppendLine("      ( ")
                stbSQL.AppendLine("        T_JKSDAITYO_BASE")
                stbSQL.AppendLine("          INNER JOIN ")
                stbSQL.AppendLine("            T_SHINSEIINFO")
                stbSQL.AppendLine("          ON ")
                stbSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stbSQL.AppendLine("      ) ")
                stbSQL.AppendLine("      INNER JOIN ")
                stbSQL.AppendLine("        T_KOJINKOUFUINFO ")
                stbSQL.AppendLine("      ON ")
                stbSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stbSQL.AppendLine("    ) ")
                stbSQL.AppendLine("    INNER JOIN ")
                stbSQL.AppendLine("      T_STATE_MANAGE")
                stbSQL.AppendLine("    ON ")
                stbSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stbSQL.AppendLine("    ON ")
                stbSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stbSQL.AppendLine(" ")
                stbSQL.AppendLine("WHERE ")
                stbSQL.AppendLine("  ( ")
                stbSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                stbSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' The application type and serial-to-apply-times pairing match the base query's
                ' filters, so the two result sets are drawn from the same applications apart from
                ' the serial filter.
                stbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                stbSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' The detail year test again turns the LEFT JOIN into a match that requires a
                ' detail row for the processing year.
                stbSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stbSQL.AppendLine("  ) ")
                stbSQL.AppendLine("ORDER BY ")
                stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' Any other mode returns an empty string.
            Return stbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 学校管理シリアル番号の取得用SQL作成
    ''' </summary>
    ''' <param name="pIntSchoolSerialNo">学校管理シリアル番号</param>
    ''' <returns>学校管理シリアル番号取得用SQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectStateManageBySchoolSerialNo(ByVal pIntSchoolSerialNo As Integer) As String
        ' The result holds every column of the T_STATE_MANAGE rows for the school keys, processing
        ' year and the given serial. The serial is compared as a quoted literal.
        Try
            Dim stbSQL As New System.Text.StringBuilder

            stbSQL.AppendLine("SELECT ")
            stbSQL.AppendLine("  T_STATE_MANAGE.* ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_STATE_MANAGE ")
            stbSQL.AppendLine("WHERE ")
            stbSQL.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            stbSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            stbSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            stbSQL.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            stbSQL.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            stbSQL.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")

            Return stbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 現在処理途中の状態登録のシリアル管理番号を取得する（状態のみでデータが出来てる等）
    ''' </summary>
    ''' <returns>シリアル管理点番号取得</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2015/01/30  新規作成
    ''' </history>
    Private Function createSQL_JksStateGetTouroku() As String
        ' The query always yields one row with column SERIAL_NUMBER, holding 0 when no state row
        ' matches. dataCancel relies on that single row to read Rows(0) and treats 0 as nothing to
        ' cancel.
        Try
            Dim stbSQL As New System.Text.StringBuilder
            stbSQL.AppendLine("SELECT ")
            stbSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_STATE_MANAGE")
            stbSQL.AppendLine("WHERE  ")
            stbSQL.AppendLine("( ")
            ' Only the prefecture code and school type are passed through clsDBCommon.RpKg before
            ' quoting. School ID, course and year are inserted as they are.
            stbSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            stbSQL.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            stbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            ' Only rows with SYORI_KBN '08' and STATUS '2' count toward the maximum. State rows
            ' with any other status are ignored, so the result can be lower than the overall
            ' maximum serial.
            stbSQL.AppendLine("  AND SYORI_KBN   = '08' ")
            stbSQL.AppendLine("  AND STATUS      = '2' ")
            stbSQL.AppendLine(") ")

            Return stbSQL.ToString             ' シリアル管理番号

        Catch ex As Exception

            ' 上位へスロー
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 現在、処理途中の修正回数を取得するSQL作成
    ''' </summary>
    ''' <returns>処理途中の修正回数最大値取得SQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_ModifyMaxGet() As String
        ' The filters are the same as in createSQL_JksStateGetTouroku, but the query takes the
        ' highest MODIFY_TIMES instead of the serial.
        Try
            Dim stbSQL As New System.Text.StringBuilder

            stbSQL.AppendLine("SELECT ")
            ' Callers must read the column MDFY_MAX. IFNULL makes the single returned row hold 0
            ' when no state row matches.
            stbSQL.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_STATE_MANAGE")
            stbSQL.AppendLine("WHERE ")
            stbSQL.AppendLine("( ")
            stbSQL.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            stbSQL.AppendLine("  AND COURSE  = '" & clsDefine._strSchoolCource & "' ")
            stbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            stbSQL.AppendLine("  AND SYORI_KBN = '08' ")
            stbSQL.AppendLine("  AND STATUS = '2' ")
            stbSQL.AppendLine(") ")

            Return stbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
