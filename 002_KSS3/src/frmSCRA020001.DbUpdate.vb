' Applies the certification records held in the dstData tables to the school database inside one
' transaction, and marks the matching state-management row as status 3 with the review CSV name.
' updateDB drives the work: for each base row it either updates that ID's application, income and
' base rows and rebuilds its state, kasan and detail rows from the in-memory tables, or, when the
' status is "70", deletes the ID from all of those tables. The CreateSQL_ functions only build SQL
' text from a DataRow plus form controls and clsDefine values and execute nothing, so execution
' order and transaction control sit entirely in updateDB. Values are spliced into literal SQL,
' passed through RpKg or Replace("'", "''").
Imports System.Text
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

#Region "テーブル定義"
#End Region


#Region "DB更新処理（IN CSV調書情報）"
    ''' <summary>
    ''' DB更新処理
    ''' </summary>
    Private Function updateDB() As Boolean

        ' Defaults to False, so that leaving through the inner Catch, which handles the error
        ' after rollback without rethrowing, reports failure to the caller.
        updateDB = False

        ' The outer handler only rethrows; it matters for errors raised outside the inner Try,
        ' such as constructing clsDBCommon, or a failure in Rollback, Close or disposal.
        Try
            Using _db As New clsDBCommon

                ' Every statement below runs in the one transaction opened here. An exception from
                ' any of them, such as a notice date CDate cannot parse or a missing income row,
                ' goes to the Catch, rolls back the work for every ID and leaves updateDB False.
                Try

                    '１．学校ファイルオープン
                    _db.Open(strSchoolFile)

                    '２．学校ファイルトランザクション開始
                    _db.BeginTransaction()

                    '●状態管理テーブル更新
                    _db.Execute(CreateSQL_UpdateSt())


                    '2-1	調書：状態保存テーブル
                    '2-2	調書：申込情報テーブル
                    '2-3	調書：収入テーブル
                    '2-4	調書：種別保存テーブル
                    '2-5	調書：加算テーブル
                    '2-6	調書：金額明細テーブル

                    For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                        '内定でないデータを更新
                        If dtRow("CERTIFICATE_STATUS") <> "70" Then


                            ''2-2	調書：申込情報テーブル
                            Dim strKeys As String = CStr(dtRow("CERTIFICATION_ID")).Replace("'", "''")
                            ' The same certification's application rows are updated twice, once
                            ' for APPLY_KUBUN '01' and once for '04'; this applies to every status
                            ' other than "70", including "2".
                            _db.Execute(CreateSQL_UpdateSinseiInfoSk(dtRow, iSinseiNo))
                            _db.Execute(CreateSQL_UpdateSinseiInfoSy(dtRow, iSinseiNo + 1))

                            '2-3	調書：収入テーブル
                            For Each dtUpdateSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strKeys & "'")
                                ' strKeys has its single quotes doubled, which suits both this
                                ' DataTable.Select filter and the SQL literals of the DELETE
                                ' statements, because both syntaxes escape a quote by doubling it.
                                ' Each matching income row is updated by ID and its own
                                ' TARGET_YEAR, so an ID with several years gets one statement per
                                ' year.
                                _db.Execute(CreateSQL_UpdateSyunyu(dtUpdateSyunyu, iSinseiNo + 1))
                            Next


                            '2-1	調書：状態保存テーブル
                            For Each dtUpdateBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strKeys & "'")
                                ' The Select re-reads the base table for the current ID. An ID
                                ' found on more than one base row is updated once per matching
                                ' row, and the whole block repeats for each of those outer rows.
                                _db.Execute(CreateSQL_UpdateDaityouBase(dtUpdateBase))
                            Next

                            '2-4	調書：種別保存テーブル_状態
                            _db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strKeys & "'")
                            ' State rows are replaced, not updated: the DELETE clears every stored
                            ' row for the ID and the loop inserts one row per in-memory row.
                            ' Running this block again for a duplicated ID therefore still ends
                            ' with just the in-memory set.
                            For Each dtIncJyu As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strKeys & "'")
                                _db.Execute(CreateSQL_IncJyuState(dtIncJyu))
                            Next

                            '2-5	調書：通知種別保存テーブル_加算
                            _db.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strKeys & "'")
                            ' The same delete-then-insert replacement applies to the kasan table;
                            ' if the in-memory table has no rows for the ID, the ID ends with no
                            ' kasan rows.
                            For Each dtIncJyu As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strKeys & "'")
                                _db.Execute(CreateSQL_IncJyuKasan(dtIncJyu))
                            Next

                            '2-6	調書：通知種別保存テーブル_明細(調書のみ)
                            _db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strKeys & "'")
                            ' The same replacement applies to the amount-detail table. The DELETE
                            ' must stay before the loop, or the inserts would add to the rows
                            ' already stored for the ID.
                            For Each dtIncJyu As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strKeys & "'")
                                _db.Execute(CreateSQL_IncJyuDtl(dtIncJyu))
                            Next

                        ElseIf dtRow("CERTIFICATE_STATUS") = "70" Then
                            '内定だった場合
                            '①申込情報、②収入、③通知種別保存テーブル_状態、
                            '④通知種別保存テーブル_加算、⑤通知種別保存テーブル_明細 を削除

                            Dim strKeys As String = CStr(dtRow("CERTIFICATION_ID")).Replace("'", "''")

                            '①申込情報
                            _db.Execute("DELETE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strKeys & "'")

                            '②収入
                            _db.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strKeys & "'")



                            '2-1	調書：状態保存テーブル
                            _db.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strKeys & "'")

                            '2-4	調書：種別保存テーブル_状態
                            _db.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strKeys & "'")

                            '2-5	調書：通知種別保存テーブル_加算
                            _db.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strKeys & "'")

                            '2-6	調書：通知種別保存テーブル_明細(調書のみ)
                            _db.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strKeys & "'")


                        End If

                    Next


                    '３．学校ファイルトランザクションコミット
                    _db.Commit()

                    'DB更新成功
                    updateDB = True

                Catch ex As Exception
                    ' The error is logged and rolled back but not rethrown, so the caller learns
                    ' of the failure only from the False return. Finally then closes the file
                    ' whether or not the commit happened.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    '３．学校ファイルトランザクションロールバック
                    _db.Rollback()
                Finally
                    '6. データベースクローズ
                    _db.Close()
                End Try
            End Using
        Catch ex As Exception
            ' Passes failures from outside the inner handler up to the caller.
            Throw ex
        End Try

    End Function
#End Region

#Region "SQL作成(T_STATE_MANAGEテーブル更新用)"
    ''' <summary>
    ''' Builds the UPDATE that sets one state-management row to STATUS '3' and records strInCsvName
    ''' as the review CSV name. The row is chosen by prefecture, school type, school, course,
    ''' processing year and iSinseiNo, all taken from clsDefine or form state, so these must be set
    ''' before updateDB runs. If no row matches, nothing changes and no error is raised.
    ''' </summary>
    Private Function CreateSQL_UpdateSt() As String

        Try
            Dim sbSql As New StringBuilder

            sbSql.AppendLine("UPDATE " & T_STATE_MANAGE & " SET ")
            sbSql.AppendLine(" STATUS = '3'")
            sbSql.AppendLine(" ,SHINSA_CSV_FILE_NAME ='" & clsDBCommon.RpKg(strInCsvName) & "'")
            ' datetime('now','localtime') is evaluated by the database engine when the statement
            ' runs, so the timestamp is local time at execution.
            sbSql.AppendLine(" , UPDATE_DATE =   datetime('now' , 'localtime') ")
            sbSql.AppendLine(" , UPDATE_USER_ID = '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" WHERE TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSql.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is compared as a bare number, so iSinseiNo is appended unquoted,
            ' unlike the string-typed keys above.
            sbSql.AppendLine(" AND SERIAL_NUMBER = " & iSinseiNo.ToString)

            Return sbSql.ToString()
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "SQL作成(T_SHINSEIINFO更新用)"
    ''' <summary>
    ''' Builds the UPDATE for a certification's APPLY_KUBUN '01' application row. It sets STATUS
    ''' '3', the decision day from the notice-day picker, SETVALUE copied from CERTIFICATE_STATUS,
    ''' and the row's REASON; only CERTIFICATION_ID and APPLY_KUBUN select the row.
    ''' </summary>
    Private Function CreateSQL_UpdateSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        Try

            Dim sbSql As New StringBuilder
            sbSql.AppendLine("UPDATE T_SHINSEIINFO ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine(" STATUS = '3'")
            ' The picker text is parsed with CDate and reformatted as yyyy/MM/dd before
            ' conversion, and text CDate cannot parse throws and rolls back the whole update. The
            ' result is appended without quotes, so funcCnvDateToDBDate's output must already be a
            ' complete SQL value.
            sbSql.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            sbSql.AppendLine(" , SETVALUE = '" & dtRow("CERTIFICATE_STATUS").ToString.Replace("'", "''") & "'")
            sbSql.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow("REASON")) & "'")
            sbSql.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")
            sbSql.AppendLine(" , UPDATE_USER_ID = '" & clsDefine._strUserID & "' ")

            sbSql.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' The two application builders differ only in this APPLY_KUBUN filter ('01' here, '04'
            ' in the other), so both application rows of a certification receive identical values.
            sbSql.AppendLine(" AND APPLY_KUBUN = '01'")

            Return sbSql.ToString()
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Twin of the '01' builder for the APPLY_KUBUN '04' row; any change to the SET list belongs in
    ''' both.
    ''' </summary>
    Private Function CreateSQL_UpdateSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        Try

            Dim sbSql As New StringBuilder
            sbSql = New StringBuilder
            sbSql.AppendLine("UPDATE T_SHINSEIINFO ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine(" STATUS = '3'")
            sbSql.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            sbSql.AppendLine(" , SETVALUE = '" & dtRow("CERTIFICATE_STATUS").ToString.Replace("'", "''") & "'")
            sbSql.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow("REASON")) & "'")
            sbSql.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")
            sbSql.AppendLine(" , UPDATE_USER_ID = '" & clsDefine._strUserID & "' ")

            sbSql.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" AND APPLY_KUBUN = '04'")

            Return sbSql.ToString()
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "SQL作成(T_JKSDAITYO_SYUNYU　収入テーブル更新用)"
    ''' <summary>
    ''' Builds the UPDATE for one income row, keyed by CERTIFICATION_ID and TARGET_YEAR. Every
    ''' column, income amounts included, is written as a quoted string literal, so stored values
    ''' keep the text form the DataTable holds.
    ''' </summary>
    Private Function CreateSQL_UpdateSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        Try

            Dim sbSql As New StringBuilder
            sbSql.AppendLine("UPDATE T_JKSDAITYO_SYUNYU ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine(" KIKAN_KBN ='" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_1_KAKUNIN ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_1_INCOME ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_2_KAKUNIN ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_2_INCOME ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")
            sbSql.AppendLine(" ,KASAN_KBN ='" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")
            sbSql.AppendLine(" ,UPDATE_DATE = datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,UPDATE_USER_ID ='" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,SHINSEI_SHINAI_FLG ='" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_1_INCOME_2 ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")
            sbSql.AppendLine(" ,GUARDIAN_2_INCOME_2 ='" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")

            sbSql.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" AND TARGET_YEAR ='" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")

            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "SQL作成(T_JKSDAITYO_BASE更新用)"
    ''' <summary>
    ''' Builds the UPDATE for one base row. It first finds the income rows with the same ID and
    ''' takes KASAN_KBN from the first one, which ConvAllowDBData then receives for the planned
    ''' base, add and pay amounts; if the ID has no income row, index 0 throws and updateDB rolls
    ''' back.
    ''' </summary>
    Private Function CreateSQL_UpdateDaityouBase(ByVal dtRow As DataRow) As String
        Try

            '家計支持者(ROW)を抽出 
            Dim dtKkshiRow() As DataRow =
                dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")

            ' Only the first matching income row supplies KASAN_KBN; any further matches are
            ' ignored.
            Dim strKasanKbn = dtKkshiRow(0)("KASAN_KBN").ToString

            'SQL作成
            Dim sbSql As StringBuilder
            sbSql = New StringBuilder
            sbSql.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine(" NAME ='" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")
            sbSql.AppendLine(" ,NAME_KANA ='" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")
            sbSql.AppendLine(" ,BIRTHDAY = " & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString))
            sbSql.AppendLine(" ,ADDRESS ='" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")
            sbSql.AppendLine(" ,COURSE ='" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")
            sbSql.AppendLine(" ,CERTIFICATE_DAY =" & clsCommon.funcCnvDateToDBDate(dtRow("CERTIFICATE_DAY").ToString))
            ' The third ConvAllowDBData argument is 0 for the base and pay amounts and 1 for the
            ' add amount. The status is passed too, so stored planned amounts can depend on both
            ' the kasan class and the certification status.
            sbSql.AppendLine(" , PLAN_BASE_AMOUNT = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString, strKasanKbn, 0, dtRow("CERTIFICATE_STATUS").ToString)))
            sbSql.AppendLine(" , PLAN_ADD_AMOUNT =" & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString, strKasanKbn, 1, dtRow("CERTIFICATE_STATUS").ToString)))
            ' START_DT goes through funcStMonthFirst before date conversion, whereas BIRTHDAY and
            ' CERTIFICATE_DAY are converted directly.
            sbSql.AppendLine(" , START_DT =" & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(dtRow("START_DT").ToString)))

            ' Status "2" sets CERTIFICATION_ID_FLG '0' and writes the OK document number from
            ' txtCBunSyoNoOk; any other status reaching here sets '1' and writes txtCBunSyoNoNg.
            ' Only one of CBUNSYO_NO_OK and CBUNSYO_NO_NG is set per statement, so the other keeps
            ' its stored value. Status "70" never reaches here, because updateDB deletes those IDs
            ' instead.
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                sbSql.AppendLine(" , CERTIFICATION_ID_FLG ='0'")
                sbSql.AppendLine(" ,CBUNSYO_NO_OK  = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                sbSql.AppendLine(" , CERTIFICATION_ID_FLG ='1'")
                sbSql.AppendLine(" ,CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            ' FEES, REDUCE_AMOUNT and ZANKIKAN go to funcCnvToDBData unchanged, while the planned
            ' amounts are first adjusted by ConvAllowDBData.
            sbSql.AppendLine(" ,FEES =" & clsCommon.funcCnvToDBData(dtRow("FEES")))
            sbSql.AppendLine(" ,REDUCE_AMOUNT =" & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")))
            sbSql.AppendLine(" ,PLAN_PAY_AMOUNT =" & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString, strKasanKbn, 0, dtRow("CERTIFICATE_STATUS").ToString)))
            sbSql.AppendLine(" ,ZANKIKAN =" & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")))

            sbSql.AppendLine(" ,BIKOU ='" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            sbSql.AppendLine(" ,CERTIFICATE_STATUS = '" & dtRow("CERTIFICATE_STATUS").ToString.Replace("'", "''") & "'")
            sbSql.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow("REASON")) & "'")
            sbSql.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")
            sbSql.AppendLine(" , UPDATE_USER_ID ='" & clsDefine._strUserID & "' ")

            ' The WHERE also matches school type and school code from clsDefine, so a base row
            ' with the same ID under another school is left untouched.
            sbSql.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" AND SCHOOL_SYU ='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine(" AND SCHOOL_ID ='" & clsDefine._strSchoolCode & "' ")

            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "SQL作成(T_JKSDAITYO_STATE調書：種別保存テーブル_状態)"
    ''' <summary>
    ''' Builds an INSERT for one state row: seven fixed columns followed by JUKYU_STATE_1 to
    ''' JUKYU_STATE_12, giving 19 columns and 19 values. Values are matched to columns by position,
    ''' so the column and value loops must keep the same range and order. Each monthly state is
    ''' stored as a quoted string, DELETE_FLG is 0, and both creation and update stamps get the
    ''' current time and user.
    ''' </summary>
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String

        Try

            Dim sbSql As New StringBuilder
            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO " & T_JKSDAITYO_STATE)
            sbSql.AppendLine("(")
            sbSql.AppendLine("   CERTIFICATION_ID ")
            sbSql.AppendLine(" , TARGET_YEAR ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" , DELETE_FLG ")


            For i As Integer = 1 To 12

                sbSql.AppendLine(" , JUKYU_STATE_" & i.ToString)

            Next
            sbSql.AppendLine(" ) ")

            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" , 0 ")


            For i As Integer = 1 To 12

                sbSql.AppendLine(" , '" & dtRow("JUKYU_STATE_" & i.ToString).ToString.Replace("'", "''") & "' ")

            Next
            sbSql.AppendLine(" ) ")


            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "SQL作成(T_JKSDAITYO_KASAN　調書：通知種別保存テーブル_加算)"
    ''' <summary>
    ''' Uses the same 19-column layout as the state insert, with KASAN_KBN_1 to KASAN_KBN_12 as
    ''' quoted strings. If a KASAN_KBN_n column is missing from the DataRow, the lookup throws and
    ''' the transaction rolls back.
    ''' </summary>
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String

        Try

            Dim sbSql As New StringBuilder
            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO " & T_JKSDAITYO_KASAN)
            sbSql.AppendLine("(")
            sbSql.AppendLine("   CERTIFICATION_ID ")
            sbSql.AppendLine(" , TARGET_YEAR ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" , DELETE_FLG ")

            For i As Integer = 1 To 12

                sbSql.AppendLine(" , KASAN_KBN_" & i.ToString)

            Next
            sbSql.AppendLine(" ) ")

            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,0 ")


            For i As Integer = 1 To 12

                sbSql.AppendLine(" , '" & dtRow("KASAN_KBN_" & i.ToString).ToString.Replace("'", "''") & "' ")

            Next

            sbSql.AppendLine(" ) ")


            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "SQL作成(T_JKSDAITYO_DETAIL　調書：通知種別保存テーブル_明細(調書のみ))"
    ''' <summary>
    ''' Builds an INSERT for one amount-detail row: seven fixed columns, five amounts for each of 12
    ''' months, then five yearly totals, for 7 + 60 + 5 = 72 columns. Amounts go through
    ''' funcCnvToDBData and are appended unquoted, not as string literals.
    ''' </summary>
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String

        Try

            Dim sbSql As New StringBuilder
            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO " & T_JKSDAITYO_DETAIL & " ")
            sbSql.AppendLine("(")
            sbSql.AppendLine("   CERTIFICATION_ID ")
            sbSql.AppendLine(" , TARGET_YEAR ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" , DELETE_FLG ")


            ' Each month's columns run FEES, REDUCE, PAY, ADD, TOTAL. The values loop below emits
            ' the same five in the same order, so both must change together or amounts land in the
            ' wrong columns.
            For i As Integer = 1 To 12

                sbSql.AppendLine(" , FEES_AMOUNT_" & i.ToString)
                sbSql.AppendLine(" , REDUCE_AMOUNT_" & i.ToString)
                sbSql.AppendLine(" , PAY_AMOUNT_" & i.ToString)
                sbSql.AppendLine(" , ADD_AMOUNT_" & i.ToString)
                sbSql.AppendLine(" , TOTAL_AMOUNT_" & i.ToString)
            Next

            sbSql.AppendLine(" , FEES_TOTAL ")
            sbSql.AppendLine(" , REDUCE_TOTAL ")
            sbSql.AppendLine(" , PAY_TOTAL ")
            sbSql.AppendLine(" , ADD_TOTAL ")
            sbSql.AppendLine(" , ALL_TOTAL ")

            sbSql.AppendLine(" ) ")

            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,0 ")

            For i As Integer = 1 To 12

                sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & i.ToString)))
                sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & i.ToString)))
                sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & i.ToString)))
                sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_AMOUNT_" & i.ToString)))
                sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & i.ToString)))


            Next

            ' Totals are copied from the row as they are, not summed here, so keeping them
            ' consistent with the monthly values depends on whatever filled the DataTable.
            sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_TOTAL")))
            sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_TOTAL")))
            sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")))
            sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")))
            sbSql.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")))

            sbSql.AppendLine(" ) ")


            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
