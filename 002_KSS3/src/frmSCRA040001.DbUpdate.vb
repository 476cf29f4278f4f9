' Writes the uploaded application data held in the form's dstData DataSet into the database file
' named by strSchoolFile, all within one transaction. insertDB and updateDB each walk the rows of
' the DataSet's T_JKSDAITYO_BASE table. For every certification ID, they either refresh that ID's
' rows in the related tables or, when CERTIFICATE_STATUS is "70", physically delete the ID from
' all eight tables. The CreateSQL_ helpers build SQL text from DataRow values, from form controls
' (the notice date and the two document-number text boxes) and from shared clsDefine values.
' updateDB and CreateSQL_UpdateSt rely on iSinseiNo already being set. Any exception inside the
' transaction is logged and rolled back, and the function then returns False instead of throwing.
Option Explicit On

Imports System.Text

Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

#Region "事務局ＤＢへのデータ取込み"
    ''' <summary>アップロードデータを事務局ＤＢへ登録</summary>
    ''' <returns>True:成功、False:失敗</returns>
    Private Function insertDB() As Boolean
        ' Stays False unless Commit completes, so the caller can tell a rolled-back import from a
        ' committed one.
        Dim bolRtn As Boolean = False
        ' The outer Try only rethrows, so it passes up failures outside the inner block, such as
        ' constructing or disposing clsDBCommon; database errors are handled by the inner Catch.
        Try
            Using db As New clsDBCommon
                Try
                    'DBオープン
                    db.Open(strSchoolFile)

                    'トランザクション処理開始
                    db.BeginTransaction()
                    '事務局ＤＢの状況管理テーブルへ追加
                    db.Execute(Me.CreateSQL_InsertSt())

                    ' The DataSet's base table drives the loop, so child-table rows whose
                    ' CERTIFICATION_ID has no base row are never written.
                    For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        ' Read before the status test so both branches act on the same ID.
                        Dim shinseiID As String = dtRow.Item("CERTIFICATION_ID")
                        ''''' 2020.07.06 add start
                        If dtRow.Item("CERTIFICATE_STATUS") <> "70" Then
                            '申請情報を物理削除
                            db.Execute(Me.CreateSQL_ShinseiInfoDelete(shinseiID))
                            '事務局ＤＢの申請情報へデータ取込
                            Dim dtSerial As New DataTable
                            ' Runs after this ID's T_SHINSEIINFO rows were deleted, so the maximum
                            ' reflects only rows still left in the table.
                            db.Fill(Me.CreateSQL_ShinseiInfoMaxGet(shinseiID), dtSerial)
                            ' Example: if SERIAL_MAX is 5, the first application row below gets 6,
                            ' and the second application row and every income row get 7.
                            Dim iMaxSerialNo As Integer = dtSerial.Rows(0).Item("SERIAL_MAX") + 1                'Max連番＋１

                            ' The first and second application rows take consecutive serials, and
                            ' the income rows reuse the second one.
                            db.Execute(Me.CreateSQL_InsertSinseiInfoSk(dtRow, iMaxSerialNo))
                            db.Execute(Me.CreateSQL_InsertSinseiInfoSy(dtRow, iMaxSerialNo + 1))                '算定の申請情報追加
                            '事務局ＤＢのテーブルを物理削除
                            db.Execute("DELETE FROM " & T_JKSDAITYO_SYUNYU & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            ' Select returns only the DataSet rows for this ID; if there are none,
                            ' the table is left with no rows for the ID after the delete.
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_収入テーブルを追加
                                db.Execute(Me.CreateSQL_InsertSyunyu(drR, iMaxSerialNo + 1))
                            Next
                            ' Reads from the same DataSet table that drives the outer loop, so
                            ' every base row sharing this ID is re-inserted. If an ID appears
                            ' twice, it is processed twice with the same final result.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_BASE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_基本テーブルを追加
                                db.Execute(Me.CreateSQL_InsertDaityouBase(drR))
                            Next
                            ' State rows are replaced the same way, with no serial number passed.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_STATE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_状況テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuState(drR))
                            Next
                            ' Surcharge rows are replaced, taken from the matching
                            ' T_JKSDAITYO_KASAN rows.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_KASAN & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_加算金テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuKasan(drR))
                            Next
                            ' Detail rows are replaced from the DataSet's T_JKSDAITYO_DETAIL rows
                            ' for this ID.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_DETAIL & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_内訳テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuDtl(drR))
                            Next
                            ' Group information rows are replaced the same way.
                            db.Execute("DELETE FROM " & T_GROUP_INFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの団体情報テーブルを追加
                                db.Execute(Me.CreateSQL_IncGroupInfo(drR))
                            Next
                            ' Unit rows are replaced last; none of these later tables use the
                            ' serial number.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_UNITS & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_単位テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuTanni(drR))
                            Next
                        ElseIf dtRow.Item("CERTIFICATE_STATUS") = "70" Then
                            '交付可否が「70」の場合はすべてのテーブルを物理削除
                            db.Execute("DELETE FROM " & T_SHINSEIINFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            ' For status "70", nothing is inserted; the ID is removed from the
                            ' application table and all seven related tables.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_SYUNYU & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_BASE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_STATE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_KASAN & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_DETAIL & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_GROUP_INFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_UNITS & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                        End If
                        '''' 2020.07.06 add end
                    Next
                    'トランザクション処理終了
                    db.Commit()

                    ' Reached only after Commit returns, so True means every statement for every
                    ' row was committed together.
                    bolRtn = True
                Catch ex As Exception
                    ' The exception is logged and not rethrown, so the rollback leaves the
                    ' database as it was before BeginTransaction, and the function returns False.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    'ロールバック
                    db.Rollback()
                Finally
                    'DBクローズ
                    db.Close()
                End Try
            End Using
        Catch ex As Exception
            ' Rethrows errors raised outside the inner Try to the caller.
            Throw ex
        End Try
        ' Returns True only when Commit has run.
        Return bolRtn
    End Function

    ''' <summary>アップロードデータで事務局ＤＢを更新</summary>
    ''' <returns>True:成功、False:失敗</returns>
    Private Function updateDB() As Boolean
        ' Set True only after Commit, just as in insertDB.
        Dim bolRtn As Boolean = False
        Try
            ' Uses the same open, transaction, rollback and close sequence as insertDB.
            Using db As New clsDBCommon
                Try
                    'DBオープン
                    db.Open(strSchoolFile)

                    'トランザクション処理開始
                    db.BeginTransaction()
                    '事務局ＤＢの状況管理テーブルを更新
                    db.Execute(Me.CreateSQL_UpdateSt())

                    ' Again driven by the DataSet's base rows, one pass per certification row.
                    For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        ' shinseiID is declared in each branch, so both branches read it from the
                        ' same column.
                        If dtRow.Item("CERTIFICATE_STATUS") <> "70" Then
                            Dim shinseiID As String = dtRow.Item("CERTIFICATION_ID")
                            '事務局ＤＢの申請情報を更新
                            db.Execute(Me.CreateSQL_UpdateSinseiInfoSk(dtRow, iSinseiNo))
                            ' The second application row is updated with iSinseiNo + 1; the
                            ' matching rows are chosen by CERTIFICATION_ID and APPLY_KUBUN inside
                            ' the helpers.
                            db.Execute(Me.CreateSQL_UpdateSinseiInfoSy(dtRow, iSinseiNo + 1))
                            ' Income rows are updated in place instead of being deleted and
                            ' re-inserted, so an UPDATE that matches no stored row changes nothing
                            ' and adds no row.
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_収入テーブルを更新
                                db.Execute(Me.CreateSQL_UpdateSyunyu(drR, iSinseiNo + 1))
                            Next
                            ' Base rows are also updated in place, by ID and the current school's
                            ' type and code.
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_基本テーブルを更新
                                db.Execute(Me.CreateSQL_UpdateDaityouBase(drR))
                            Next
                            ' From here on, the state, surcharge, detail, group and unit tables
                            ' are replaced by delete then insert, exactly as in insertDB.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_STATE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_状況テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuState(drR))
                            Next
                            ' Replaces this ID's surcharge rows with the DataSet's matching
                            ' T_JKSDAITYO_KASAN rows.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_KASAN & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_加算金テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuKasan(drR))
                            Next
                            ' Replaces the detail rows for this ID.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_DETAIL & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_内訳テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuDtl(drR))
                            Next
                            ' Replaces the group information rows for this ID.
                            db.Execute("DELETE FROM " & T_GROUP_INFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの団体情報テーブルを追加
                                db.Execute(Me.CreateSQL_IncGroupInfo(drR))
                            Next
                            ' Replaces the unit rows for this ID.
                            db.Execute("DELETE FROM " & T_JKSDAITYO_UNITS & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            For Each drR As DataRow In dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & shinseiID & "'")
                                '事務局ＤＢの代表者_単位テーブルを追加
                                db.Execute(Me.CreateSQL_IncJyuTanni(drR))
                            Next
                        ElseIf dtRow.Item("CERTIFICATE_STATUS") = "70" Then
                            '交付可否が「70」の場合はすべてのテーブルを物理削除
                            Dim shinseiID As String = dtRow.Item("CERTIFICATION_ID")
                            ' Status "70" removes the ID from all eight tables, the same as in
                            ' insertDB.
                            db.Execute("DELETE FROM " & T_SHINSEIINFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_SYUNYU & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_BASE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_STATE & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_KASAN & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_DETAIL & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_GROUP_INFO & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                            db.Execute("DELETE FROM " & T_JKSDAITYO_UNITS & " WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(shinseiID) & "'")
                        End If
                    Next
                    'トランザクション処理終了
                    db.Commit()

                    ' Marks success only after Commit.
                    bolRtn = True
                Catch ex As Exception
                    ' The error is logged, rolled back and swallowed, so the caller sees False.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    'ロールバック
                    db.Rollback()
                Finally
                    'DBクローズ
                    db.Close()
                End Try
            End Using
        Catch ex As Exception
            ' Passes up exceptions from outside the transaction block.
            Throw ex
        End Try
        ' True only when Commit has run.
        Return bolRtn
    End Function

#Region "SQL作成"
    ''' <summary>状況管理テーブル更新用文字列作成</summary>
    Private Function CreateSQL_UpdateSt() As String
        ' Builds one UPDATE statement for the status management table.
        Dim strReturn As String
        Try
            Dim sb As New StringBuilder

            ' Sets STATUS to '3' and records the CSV name from strInCsvName on the row for the
            ' current prefecture, school type, school, course, year and serial number.
            sb.AppendLine("UPDATE " & T_STATE_MANAGE & " SET ")
            sb.AppendLine(" STATUS = '3'")
            sb.AppendLine(" ,SHINSA_CSV_FILE_NAME ='" & clsDBCommon.RpKg(strInCsvName) & "'")
            ' SQLite's datetime('now','localtime') stamps the update with the database's local
            ' time.
            sb.AppendLine(" , UPDATE_DATE =   datetime('now' , 'localtime') ")   '更新日時
            sb.AppendLine(" , UPDATE_USER_ID = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")  '更新者ID
            sb.AppendLine(" WHERE TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine(" AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sb.AppendLine(" AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            ' The year is an integer turned into text, so it is quoted without RpKg.
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is compared unquoted as a number, using iSinseiNo, which must be set
            ' before this call.
            sb.AppendLine(" AND SERIAL_NUMBER = " & iSinseiNo.ToString)

            ' Exceptions from building the string are rethrown to insertDB or updateDB, which roll
            ' back.
            strReturn = sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return strReturn
    End Function

    ''' <summary>申請情報テーブル（申請区分01）更新用文字列作成</summary>
    ''' <param name="dtRow">入力CSVから取得したデータ</param>
    ''' <param name="iSerialNo">連番</param>
    Private Function CreateSQL_UpdateSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Builds the UPDATE for the application row with APPLY_KUBUN '01' for one certification
        ' ID.
        Dim strReturn As String
        Try
            Dim sb As New StringBuilder

            sb.AppendLine("UPDATE T_SHINSEIINFO ")
            sb.AppendLine(" SET ")
            sb.AppendLine(" STATUS = '3'")
            ' dtpNoticeDay.Text is parsed by CDate and formatted as yyyy/MM/dd before conversion.
            ' Text that is not a date throws, which rolls back the whole update. The converted
            ' value is inserted without surrounding quotes, so it is used as the complete SQL
            ' value.
            sb.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))   '審査結果通知日付
            ' SETVALUE receives the row's CERTIFICATE_STATUS as text.
            sb.AppendLine(" , SETVALUE = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS").ToString) & "'")       '交付可否
            sb.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "'")  '減免事由
            sb.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")  '更新日時
            sb.AppendLine(" , UPDATE_USER_ID = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")  '更新者ID
            ' Filters only by certification ID and application type, so every stored row matching
            ' both is changed.
            sb.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" AND APPLY_KUBUN = '01'")  '申請区分

            ' Returns the text; insertDB or updateDB runs it.
            strReturn = sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return strReturn
    End Function

    ''' <summary>申請情報テーブル「算定申請」更新用文字列作成</summary>
    ''' <param name="dtRow">入力CSVから取得したデータ</param>
    ''' <param name="iSerialNo">連番</param>
    Private Function CreateSQL_UpdateSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Builds the same statement as the '01' version, with only the application type differing.
        Dim strReturn As String
        Try
            Dim sb As New StringBuilder
            sb = New StringBuilder

            ' Sets the same status, date, result, reason and audit columns as the '01' statement.
            sb.AppendLine("UPDATE T_SHINSEIINFO ")
            sb.AppendLine(" SET ")
            sb.AppendLine(" STATUS = '3'")
            ' The same CDate parsing of the notice date applies, so both application rows receive
            ' an identical decision date.
            sb.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))   '審査結果通知日付
            sb.AppendLine(" , SETVALUE = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS").ToString) & "'")       '交付可否
            sb.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "'")  '減免事由
            sb.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")  '更新日時
            sb.AppendLine(" , UPDATE_USER_ID = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")  '更新者ID
            sb.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' Type '04' selects the second application row for this ID.
            sb.AppendLine(" AND APPLY_KUBUN = '04'")  '申請区分

            ' Returned to updateDB for execution.
            strReturn = sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return strReturn
    End Function

    ''' <summary>代表者_収入テーブル更新用文字列作成</summary>
    ''' <param name="dtRow">入力CSVから取得したデータ</param>
    ''' <param name="iSerialNo">連番</param>
    Private Function CreateSQL_UpdateSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Builds the UPDATE for one income row from a DataSet row.
        Dim strReturn As String
        Try
            Dim sb As New StringBuilder
            ' Every column is quoted text passed through RpKg, including the income amounts.
            sb.AppendLine("UPDATE T_JKSDAITYO_SYUNYU ")
            sb.AppendLine(" SET ")
            sb.AppendLine(" KIKAN_KBN ='" & clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) & "' ")        '在籍期間
            sb.AppendLine(" ,GUARDIAN_1_KAKUNIN ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) & "' ")            '保護者等1確認対象
            sb.AppendLine(" ,GUARDIAN_1_INCOME ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) & "' ")            '修学支援新制度世帯収入1
            sb.AppendLine(" ,GUARDIAN_2_KAKUNIN ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) & "' ")            '保護者等2確認対象
            sb.AppendLine(" ,GUARDIAN_2_INCOME ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) & "' ")            '修学支援新制度世帯収入2
            sb.AppendLine(" ,KASAN_KBN ='" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) & "' ")    '学生対象区分
            sb.AppendLine(" ,UPDATE_DATE = datetime('now' , 'localtime') ")   '更新日時
            sb.AppendLine(" ,UPDATE_USER_ID ='" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")   '更新者ID
            ' The decline flag is copied from the uploaded row together with the income fields.
            sb.AppendLine(" ,SHINSEI_SHINAI_FLG ='" & clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) & "' ")   '申請辞退フラグ
            sb.AppendLine(" ,GUARDIAN_1_INCOME_2 ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) & "' ")   '保護者1（補足項目）
            sb.AppendLine(" ,GUARDIAN_2_INCOME_2 ='" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) & "' ")   '保護者2（補足項目）
            ' Rows are matched by ID and the uploaded row's TARGET_YEAR, so a stored row with a
            ' different year is not changed.
            sb.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" AND TARGET_YEAR ='" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")

            ' Returned to updateDB for execution.
            strReturn = sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return strReturn
    End Function

    ''' <summary>代表者_基本テーブル更新用文字列作成</summary>
    ''' <param name="dtRow">入力CSVから取得したデータ</param>
    Private Function CreateSQL_UpdateDaityouBase(ByVal dtRow As DataRow) As String
        ' Builds the UPDATE for one base row, combining uploaded values with the notice document
        ' numbers typed on the form.
        Dim strReturn As String
        Try
            'CSVに存在する減免区分Getのため
            Dim row_csv() As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow.Item("CERTIFICATION_ID") & "'")
            ' Requires at least one income row for the ID; otherwise indexing row_csv(0) throws,
            ' and updateDB rolls back and returns False.
            Dim strGengakuKbn As String = row_csv(0).Item("KASAN_KBN").ToString

            Dim sb As New StringBuilder
            sb.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            sb.AppendLine(" SET ")
            sb.AppendLine(" NAME ='" & clsDBCommon.RpKg(dtRow.Item("NAME")) & "' ")           '氏名
            sb.AppendLine(" ,NAME_KANA ='" & clsDBCommon.RpKg(dtRow.Item("NAME_KANA")) & "' ")  '氏名カナ
            ' Date columns are converted by funcCnvDateToDBDate and inserted unquoted, as in the
            ' application-table statements.
            sb.AppendLine(" ,BIRTHDAY = " & clsCommon.funcCnvDateToDBDate(dtRow.Item("BIRTHDAY").ToString))       '生年月日
            sb.AppendLine(" ,ADDRESS ='" & clsDBCommon.RpKg(dtRow.Item("ADDRESS")) & "' ")   '住所1
            sb.AppendLine(" ,COURSE ='" & clsDBCommon.RpKg(dtRow.Item("COURSE")) & "' ")   'コース
            sb.AppendLine(" ,CERTIFICATE_DAY =" & clsCommon.funcCnvDateToDBDate(dtRow.Item("CERTIFICATE_DAY").ToString))     '証明書発効日
            ' The base amount and the pay amount pass 0 to ConvAllowDBData, and the add amount
            ' passes 1. All three also pass strGengakuKbn and the row's status.
            sb.AppendLine(" , PLAN_BASE_AMOUNT = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_BASE_AMOUNT").ToString, strGengakuKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))    '基本額
            sb.AppendLine(" , PLAN_ADD_AMOUNT =" & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_ADD_AMOUNT").ToString, strGengakuKbn, 1, dtRow.Item("CERTIFICATE_STATUS").ToString)))     '加算額
            ' START_DT is parsed with CDate and passed through funcStMonthFirst before conversion,
            ' so a non-date value throws.
            sb.AppendLine(" , START_DT =" & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst((CDate(dtRow.Item("START_DT").ToString)))))      '開始年月
            '申請結果が交付と通知されている時
            If dtRow.Item("CERTIFICATE_STATUS") = "2" Then
                '2020.05.12 証明書番号取扱い変更
                sb.AppendLine(" , CERTIFICATION_ID_FLG ='0'")         'フラグ
                ' Status "2" sets the flag to '0' and fills CBUNSYO_NO_OK from txtCBunSyoNoOk; the
                ' NG column is left as stored.
                sb.AppendLine(" ,CBUNSYO_NO_OK  = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")   'Ｃ文書番号
            Else
                '2020.05.12 証明書番号取扱い変更
                sb.AppendLine(" , CERTIFICATION_ID_FLG ='1'")         'フラグ
                ' Any other status reaching here sets the flag to '1' and fills CBUNSYO_NO_NG
                ' instead. Status "70" never gets here, because updateDB deletes those IDs.
                sb.AppendLine(" ,CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")   'Ｃ文書番号
            End If
            '2017年度改修
            sb.AppendLine(" ,CREDIT_UNIT_FEES =" & clsCommon.funcCnvToDBData(dtRow.Item("CREDIT_UNIT_FEES"))) '授業料の単位数
            ' These numeric columns pass the raw item values to funcCnvToDBData rather than
            ' calling ToString first.
            sb.AppendLine(" ,CREDIT_REDUCE_FEES =" & clsCommon.funcCnvToDBData(dtRow.Item("CREDIT_REDUCE_FEES"))) '授業料の免除単位数
            sb.AppendLine(" ,CREDIT_REGISTER_UNITS =" & clsCommon.funcCnvToDBData(dtRow.Item("CREDIT_REGISTER_UNITS"))) '登録単位数の計
            sb.AppendLine(" ,RUISEKI_UNITS =" & clsCommon.funcCnvToDBData(dtRow.Item("RUISEKI_UNITS"))) '累積単位数
            sb.AppendLine(" ,ALL_UNITS =" & clsCommon.funcCnvToDBData(dtRow.Item("ALL_UNITS"))) '総取得単位数
            sb.AppendLine(" ,YEAR_UNITS_KIKANSTART = " & clsCommon.funcCnvDateToDBDate(dtRow.Item("YEAR_UNITS_KIKANSTART").ToString)) '該当年度集計期間(自)
            sb.AppendLine(" ,YEAR_UNITS_KIKANEND = " & clsCommon.funcCnvDateToDBDate(dtRow.Item("YEAR_UNITS_KIKANEND").ToString)) '該当年度集計期間(至)
            sb.AppendLine(" ,FEES =" & clsCommon.funcCnvToDBData(dtRow.Item("FEES"))) '授業料年間額
            sb.AppendLine(" ,REDUCE_AMOUNT =" & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT"))) '免除合計額
            ' PLAN_PAY_AMOUNT goes through ConvAllowDBData with index 0, like the base amount.
            sb.AppendLine(" ,PLAN_PAY_AMOUNT =" & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_PAY_AMOUNT").ToString, strGengakuKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString))) '免除足切額
            sb.AppendLine(" ,ZANKIKAN =" & clsCommon.funcCnvToDBData(dtRow.Item("ZANKIKAN"))) '免除残課徴金
            sb.AppendLine(" ,BIKOU ='" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")   '目安備考
            ' The base row stores the same status and reason that are written to the application
            ' rows.
            sb.AppendLine(" ,CERTIFICATE_STATUS = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS").ToString) & "'")       '交付可否
            sb.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "'")  '減免事由
            sb.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")  '更新日時
            sb.AppendLine(" , UPDATE_USER_ID ='" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")  '更新者ID
            ' The WHERE clause also requires the current school type and school code, so a row
            ' stored under another school is left unchanged.
            sb.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" AND SCHOOL_SYU ='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine(" AND SCHOOL_ID ='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")

            ' Returned to updateDB, which runs it once for each matching base row.
            strReturn = sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return strReturn
    End Function
#End Region
#End Region
End Class
