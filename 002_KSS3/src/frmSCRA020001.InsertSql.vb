' Writes a loaded set of certification data from the form's DataSet into the school database as
' one transaction. insertDB first inserts a single T_STATE_MANAGE row keyed by the form's
' iSinseiNo, then walks each T_JKSDAITYO_BASE row. For CERTIFICATE_STATUS "70" it deletes every
' row for that CERTIFICATION_ID from six per-certificate tables; for any other status it deletes
' those rows and re-inserts them from the matching DataSet rows. The CreateSQL_ functions only
' build SQL text by string concatenation, and insertDB executes it through clsDBCommon.
' T_SHINSEIINFO rows carry iSinseiNo as SCHOOL_SERIAL_NUMBER, which is the join key
' CreateSQL_SearchStudentShinsei uses against T_STATE_MANAGE.SERIAL_NUMBER.
Imports System.Text
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDefine

Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

#Region "　定数値定義"
    '-------------------------------------------------------------------------------
    ' 　定数値定義
    '-------------------------------------------------------------------------------
    ' テーブル
#End Region

#Region "　クラス変数宣言"
    '-------------------------------------------------------------------------------
    ' 　クラス変数宣言
    '-------------------------------------------------------------------------------
    ' 出力値設定用データビュー
    ' 読み込んだCSVのファイルパス
    '読み込んだCSVのファイル名

#End Region

#Region "　各種SQL文生成"
    '-------------------------------------------------------------------------------
    ' 　各種SQL文生成
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    ' 機能      : 初めての予定のT_STATE_MANAGE挿入処理。
    ' 返り値    : True=成功、False=失敗
    '-------------------------------------------------------------------------------
    Private Function insertDB() As Boolean
        ' 返り値
        insertDB = False
        ' The outer handler only sees exceptions the inner one cannot catch, such as a failure
        ' constructing clsDBCommon or inside Rollback or Close; those are rethrown to the caller
        ' instead of producing a False return.
        Try
            Using db As New clsDBCommon

                ' Everything from Open to Commit runs in one transaction, so a failure on any
                ' certificate also undoes the T_STATE_MANAGE insert and every certificate already
                ' processed.
                Try
                    ' DB接続
                    db.Open(strSchoolFile)
                    ' The transaction must start before the first Execute, otherwise the
                    ' T_STATE_MANAGE row would persist even when a later certificate fails.
                    db.BeginTransaction()

                    '暫定データST挿入処理を実行
                    db.Execute(CreateSQL_InsertSt())

                    ' One pass per base row; its CERTIFICATION_ID drives every delete below and
                    ' every filter on the other DataSet tables.
                    For Each dRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        Dim strCretificationID As String = dRow("CERTIFICATION_ID")
                        ' strCertIDSql is passed through RpKg for use inside the quoted SQL
                        ' literals of the DELETE statements.
                        Dim strCertIDSql As String = clsDBCommon.RpKg(strCretificationID)
                        ' DataTable.Select expressions quote strings with single quotes too, so
                        ' each quote is doubled for the filter; an ID containing O'K becomes
                        ' 'O''K' in the expression.
                        Dim strCertIDFilter As String = strCretificationID.Replace("'", "''")
                        ' Any status other than "70" takes the replace path; "70" takes the
                        ' remove-only path below.
                        If dRow("CERTIFICATE_STATUS") <> "70" Then
                            ' 申請者情報を挿入する

                            db.Execute(CreateSQL_ShinseiInfoDelete(strCretificationID))

                            ' The maximum is read after this certificate's T_SHINSEIINFO rows were
                            ' deleted, inside the same transaction.
                            Dim dtMax As New DataTable
                            db.Fill(CreateSQL_ShinseiInfoMaxGet(strCretificationID), dtMax)
                            ' Rows(0) is read directly, so the query must return at least one row
                            ' with a numeric SERIAL_MAX. Example: SERIAL_MAX 4 gives iSrialNo 5.
                            Dim iSrialNo As Integer = dtMax.Rows(0)("SERIAL_MAX") + 1
                            ' Each certificate gets two T_SHINSEIINFO rows with consecutive
                            ' serials: with SERIAL_MAX 4, the '01' row gets 5 and the '04' row
                            ' gets 6.
                            db.Execute(CreateSQL_InsertSinseiInfoSk(dRow, iSrialNo))
                            db.Execute(CreateSQL_InsertSinseiInfoSy(dRow, iSrialNo + 1))

                            ' Each child table follows delete-then-insert for this ID, so running
                            ' insertDB again on the same data leaves one copy instead of
                            ' duplicates.
                            db.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            ' Income rows receive iSrialNo + 1, the same serial as the '04'
                            ' application row, which ties them to that row.
                            For Each dRowSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strCertIDFilter & "'")
                                '収入状況作成
                                db.Execute(CreateSQL_InsertSyunyu(dRowSyunyu, iSrialNo + 1))
                            Next

                            db.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            ' This selects from the same table the outer loop walks, so every base
                            ' row sharing this ID is rewritten, not only the current one.
                            For Each dRowBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strCertIDFilter & "'")
                                '大幅・大臣用T_JKSDAITYO_BASE作成
                                db.Execute(CreateSQL_InsertDaityouBase(dRowBase))
                            Next

                            ' State rows are replaced the same way; CreateSQL_IncJyuState takes
                            ' only the row, no serial number.
                            db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            For Each dRowState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strCertIDFilter & "'")
                                '収入額算出確認：経過部挿入
                                db.Execute(CreateSQL_IncJyuState(dRowState))
                            Next
                            ' Kasan rows follow the same delete-then-copy pattern, again with no
                            ' serial number passed.
                            db.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            For Each dRowKasan As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strCertIDFilter & "'")
                                '収入額算出確認：加算部
                                db.Execute(CreateSQL_IncJyuKasan(dRowKasan))
                            Next
                            ' Detail rows are the last table rewritten for this ID.
                            db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            For Each dRowDtl As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strCertIDFilter & "'")
                                '収入額算出確認：内訳部
                                db.Execute(CreateSQL_IncJyuDtl(dRowDtl))
                            Next
                        Else
                            ' Status "70" rows remove the certificate from all six tables and
                            ' insert nothing, while the T_STATE_MANAGE row inserted at the start
                            ' still remains.
                            If dRow("CERTIFICATE_STATUS") = "70" Then
                                '対象行のデータをすべて削除します。
                                db.Execute("DELETE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                                db.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                                db.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                                db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                                db.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                                db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertIDSql & "'")
                            End If
                        End If
                    Next

                    ' コミット
                    db.Commit()
                    ' 返り値設定
                    insertDB = True
                Catch ex As Exception
                    ' The error is logged and rolled back without being rethrown, so the caller
                    ' only sees insertDB return False.
                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    ' ロールバック
                    db.Rollback()
                Finally
                    ' DB切断
                    db.Close()
                End Try

            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : 確定済み申請データ件数取得SQL文生成(T_STATE_MANAGE)
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_SearchDisideSinseiRenban(serialNum As String) As String
        ' Counts T_STATE_MANAGE rows for the current prefecture, school type, school, course and
        ' processing year with the given serial and STATUS '3', the status CreateSQL_InsertSt
        ' writes; serialNum is concatenated as given.
        Try
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' SQL文生成
            stb.AppendLine("SELECT COUNT(*) AS COUNT ")
            stb.AppendLine("FROM T_STATE_MANAGE ")
            stb.AppendLine("WHERE TDFK_ID = '" + clsDefine._strTDFKCode + "'")
            stb.AppendLine(" AND SCHOOL_SYU = '" + clsDefine._strSchoolShu + "' ")
            stb.AppendLine(" AND SCHOOL_ID = '" + clsDefine._strSchoolCode + "' ")
            stb.AppendLine(" AND COURSE = '" + clsDefine._strSchoolCource + "' ")
            stb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            stb.AppendLine(" AND SERIAL_NUMBER = '" + serialNum + "' ")
            ' STATUS is compared as the text '3', matching the quoted literal used on insert.
            stb.AppendLine(" AND STATUS = '3' ")

            ' 生成したSQL文を返す
            CreateSQL_SearchDisideSinseiRenban = stb.ToString

        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try
    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : 該当学校生徒申請データ件数取得
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_SearchStudentShinsei(pStrCertificationStatus As String) As String

        ' Counts T_SHINSEIINFO rows whose CERTIFICATION_ID equals the argument and whose school
        ' serial joins a T_STATE_MANAGE row of the current school type, school and course.
        Try
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' SQL文生成
            stb.AppendLine("SELECT COUNT(*) AS COUNT ")
            stb.AppendLine("FROM T_SHINSEIINFO ")
            stb.AppendLine("INNER JOIN T_STATE_MANAGE ")
            stb.AppendLine("ON ")
            ' The join uses SCHOOL_SERIAL_NUMBER, which the T_SHINSEIINFO inserts in this file
            ' fill with iSinseiNo.
            stb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            stb.AppendLine("WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" + clsDBCommon.RpKg(pStrCertificationStatus) + "' ")
            stb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU = '" + clsDefine._strSchoolShu + "' ")
            stb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID = '" + clsDefine._strSchoolCode + "' ")
            stb.AppendLine(" AND T_STATE_MANAGE.COURSE = '" + clsDefine._strSchoolCource + "' ")
            ' SYORI_KBN '01' is the value CreateSQL_InsertSt writes, so state rows created by this
            ' form are left out of the count; there is no year filter, so other years are counted.
            stb.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN <> '01' ")

            ' 生成したSQL文を返す
            CreateSQL_SearchStudentShinsei = stb.ToString

        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try
    End Function
    '-------------------------------------------------------------------------------
    ' 機能      : DELETE用SQL文生成(T_SHINSEIINFO)
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_ShinseiInfoDelete(dtCretificationID As String) As String
        ' Trace entries bracket the build; the end entry sits in Finally so it is written even
        ' when building fails.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_ShinseiInfoDelete：開始", Nothing)
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' SQL文生成
            stb.AppendLine("DELETE ")
            stb.AppendLine("FROM   T_SHINSEIINFO  ")
            ' Matches on CERTIFICATION_ID only, so every serial for the certificate is removed,
            ' not just the latest.
            stb.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtCretificationID) & "' ")

            ' 生成したSQL文を返す
            CreateSQL_ShinseiInfoDelete = stb.ToString
        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_ShinseiInfoDelete：終了", Nothing)
        End Try
    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : INSERT用SQL文生成(T_STATE_MANAGE)
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_InsertSt() As String
        ' Builds the single T_STATE_MANAGE insert that insertDB runs once, before any certificate
        ' is processed.
        Try
            Dim stb As New StringBuilder

            ' INSERT文生成
            stb.AppendLine("")
            ' Column list and VALUES are matched by position, so a new column must be added at the
            ' same place in both lists.
            stb.AppendLine("INSERT INTO T_STATE_MANAGE ")
            stb.AppendLine("(")
            stb.AppendLine("  TDFK_ID ")
            stb.AppendLine(" ,SCHOOL_SYU ")
            stb.AppendLine(" ,SCHOOL_ID ")
            stb.AppendLine(" ,COURSE ")
            stb.AppendLine(" ,TARGET_YEAR ")
            stb.AppendLine(" ,SERIAL_NUMBER ")
            stb.AppendLine(" ,DELETE_FLG ")
            stb.AppendLine(" ,SYORI_KBN ")
            stb.AppendLine(" ,MODIFY_TIMES ")
            stb.AppendLine(" ,STATUS ")
            stb.AppendLine(" ,SHINSA_CSV_FILE_NAME ")

            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            ' School code and course are written as given, while the prefecture and school type go
            ' through RpKg.
            stb.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            ' The processing year is stored as quoted text, the same form
            ' CreateSQL_SearchDisideSinseiRenban compares against.
            stb.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString & "' ")

            ' SERIAL_NUMBER is written unquoted from iSinseiNo; the T_SHINSEIINFO inserts reuse
            ' the same value as SCHOOL_SERIAL_NUMBER.
            stb.AppendLine(" ," & iSinseiNo.ToString)
            ' Fixed values follow: DELETE_FLG 0, SYORI_KBN '01', MODIFY_TIMES from iModifyNo as
            ' text, and STATUS '3'.
            stb.AppendLine(" ,0 ")
            stb.AppendLine(" ,'01' ")
            stb.AppendLine(" ,'" & iModifyNo.ToString & "' ")
            stb.AppendLine(" ,'3' ")
            ' Records the name of the CSV file the data was read from.
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(strInCsvName) & "'")

            ' SQLite's datetime('now','localtime') is evaluated by the database at execution, so
            ' creation and update stamps come from the database clock.
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")

            stb.AppendLine(" ) ")
            ' 生成したSQL文を返す
            CreateSQL_InsertSt = stb.ToString
        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try

    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : INSERT用SQL文生成(T_SHINSEIINFO)
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_InsertSinseiInfoSk(dtRow As DataRow, iSerialNo As Integer) As String
        ' Builds the '01' T_SHINSEIINFO row, the first of the two rows insertDB writes per
        ' certificate, with the certificate status stored in SETVALUE.
        Try
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' INSERT文生成
            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")
            stb.AppendLine(" ,SERIAL_NUMBER ")
            stb.AppendLine(" ,DELETE_FLG ")
            stb.AppendLine(" ,APPLY_KUBUN ")
            stb.AppendLine(" ,START_YM ")
            stb.AppendLine(" ,DECIDE_DAY ")
            stb.AppendLine(" ,STATUS ")
            stb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stb.AppendLine(" , SETVALUE ")
            stb.AppendLine(" , REASON ")

            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")

            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            stb.AppendLine(" , " & iSerialNo)
            stb.AppendLine(" ,0 ")
            stb.AppendLine(" ,'01' ")
            ' The result is appended unquoted, so funcCnvDateToDBDate must return a complete SQL
            ' literal; APPLY_DAY passes through funcStMonthFirst first.
            stb.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(dtRow.Item("APPLY_DAY").ToString)))
            ' CDate parses the picker text with the current culture before reformatting it as
            ' yyyy/MM/dd; unparseable text throws and insertDB rolls back.
            stb.AppendLine(" ," & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            stb.AppendLine(" ,'3' ")
            ' iSinseiNo links this row to the T_STATE_MANAGE row inserted first.
            stb.AppendLine(" , " & iSinseiNo)
            ' CLng with the invariant culture turns a status such as "10" into the unquoted number
            ' 10; a non-numeric status throws and the whole transaction rolls back.
            stb.AppendLine( _
             " , " & CLng(dtRow.Item("CERTIFICATE_STATUS")).ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' REASON is copied from the base row through RpKg into a quoted literal.
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")

            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")

            stb.AppendLine(" ) ")
            ' 生成したSQL文を返す
            CreateSQL_InsertSinseiInfoSk = stb.ToString
        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try

    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : INSERT用SQL文生成(T_SHINSEIINFO)
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_InsertSinseiInfoSy(dtRow As DataRow, iSerialNo As Integer) As String
        ' Builds the second T_SHINSEIINFO row per certificate: APPLY_KUBUN '04' and SETVALUE5 '1',
        ' otherwise the same sources as the '01' row.
        Try
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' INSERT文生成
            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")
            stb.AppendLine(" ,SERIAL_NUMBER ")
            stb.AppendLine(" ,DELETE_FLG ")
            stb.AppendLine(" ,APPLY_KUBUN ")
            stb.AppendLine(" ,START_YM ")
            ' Here STATUS precedes SCHOOL_SERIAL_NUMBER and DECIDE_DAY, unlike the '01' builder,
            ' and the VALUES list below follows this order.
            stb.AppendLine(" ,STATUS ")
            stb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stb.AppendLine(" ,DECIDE_DAY ")

            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            ' SETVALUE, SETVALUE5 and REASON come after the audit columns, so their values are
            ' appended after the user IDs.
            stb.AppendLine(" , SETVALUE ")
            stb.AppendLine(" , SETVALUE5 ")
            stb.AppendLine(" , REASON ")

            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            stb.AppendLine(" , " & iSerialNo)
            stb.AppendLine(" ,0 ")
            stb.AppendLine(" ,'04' ")
            stb.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(dtRow.Item("APPLY_DAY").ToString)))
            stb.AppendLine(" ,'3' ")
            stb.AppendLine(" , " & iSinseiNo)
            stb.AppendLine(" ," & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))

            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' Same numeric conversion of CERTIFICATE_STATUS as the '01' row, placed here to line
            ' up with SETVALUE.
            stb.AppendLine( _
             " , " & CLng(dtRow.Item("CERTIFICATE_STATUS")).ToString(System.Globalization.CultureInfo.InvariantCulture))
            stb.AppendLine(" , '1' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            stb.AppendLine(" ) ")
            ' 生成したSQL文を返す
            CreateSQL_InsertSinseiInfoSy = stb.ToString
        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try

    End Function


    '-------------------------------------------------------------------------------
    ' 機能      : INSERT用SQL文生成(T_JKSDAITYO_SYUNYU)（収入状況作成）
    ' 返り値    : SQL文
    ' 機能説明  : なし
    ' 備考      : なし
    '-------------------------------------------------------------------------------
    Private Function CreateSQL_InsertSyunyu(dtRow As DataRow, iSerialNo As Integer) As String
        ' Copies one income row from the DataSet field by field, replacing only the serial, delete
        ' flag and audit columns.
        Try
            ' StringBuilder宣言
            Dim stb As New StringBuilder

            ' INSERT文生成
            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")
            stb.AppendLine(" ,SERIAL_NUMBER ")
            stb.AppendLine(" ,DELETE_FLG ")
            stb.AppendLine(" ,KIKAN_KBN ")
            stb.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            stb.AppendLine(" ,GUARDIAN_1_INCOME ")
            stb.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            stb.AppendLine(" ,GUARDIAN_2_INCOME ")
            stb.AppendLine(" ,KASAN_KBN ")
            stb.AppendLine(" ,TARGET_YEAR ")
            stb.AppendLine(" ,INCOME_KIKAN ")
            stb.AppendLine(" ,CREATE_DATE ")
            stb.AppendLine(" ,CREATE_USER_ID ")
            stb.AppendLine(" ,UPDATE_DATE ")
            stb.AppendLine(" ,UPDATE_USER_ID ")
            stb.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            stb.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            stb.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' The serial goes through RpKg and is quoted, unlike the T_SHINSEIINFO inserts, which
            ' write it unquoted.
            stb.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            stb.AppendLine(" , 0 ")
            ' Every copied field is written as a quoted literal, whatever its type in the DataSet.
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("INCOME_KIKAN")) & "' ")
            ' Audit columns use the database clock and the logged-in user ID, as in the other
            ' inserts.
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' The last three columns are listed after the audit columns, so the values keep that
            ' order.
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) & "' ")
            stb.AppendLine(" ) ")

            ' 生成したSQL文を返す
            CreateSQL_InsertSyunyu = stb.ToString

        Catch ex As Exception

            ' エラー時は例外エラーをスロー
            Throw ex

        End Try
    End Function

#End Region

End Class
