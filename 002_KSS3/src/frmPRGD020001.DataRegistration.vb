' Imports into a school database the change-grant application that is held in the shared dataset
' g_dstData, and checks that the document number field has been filled in. dataInsert opens the
' database at g_strSchoolFile and does all its reads and writes in one transaction. It returns
' early with a rollback when the user cancels a re-import, when an imported CSV carries an older
' update number, or when an application's certification ID has no matching total row. Otherwise it
' replaces earlier rows on a re-import, inserts the header, per-person and confirmation rows, then
' reloads the screen, writes the CSV and commits. chkDispData is a separate guard that returns
' False, after a warning, when the document number is empty.
Imports GrapeCity.ActiveReports
Imports KssCommonLibrary
Imports System.Data.SQLite


Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

#Region "字段定数定义"
    '-------------------------------------------------------------------------------
    '　定数定義
    '-------------------------------------------------------------------------------
    'フォームＩＤ

#End Region

#Region "変数定義"
    '-------------------------------------------------------------------------------
    '　変数定義
    '-------------------------------------------------------------------------------
    '取込データを格納するＤａｔａｓｅｔ

    '表示モード

    '帳票用にParamを渡す為の変数

    '学校用データベース名

    'ＣＳＶファイル名（フルパス）

    '確定フラグ

    '学校指導室連番

    '更新番号

    'CSVファイル：更新番号

    '文書番号

#End Region

#Region "データ処理(登録処理) - dataInsert"
    '***************************************************************************
    '機能：データ処理(登録処理) - dataInsert
    '
    '返り値：0 - 正常終了
    '           1 - データベース未登録の認定番号が含まれている
    '           2 - ｷｬﾝｾﾙ（データ更新が発生する）
    '           3 - CSVファイルの学校は学校指導室にて後に更新されて、画面の設定は取込に当てはまらない 
    '       以下、Throw時の設定 - Exception
    '
    '機能説明：交付内容の取込状況を制御テーブルへ登録する
    '
    '備考：
    '***************************************************************************
    Private Function dataInsert(ByVal iDispMode As Integer) As Integer

        ' Every Return below assigns iRtn just before it: 0 for success, 1 for unregistered IDs, 2
        ' for cancel, 3 for a stale CSV. The initial 1 is therefore never returned on its own.
        Dim iRtn As Integer = 1

        '前後処理（ログの記録）
        Try
            ' The matching end entry is written in the outer Finally, so it is logged on early
            ' returns and on exceptions alike.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]dataInsert：開始")

            'データベースをOPEN
            Using dbKss3 As New clsDBCommon()

                ' On an exception, this Catch rolls back and deletes the CSV file. Early Returns
                ' bypass the Catch, but the Finally still closes the database.
                Try
                    ' Stays True for a first import. It becomes False only when the stored serial
                    ' matches the current school and the user confirms, and that switches on every
                    ' delete step further down.
                    Dim blnNotExist As Boolean = True
                    '取込状況を格納するＤｔＢｌ
                    Dim dtTorikomi As New DataTable

                    '学校用ＤＢをOPEN
                    dbKss3.Open(g_strSchoolFile)

                    '学校用ＤＢのトランザクション開始
                    dbKss3.BeginTransaction()

                    '今回付与申請回数を取得
                    Dim iApplyTimes As Integer = g_dstData.Tables("T_KOUFUINFO").Rows(0)("APPLY_TIMES")

                    '取込状況取得
                    dtTorikomi.Clear()
                    ' Rows(0) is read without a count check, so the query must return at least one
                    ' row; per the comment below, a SERIAL_NUMBER of 0 means nothing has been
                    ' imported.
                    dbKss3.Fill(createSQL_JksStateGetTouroku(), dtTorikomi)

                    '0以外の場合には既に取込済みを表す
                    Dim iTorikomiSeq As Integer = dtTorikomi.Rows(0)("SERIAL_NUMBER")

                    ' Both conditions must hold. For example, stored 5 with current school 5 asks
                    ' to overwrite, while stored 5 with current school 7 is treated as a fresh
                    ' import and deletes nothing.
                    If iTorikomiSeq > 0 AndAlso iTorikomiSeq = g_iSchoolSerialNo Then
                        'CSVファイルの学校は格納DBにおける学校も同じ場合、既に取込済みを表す
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011"), _
                                                        MessageBoxIcon.Question, _
                                                        MessageBoxButtons.OKCancel, _
                                                         MessageBoxDefaultButton.Button2) _
                                                         = DialogResult.Cancel Then

                            'ロールバック
                            dbKss3.Rollback()
                            ' Nothing has been written in the transaction yet, so the rollback
                            ' only ends it before 2 is returned.
                            iRtn = 2

                            Return iRtn
                        End If

                        'DELETEのＳＱＬ文は発生する
                        blnNotExist = False

                    End If
                    '帳票出力後データ更新された学校は変更交付申請の内容を取り込む時、更新番号を確認する
                    Dim dtModifyMaxNo As DataTable = New DataTable
                    ' Reads the largest update number stored for this school serial. That value is
                    ' used only for the comparison below and is then replaced by the CSV's number.
                    dbKss3.Fill(createSQL_ModifyMaxGet(g_iSchoolSerialNo), dtModifyMaxNo)

                    '学校用ＤＢにおいて最大更新番号を取得する
                    g_iModifyNo = dtModifyMaxNo.Rows(0).Item("MDFY_MAX")

                    'CSVファイルの更新番号は学校用ＤＢにおける更新番号を比べて、CSVファイルの更新番号が小さい場合、取込を拒絶する  
                    'かつ関連データをロールバックする
                    If iDispMode = enDispMode.eCsvIn AndAlso g_iCsvModifyNo < g_iModifyNo Then
                        ' Applies only in CSV-import mode. For example, CSV 2 against stored 3 is
                        ' rejected with 3, while equal numbers pass. In other modes g_iModifyNo is
                        ' still overwritten with g_iCsvModifyNo.
                        dbKss3.Rollback()
                        iRtn = 3
                        Return iRtn
                    End If

                    '今回の更新番号を学校用ＤＢにおける更新番号に代入する
                    g_iModifyNo = g_iCsvModifyNo

                    ' These deletes take the same iApplyTimes as the later inserts and run before
                    ' createSQL_InsertSt. A re-import therefore removes the earlier header rows
                    ' before new ones are added.
                    If blnNotExist = False Then
                        '存在すれば、制御テーブルから該当データを削除する
                        'ＤＥＬＥＴＥのＳＱＬ分を実行
                        dbKss3.Execute(createSQL_DeleteSt())
                        'ＤＥＬＥＴＥのＳＱＬ分を実行
                        dbKss3.Execute(createSQL_DeleteKoufuInfo(iApplyTimes))
                        'ＤＥＬＥＴＥのＳＱＬ分を実行
                        dbKss3.Execute(createSQL_DeleteKanendoSikyuInfo(iApplyTimes))
                    End If

                    '制御テーブルへｉｎｓｅｒｔ
                    dbKss3.Execute(createSQL_InsertSt())

                    'CSVファイルに指定の認定番号がデータベース存在するかを確認するフラグ
                    Dim blnExist As Boolean = False

                    '存在しない認定番号が記録する駆動配列
                    Dim arrayNotExist As New ArrayList

                    'データベース存在しない認定番号を確認する
                    For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                        ' The check is made against the in-memory table T_KOJINKOUFUGOKEIINFO. All
                        ' unmatched IDs are collected before any per-person write, so one message
                        ' can report them together.
                        Dim strCertificationID As String = CStr(drShinseiInfo("CERTIFICATION_ID"))

                        '指定の認定番号より検索す
                        If g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCertificationID & "'").Length <= 0 Then
                            'データベース存在しない場合
                            '存在しない場合、以降の処理が実行しない
                            blnExist = True
                            'データベース存在しない認定番号を記録する
                            arrayNotExist.Add(strCertificationID)
                        End If
                    Next

                    'データベース存在しない場合
                    If blnExist Then

                        '存在しない認定番号を記録する数字が大きい場合に、複数人に対して適切に提示する機能
                        Dim strCertificationIdList As String = String.Empty 'ログ出力のため
                        ' Three strings are built from the same list: the full list for the log,
                        ' the first entries for the dialog, and a suffix that gives the total.
                        Dim strCertificationIdTooltip As String = String.Empty 'メッセージ表示のため
                        Dim strCertificationIdOtherDescription As String = String.Empty '他のメッセージの表示のため

                        ' This is always true here, because blnExist is set only when an ID is
                        ' added to arrayNotExist.
                        If arrayNotExist.Count > 0 Then

                            ' Each entry is prefixed with vbCrLf. For example, with a display
                            ' limit of 3 and 5 missing IDs, the dialog gets the first 3 IDs, the
                            ' log gets all 5, and the suffix becomes three "・" lines, "、他" and
                            ' "全5名".
                            For i As Integer = 0 To arrayNotExist.Count - 1

                                '表示件数まで
                                If i <= clsDefine._intMsgDspCertificaionIdCnt - 1 Then

                                    'メッセージ用
                                    strCertificationIdTooltip = strCertificationIdTooltip & vbCrLf & arrayNotExist(i).ToString

                                End If

                                'CSVログ用
                                strCertificationIdList = strCertificationIdList & vbCrLf & arrayNotExist(i).ToString
                            Next

                            ' When the count equals the limit, no dots or "、他" are added, only the
                            ' "全x名" total.
                            If arrayNotExist.Count > clsDefine._intMsgDspCertificaionIdCnt Then
                                '表示件数を超える場合のみ、3個ピリオドを表示
                                For i As Integer = 1 To 3
                                    strCertificationIdOtherDescription = strCertificationIdOtherDescription & "・" & vbCrLf
                                Next
                                strCertificationIdOtherDescription = strCertificationIdOtherDescription & "、他" & vbCrLf
                            End If
                            'なお場合、「全ｘ名」を追加
                            strCertificationIdOtherDescription = strCertificationIdOtherDescription & "全" & arrayNotExist.Count & "名"

                            'CSVログ用
                            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]" & "【ERROR】データベース未登録の認定番号（全" & arrayNotExist.Count & "名）：" & strCertificationIdList)

                            ' MSG_023 receives the shown IDs and the suffix as its two arguments.
                            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", strCertificationIdTooltip, strCertificationIdOtherDescription), _
                                                            MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        End If

                        '作業中テーブルのトランザクションをロールバック
                        dbKss3.Rollback()

                        ' The rollback undoes the header insert and any header deletes already
                        ' executed in this transaction.
                        iRtn = 1
                        Return iRtn
                    End If

                    ' This is a second pass over the same application rows. It runs only after
                    ' every ID has passed the check above.
                    For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                        '機構用変更交付申請ファイル内容を制御テーブルへ登録する
                        Dim strCertificationID As String = CStr(drShinseiInfo("CERTIFICATION_ID"))
                        ' This value is passed to every delete and insert for this person.
                        Dim lngSerialNo As Integer = CInt(drShinseiInfo("SERIAL_NUMBER"))

                        ' These per-person deletes run before the ledger lookup below. On a
                        ' re-import, a person with no T_JKSDAITYO_BASE row therefore has old rows
                        ' removed and nothing inserted.
                        If blnNotExist = False Then

                            '存在すれば、制御テーブルから該当データを削除する
                            'ＤＥＬＥＴＥのＳＱＬ分を実行
                            dbKss3.Execute(createSQL_DeleteShinseiInfo(strCertificationID, lngSerialNo))

                            'ＤＥＬＥＴＥのＳＱＬ分を実行
                            dbKss3.Execute(createSQL_DeleteKojinKoufuInfo(strCertificationID, lngSerialNo))

                            'ＤＥＬＥＴＥのＳＱＬ分を実行
                            dbKss3.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strCertificationID, lngSerialNo))

                            'ＤＥＬＥＴＥのＳＱＬ分を実行
                            dbKss3.Execute(createSQL_DeleteKakuteiRecord(strCertificationID, lngSerialNo))

                        End If
                        '取込用データより該当認定番号の台帳データを検索する
                        Dim TouroRowsArray() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCertificationID & "'")

                        '交付者のデータがある場合
                        If TouroRowsArray.Length > 0 Then

                            '制御テーブルへｉｎｓｅｒｔ
                            dbKss3.Execute(createSQL_InsertShinseiInfo(drShinseiInfo, lngSerialNo))

                            '同一認定番号では個人交付情報を検索する
                            Dim drKoufuInfoArray() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationID & "'")

                            '個人交付情報制御テーブルへｉｎｓｅｒｔ
                            dbKss3.Execute(createSQL_InsertKojinKoufuInfo(drKoufuInfoArray(0), lngSerialNo))

                            '同一認定番号では個人交付合計情報を検索する
                            Dim drGokeiInfoArray() As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCertificationID & "'")

                            '個人交付合計情報制御テーブルへｉｎｓｅｒｔ
                            dbKss3.Execute(createSQL_InsertKojinKoufuGokeiInfo(drGokeiInfoArray(0), lngSerialNo))

                            '確定記録を取得
                            Dim dtCertificationMaxNo As DataTable = New DataTable
                            ' The query takes no arguments and is read again for each person after
                            ' the previous insert in the same transaction. For example, SEQ_MAX 4
                            ' gives 5 for the first person; if the next read returns 5, the next
                            ' person gets 6.
                            dbKss3.Fill(createSQL_KakuteiRecordMaxSeqGet(), dtCertificationMaxNo)

                            '学校用ＤＢにおいて確定記録の最大枝番を取得する
                            Dim iMaxSeq As Integer = dtCertificationMaxNo.Rows(0).Item("SEQ_MAX") + 1 '最大枝番に１を加える


                            '確定記録制御テーブルへｉｎｓｅｒｔ
                            dbKss3.Execute(createSQL_InsertKakuteiRecord(iMaxSeq, strCertificationID, lngSerialNo, iApplyTimes))

                        End If
                    Next

                    '交付情報を制御テーブルへｉｎｓｅｒｔ
                    dbKss3.Execute(createSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTimes))

                    '過年度支給情報を制御テーブルへｉｎｓｅｒｔ
                    dbKss3.Execute(createSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTimes))

                    ' The success message appears before the reload, the CSV output and the
                    ' Commit. An exception after it still rolls everything back and rethrows.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009"), _
                                                        MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    ' Decide mode and report parameter slot 4 are set before the reload, so
                    ' dataSearch and setDispData run in decide mode.
                    g_iDispMode = enDispMode.eDecide '以降の動作を「確認モード」とする
                    g_arReportsParam(4) = g_iSchoolSerialNo

                    '画面クリア
                    clearDispData()

                    '最新データを取得します。
                    g_dstData.AcceptChanges() '更新チェック用
                    ' This reuses the open dbKss3 connection, so the reload happens before Commit,
                    ' on the connection that holds the new rows.
                    dataSearch(dbKss3, g_dstData, g_iDispMode)
                    setDispData(g_iDispMode)

                    ' The flag is set before csvFileOut, which runs inside the transaction. If
                    ' csvFileOut throws, the Catch deletes g_strCsvFullFileName and rolls back.
                    intDecideFlg = 1
                    'CSVファイル作成
                    csvFileOut()

                    'トランザクション終了
                    dbKss3.Commit()

                    ' Success is reported only after Commit has returned without an exception.
                    iRtn = 0

                    '結果
                    '0 - 正常終了
                    Return iRtn

                Catch ex As Exception

                    '例外処理
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)

                    '作業中テーブルのトランザクションをロールバック
                    dbKss3.Rollback()

                    '登録処理に失敗している場合、CSVファイルを削除する
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)

                    '呼び出し元にて捕捉
                    Throw ex

                Finally
                    'データベースのクローズ
                    dbKss3.Close()
                End Try

            End Using

        Catch ex As Exception
            ' Rethrows errors from opening clsDBCommon or from the inner block, and the Finally
            ' still writes the end trace.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]dataInsert：終了")
        End Try

    End Function

#End Region

#Region "チェック処理 - chkDispData"
    '***************************************************************************
    '機能：チェック処理 - chkDispData
    '返り値：True - 成功
    '        False - 必須未入力あり
    '
    '       以下、Throw時の設定 - Exception
    '
    '機能説明：必須チェックのため呼び出し元に返す
    'False:必須未入力
    'True:入力済み
    '備考：
    '***************************************************************************
    Private Function chkDispData() As Boolean

        ' Nothing assigns this variable afterwards, so the function returns True unless the
        ' document number check fails.
        Dim blnRtn As Boolean = True

        ' The end trace in the Finally is written whether the check passes, fails or throws.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]chkDispData：開始")

            '文書番号の未入力チェックを行う
            If clsCommon.CheckSetValue(txtDBunsyoNo.Text) = False Then
                ' CheckSetValue on txtDBunsyoNo.Text decides the result. When it reports no value,
                ' warning MSG_017 is shown before the function returns.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017"), _
                                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' Returning here still runs the Finally, so the end trace is logged.
                Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]chkDispData：終了")
        End Try
        ' Reached only when the document number check passes.
        Return blnRtn

    End Function
#End Region

End Class
