' Builds the SQL text that inserts a student's ledger rows and runs the count queries that decide
' whether an application may be registered. The five insert builders each take one DataRow and
' return an INSERT whose column list and VALUES list are produced in matching order. They stamp
' the create and update columns with datetime('now','localtime') and clsDefine._strUserID, and set
' DELETE_FLG to 0. The three check functions open a clsDBCommon on strSchoolFile and fill a
' DataTable from a COUNT query. They then decide from the single COUNT value. The school scope for
' the T_STATE_MANAGE queries comes from clsDefine, so those values must be set before any call.
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Text

Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

    '*************************************************
    'テーブル定数
    '*************************************************

    '申請データセット

    '申請書の情報を受け取る変数

    '******************************************************************************
    '機能：受給台帳状態情報新規作成用SQL文作成
    '引数：dtRow：状態ＤＢより取得した行
    '戻値：SQL
    '機能：
    '備考：
    '******************************************************************************
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String

        ' Builds one INSERT for T_JKSDAITYO_STATE in two passes over the same indexes. The first
        ' pass writes the column names and the second writes the values. The result has 7 fixed
        ' columns plus JUKYU_STATE_1 to JUKYU_STATE_12, 19 in all, and dtRow must contain every
        ' source column named below.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("")

            '台帳テーブルに登録するインサートSQL文を作成します
            strSQLtxt.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            strSQLtxt.AppendLine("(")
            strSQLtxt.AppendLine("   CERTIFICATION_ID ")
            strSQLtxt.AppendLine(" , TARGET_YEAR ")
            strSQLtxt.AppendLine(" , CREATE_DATE ")
            strSQLtxt.AppendLine(" , CREATE_USER_ID ")
            strSQLtxt.AppendLine(" , UPDATE_DATE ")
            strSQLtxt.AppendLine(" , UPDATE_USER_ID ")
            strSQLtxt.AppendLine(" , DELETE_FLG ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                '受給資格状態×年度
                strSQLtxt.AppendLine(" , JUKYU_STATE_" & intCnt.ToString)

            Next

            ' The column list is now closed. Each value appended below must line up one-for-one
            ' with the names above, so a column added to one list without the other shifts every
            ' later value into the wrong column.
            strSQLtxt.AppendLine(" ) ")
            strSQLtxt.AppendLine("VALUES ")
            strSQLtxt.AppendLine(" ( ")
            ' Single quotes are doubled so a value cannot end the SQL literal early; for example
            ' O'Neil becomes 'O''Neil'.
            strSQLtxt.AppendLine("   '" & dtRow.Item("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            strSQLtxt.AppendLine(" , '" & dtRow.Item("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            ' CREATE_DATE and UPDATE_DATE receive the same expression, which the database
            ' evaluates as its local current time when the statement runs. The user ID is appended
            ' as it is, without doubling quotes.
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' A newly created row always starts with DELETE_FLG 0.
            strSQLtxt.AppendLine(" , 0 ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                ' Every state value is written as a quoted string. A DBNull in dtRow gives an
                ' empty string through ToString, so a missing state is stored as '' rather than
                ' NULL.
                strSQLtxt.AppendLine(" , '" & dtRow.Item("JUKYU_STATE_" & intCnt.ToString).ToString.Replace("'", "''") & "' ")

            Next

            '末尾
            strSQLtxt.AppendLine(" ) ")

            strSQL = strSQLtxt.ToString
        Catch ex As Exception
            ' Any failure is rethrown to the caller, for example an ArgumentException raised by
            ' dtRow.Item for a column that dtRow lacks, so no partial SQL is returned.
            Throw ex
        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：受給台帳加算状況情報新規作成用SQL文作成
    '引数：dtRow：状態ＤＢより取得した行
    '戻値：SQL
    '機能：
    '備考：
    '******************************************************************************
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String

        ' Builds the T_JKSDAITYO_KASAN insert the same way as the state insert, but with
        ' KASAN_KBN_1 to KASAN_KBN_12 after the 7 fixed columns, 19 in all.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("")

            '台帳テーブルに登録するインサートSQL文を作成します
            strSQLtxt.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            strSQLtxt.AppendLine("(")
            strSQLtxt.AppendLine("   CERTIFICATION_ID ")
            strSQLtxt.AppendLine(" , TARGET_YEAR ")
            strSQLtxt.AppendLine(" , CREATE_DATE ")
            strSQLtxt.AppendLine(" , CREATE_USER_ID ")
            strSQLtxt.AppendLine(" , UPDATE_DATE ")
            strSQLtxt.AppendLine(" , UPDATE_USER_ID ")
            strSQLtxt.AppendLine(" , DELETE_FLG ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                '年度ごとの加算区分
                strSQLtxt.AppendLine(" , KASAN_KBN_" & intCnt.ToString)

            Next


            strSQLtxt.AppendLine(" ) ")
            strSQLtxt.AppendLine("VALUES ")
            strSQLtxt.AppendLine(" ( ")
            strSQLtxt.AppendLine("   '" & dtRow.Item("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            strSQLtxt.AppendLine(" , '" & dtRow.Item("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' DELETE_FLG is 0 for the new row, as in the state insert.
            strSQLtxt.AppendLine(" ,0 ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                ' Each KASAN_KBN value is quoted and has its single quotes doubled. A DBNull
                ' becomes '', never NULL.
                strSQLtxt.AppendLine(" , '" & dtRow.Item("KASAN_KBN_" & intCnt.ToString).ToString.Replace("'", "''") & "' ")

            Next


            '末尾
            strSQLtxt.AppendLine(" ) ")

            strSQL = strSQLtxt.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：受給台帳詳細情報新規作成用SQL文作成
    '引数：dtRow：状態ＤＢより取得した行
    '戻値：SQL
    '機能：
    '備考：
    '******************************************************************************
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String

        ' Builds the T_JKSDAITYO_DETAIL insert. It has 7 fixed columns, then 5 amount columns for
        ' each index 1 to 12 (60), then 5 totals, 72 columns in all. Amounts go through
        ' clsCommon.funcCnvToDBData and are not wrapped in quotes.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("")

            '台帳テーブルに登録するインサートSQL文を作成します
            strSQLtxt.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strSQLtxt.AppendLine("(")
            strSQLtxt.AppendLine("   CERTIFICATION_ID ")
            strSQLtxt.AppendLine(" , TARGET_YEAR ")
            strSQLtxt.AppendLine(" , CREATE_DATE ")
            strSQLtxt.AppendLine(" , CREATE_USER_ID ")
            strSQLtxt.AppendLine(" , UPDATE_DATE ")
            strSQLtxt.AppendLine(" , UPDATE_USER_ID ")
            strSQLtxt.AppendLine(" , DELETE_FLG ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                ' The five names are interleaved per index: FEES_AMOUNT_1, REDUCE_AMOUNT_1 and so
                ' on up to TOTAL_AMOUNT_1, then the same five for index 2. The value loop further
                ' down must keep exactly this order.
                strSQLtxt.AppendLine(" , FEES_AMOUNT_" & intCnt.ToString)
                strSQLtxt.AppendLine(" , REDUCE_AMOUNT_" & intCnt.ToString)
                strSQLtxt.AppendLine(" , PAY_AMOUNT_" & intCnt.ToString)
                strSQLtxt.AppendLine(" , ADD_AMOUNT_" & intCnt.ToString)
                strSQLtxt.AppendLine(" , TOTAL_AMOUNT_" & intCnt.ToString)

            Next

            ' The five total columns come after all 60 indexed columns, matching the totals
            ' appended last in VALUES.
            strSQLtxt.AppendLine(" , FEES_TOTAL ")
            strSQLtxt.AppendLine(" , REDUCE_TOTAL ")
            strSQLtxt.AppendLine(" , PAY_TOTAL ")
            strSQLtxt.AppendLine(" , ADD_TOTAL ")
            strSQLtxt.AppendLine(" , ALL_TOTAL ")
            strSQLtxt.AppendLine(" ) ")
            strSQLtxt.AppendLine("VALUES ")
            strSQLtxt.AppendLine(" ( ")
            strSQLtxt.AppendLine("   '" & dtRow.Item("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            strSQLtxt.AppendLine(" , '" & dtRow.Item("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,0 ")

            '年度数繰り返し
            For intCnt As Integer = 1 To 12

                ' Each amount is inserted as the unquoted text returned by funcCnvToDBData. That
                ' helper's output therefore has to be a complete SQL literal on its own.
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_" & intCnt.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_" & intCnt.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_" & intCnt.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_" & intCnt.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_" & intCnt.ToString)))

            Next

            ' Totals are taken from dtRow as stored. They are not recomputed here from the twelve
            ' indexed amounts.
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_TOTAL")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_TOTAL")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_TOTAL")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_TOTAL")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ALL_TOTAL")))
            strSQLtxt.AppendLine(" ) ")

            strSQL = strSQLtxt.ToString()
        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function


    '******************************************************************************
    '機能：受給台帳グループ情報新規作成用SQL文作成
    '引数：dtRow：状態ＤＢより取得した行 2013/11/01
    '戻値：SQL
    '機能：
    '備考：
    '******************************************************************************
    Private Function CreateSQL_IncGroupInfo(ByVal dtRow As DataRow) As String

        ' Builds the T_GROUP_INFO insert, with 19 columns and one value each. Text columns go
        ' through clsDBCommon.RpKg inside quotes. Numeric columns go through funcCnvToDBData
        ' unquoted. START_YM and the two KIKAN columns go through funcCnvDateToDBDate.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("")

            '台帳テーブルに登録するインサートSQL文を作成します
            strSQLtxt.AppendLine("INSERT INTO T_GROUP_INFO ")
            strSQLtxt.AppendLine("(")
            strSQLtxt.AppendLine("   CERTIFICATION_ID ")
            strSQLtxt.AppendLine(" , GROUP_ID ")
            strSQLtxt.AppendLine(" , CREATE_DATE ")
            strSQLtxt.AppendLine(" , CREATE_USER_ID ")
            strSQLtxt.AppendLine(" , UPDATE_DATE ")
            strSQLtxt.AppendLine(" , UPDATE_USER_ID ")
            strSQLtxt.AppendLine(" , DELETE_FLG ")    '---2013/02/05
            strSQLtxt.AppendLine(" , GROUP_NAME ")
            strSQLtxt.AppendLine(" , UNITS ")
            strSQLtxt.AppendLine(" , START_YM ")
            strSQLtxt.AppendLine(" , REGISTER_KIKAN ")
            strSQLtxt.AppendLine(" , CREDIT_REGISTER_UNITS ")
            strSQLtxt.AppendLine(" , PLAN_BASE_AMOUNT ")
            strSQLtxt.AppendLine(" , FEES ")
            strSQLtxt.AppendLine(" , REDUCE_MONTH ")
            strSQLtxt.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            strSQLtxt.AppendLine(" , YEAR_UNITS_KIKANEND ")
            strSQLtxt.AppendLine(" , RUISEKI_UNITS ")
            strSQLtxt.AppendLine(" , BIKOU ")
            strSQLtxt.AppendLine(" ) ")
            strSQLtxt.AppendLine("VALUES ")
            strSQLtxt.AppendLine(" ( ")
            strSQLtxt.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' GROUP_ID is written unquoted through funcCnvToDBData, whereas CERTIFICATION_ID above
            ' is quoted.
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("GROUP_ID")))
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,0 ")    '---2013/02/05
            strSQLtxt.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("GROUP_NAME")) & "' ")
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("UNITS")))
            ' ToString is applied before the date conversion, so a DBNull value reaches
            ' funcCnvDateToDBDate as an empty string.
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow.Item("START_YM").ToString))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REGISTER_KIKAN")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("CREDIT_REGISTER_UNITS")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PLAN_BASE_AMOUNT")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_MONTH")))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow.Item("YEAR_UNITS_KIKANSTART").ToString))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow.Item("YEAR_UNITS_KIKANEND").ToString))
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("RUISEKI_UNITS")))
            ' BIKOU is the last value and closes the list in the same position as the BIKOU column
            ' name.
            strSQLtxt.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")

            '末尾
            strSQLtxt.AppendLine(" ) ")

            strSQL = strSQLtxt.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：受給台帳単位情報新規作成用SQL文作成
    '引数：dtRow：状態ＤＢより取得した行 2013/11/01
    '戻値：SQL
    '機能：
    '備考：
    '******************************************************************************
    Private Function CreateSQL_IncJyuTanni(ByVal dtRow As DataRow) As String

        ' Builds the T_JKSDAITYO_UNITS insert for one certification, group and target year. It has
        ' 8 fixed columns, 3 amounts for each index 1 to 12 (36), and BIKOU, 45 columns in all.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("")

            '台帳テーブルに登録するインサートSQL文を作成します
            strSQLtxt.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
            strSQLtxt.AppendLine("(")
            strSQLtxt.AppendLine("   CERTIFICATION_ID ")
            strSQLtxt.AppendLine(" , GROUP_ID ")
            strSQLtxt.AppendLine(" , TARGET_YEAR ")
            strSQLtxt.AppendLine(" , CREATE_DATE ")
            strSQLtxt.AppendLine(" , CREATE_USER_ID ")
            strSQLtxt.AppendLine(" , UPDATE_DATE ")
            strSQLtxt.AppendLine(" , UPDATE_USER_ID ")
            strSQLtxt.AppendLine(" , DELETE_FLG ")    '---2013/02/05

            '月数繰り返し 
            For i As Integer = 1 To 12
                ' Per index the order is FEES_AMOUNT, REDUCE_AMOUNT, PAY_AMOUNT, which the value
                ' loop below repeats.
                strSQLtxt.AppendLine(" , FEES_AMOUNT_" & i.ToString)
                strSQLtxt.AppendLine(" , REDUCE_AMOUNT_" & i.ToString)
                strSQLtxt.AppendLine(" , PAY_AMOUNT_" & i.ToString)
            Next
            strSQLtxt.AppendLine(" , BIKOU ")
            strSQLtxt.AppendLine(" ) ")
            strSQLtxt.AppendLine("VALUES ")
            strSQLtxt.AppendLine(" ( ")
            strSQLtxt.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("GROUP_ID")))
            ' TARGET_YEAR is quoted here, while GROUP_ID on the line above is unquoted.
            strSQLtxt.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQLtxt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQLtxt.AppendLine(" ,0 ")    '---2013/02/05
            '月数繰り返し 
            For i As Integer = 1 To 12
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_" & i.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_" & i.ToString)))
                strSQLtxt.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_" & i.ToString)))
            Next

            ' Here BIKOU is converted with ToString before RpKg, so RpKg receives a String, never
            ' DBNull.
            strSQLtxt.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("BIKOU").ToString) & "' ")

            '末尾
            strSQLtxt.AppendLine(" ) ")

            strSQL = strSQLtxt.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
    '******************************************************************************
    '機能：申請情報の採番連番チェック用
    '引数：
    '戻値：True:重複なし　False:重複あり
    '機能：採番された連番が重複しないかのチェック
    '備考：
    '******************************************************************************
    Private Function DuplicateStateManegeSearch() As Boolean

        ' Returns True when no T_STATE_MANAGE row in the current school scope and year already
        ' uses the serial number held in iSinseiNo. That field must be assigned before the call.
        Dim blnRet As Boolean = True

        Try
            ' The Using block disposes the clsDBCommon even when an exception leaves the inner
            ' Try.
            Using clsDB As New clsDBCommon()

                Try
                    'DBオープン
                    clsDB.Open(strSchoolFile)

                    'トランザクション開始
                    clsDB.BeginTransaction()

                    'DataTable初期化　
                    Dim dtTableM As New DataTable
                    ' The count query is built by CreateSQL_SearchSinseiRenban, so it applies the
                    ' same prefecture, school type, school, course and year conditions.
                    clsDB.Fill(CreateSQL_SearchSinseiRenban(iSinseiNo), dtTableM)

                    '該当連番が状態ＤＢに存在しない場合
                    If dtTableM.Rows(0).Item("COUNT") = 0 Then
                        blnRet = True
                    Else
                        blnRet = False
                    End If

                Catch ex As Exception
                    ' Rollback runs before the rethrow, so the transaction begun above is ended
                    ' before Finally closes the connection.
                    clsDB.Rollback()
                    Throw ex
                Finally
                    clsDB.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return blnRet

    End Function

    '******************************************************************************
    '機能：状態管理テーブルの申請情報が削除されていないかチック
    '引数：
    '戻値：True:該当あり　False:該当なし
    '機能：申請情報が削除されていないかチック
    '備考：
    '******************************************************************************
    Private Function DisideStateManegeSearch() As Boolean

        ' Returns True when the serial number in iSinseiNo has at least one T_STATE_MANAGE row
        ' with STATUS '3' in the current scope, and False when the count is 0.
        Dim blnRet As Boolean = True

        Try
            Using clsDB As New clsDBCommon()

                Try
                    'DBオープン
                    clsDB.Open(strSchoolFile)

                    'トランザクション開始
                    clsDB.BeginTransaction()

                    'DataTable初期化　
                    Dim dtTableM As New DataTable
                    ' The STATUS filter is part of this query, so a row with the same serial
                    ' number but another status counts as no match.
                    clsDB.Fill(CreateSQL_SearchDisideSinseiRenban(iSinseiNo), dtTableM)

                    '該当申請書が状態ＤＢに存在する場合
                    If dtTableM.Rows(0).Item("COUNT") <> 0 Then
                        blnRet = True
                    Else
                        blnRet = False
                    End If

                Catch ex As Exception
                    clsDB.Rollback()
                    Throw ex
                Finally
                    clsDB.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return blnRet

    End Function

    '******************************************************************************
    '機能：生徒申請関連テーブルに登録件数チェック
    '引数：なし
    '戻値：True:正常終了　False:処理中断
    '機能：生徒申請関連テーブルに登録件数が１件以上の場合、エラーを返す
    '　　　既に申請を実施されている申請書を 登録できないため
    '備考：
    '******************************************************************************
    Private Function StudentShinseiCheck() As Boolean
        ' Checks every certification ID in dstData's T_JKSDAITYO_BASE table against existing
        ' applications. It returns False after warning on the first ID that already has one. With
        ' an empty table the loop does not run and the result stays True.
        Dim blnRet As Boolean = True    '戻り値

        Try

            Using clsDB As New clsDBCommon()

                Try
                    'DBオープン
                    clsDB.Open(strSchoolFile)

                    ' No transaction is opened in this check, so the error path below only
                    ' rethrows and needs no rollback.
                    For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows


                        'DataTable初期化　
                        Dim dtTableM As New DataTable
                        ' The CERTIFICATION_ID item is an Object passed where a String is
                        ' expected, so it is converted implicitly when the call is made.
                        clsDB.Fill(CreateSQL_SearchStudentShinsei(dtRow.Item("CERTIFICATION_ID")), dtTableM)

                        '初回申請ができるケースでは、存在しない場合
                        If dtTableM.Rows(0).Item("COUNT") <> 0 Then
                            ' The warning MSG_016 comes from the message table for FRM_ID, and the
                            ' user only has to confirm it with OK.
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""),
                                                            MessageBoxIcon.Exclamation,
                                                            MessageBoxButtons.OK,
                                                            MessageBoxDefaultButton.Button1)
                            blnRet = False
                            ' Leaving the loop at the first hit means the warning is shown once,
                            ' however many rows would match.
                            Exit For

                        End If
                    Next

                Catch ex As Exception
                    Throw ex
                Finally
                    clsDB.Close()
                End Try

            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return blnRet

    End Function
    '******************************************************************************
    '機能：連番の状態管理テーブルの登録情報があった場合採番連番をもとに状態管理テーブルの
    '       該当データを取得するＳＱＬを作成する
    '引数：serialNum:連番
    '戻値：SQL
    '機能：連番の状態管理テーブルの登録情報があった場合採番連番をもとに状態管理テーブルの
    '       該当データを取得するＳＱＬを返す
    '備考：
    '******************************************************************************
    Private Function CreateSQL_SearchSinseiRenban(ByVal serialNum As String) As String

        ' Counts T_STATE_MANAGE rows that match the serial number within the scope held in
        ' clsDefine: prefecture code, school type, school, course and processing year. Only the
        ' serial number has its quotes doubled.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("SELECT COUNT(*) AS COUNT ")
            strSQLtxt.AppendLine("FROM T_STATE_MANAGE ")
            strSQLtxt.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            strSQLtxt.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQLtxt.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQLtxt.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQLtxt.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The VB Replace doubles quotes in the serial number, for example 12'3 becomes
            ' '12''3'.
            strSQLtxt.AppendLine(" AND SERIAL_NUMBER = '" & Replace(serialNum, "'", "''") & "' ")

            strSQL = strSQLtxt.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：連番の状態管理テーブルの該当データを削除するＳＱＬを作成する
    'P_1776 課題管理№425
    '引数：serialNum:連番
    '戻値：SQL
    '機能：連番の状態管理テーブルの該当データを削除するＳＱＬを返す
    '備考：
    '******************************************************************************
    Private Function CreateSQL_DeleteStateManegeMax(ByVal serialNum As String) As String

        ' Builds a DELETE with the same six WHERE conditions as CreateSQL_SearchSinseiRenban. It
        ' therefore removes exactly the rows that query counts for the same serial number.
        Dim strSQL As String

        Try
            'ログ出力 
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_DeleteStateManegeMax：開始", Nothing)

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("DELETE ")
            strSQLtxt.AppendLine("FROM T_STATE_MANAGE ")
            strSQLtxt.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            strSQLtxt.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQLtxt.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQLtxt.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQLtxt.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQLtxt.AppendLine(" AND SERIAL_NUMBER = '" & Replace(serialNum, "'", "''") & "' ")

            strSQL = strSQLtxt.ToString

        Catch ex As Exception
            ' The end trace is written in Finally, so each start entry is paired with an end entry
            ' whether or not an exception occurs.
            Throw ex

        Finally
            'ログ出力 
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_DeleteStateManegeMax：終了", Nothing)

        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：連番の状態管理テーブルの登録情報があった場合採番連番をもとに状態管理テーブルの
    '       該当データを取得するＳＱＬを作成する
    '引数：serialNum:連番
    '戻値：SQL
    '機能：連番の状態管理テーブルの登録情報があった場合採番連番をもとに状態管理テーブルの
    '       該当データを取得するＳＱＬを返す
    '備考：
    '******************************************************************************
    Private Function CreateSQL_SearchDisideSinseiRenban(ByVal serialNum As String) As String

        ' Same scope and serial-number conditions as CreateSQL_SearchSinseiRenban, with one more
        ' condition on STATUS.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("SELECT COUNT(*) AS COUNT ")
            strSQLtxt.AppendLine("FROM T_STATE_MANAGE ")
            strSQLtxt.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            strSQLtxt.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQLtxt.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQLtxt.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQLtxt.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQLtxt.AppendLine(" AND SERIAL_NUMBER = '" & Replace(serialNum, "'", "''") & "' ")
            ' With this condition, rows for the same serial number whose STATUS is not '3' are not
            ' counted.
            strSQLtxt.AppendLine(" AND STATUS = '3' ")

            strSQL = strSQLtxt.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function


    '******************************************************************************
    '機能：生徒申請用関連用
    '引数：pStrCertificationStatus:認定ID
    '戻値：SQL
    '機能：すでに他書類で申請中かチェックする
    '備考：
    '******************************************************************************
    Private Function CreateSQL_SearchStudentShinsei(ByVal pStrCertificationStatus As String) As String

        ' Counts T_SHINSEIINFO rows for one certification ID whose linked T_STATE_MANAGE row is in
        ' the current school type, school and course and has SYORI_KBN other than '01'. The query
        ' has no year or prefecture condition, so it counts across every target year.
        Dim strSQL As String

        Try

            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("SELECT COUNT(*) AS COUNT ")
            strSQLtxt.AppendLine("FROM T_SHINSEIINFO ")
            strSQLtxt.AppendLine("INNER JOIN T_STATE_MANAGE ")
            strSQLtxt.AppendLine("ON ")
            ' Rows are linked only through the serial number. Each T_STATE_MANAGE row that shares
            ' a serial number with an application row adds to the count.
            strSQLtxt.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            strSQLtxt.AppendLine("WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & Replace(pStrCertificationStatus, "'", "''") & "' ")
            strSQLtxt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQLtxt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQLtxt.AppendLine(" AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQLtxt.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN <> '01' ")

            strSQL = strSQLtxt.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '******************************************************************************
    '機能：申請情報テーブルを認定IDを元に削除するＳＱＬを作成する
    '引数：dtCretificationID:認定ID
    '戻値：SQL
    '機能：申請情報テーブルを認定IDを元に削除するＳＱＬを返す
    '備考：
    '******************************************************************************
    Private Function CreateSQL_ShinseiInfoDelete(ByVal dtCretificationID As String) As String

        ' Builds a DELETE that removes every T_SHINSEIINFO row for the given certification ID,
        ' with no school or year condition, and writes start and end trace entries around the
        ' build.
        Dim strSQL As String
        Try
            'ログ出力 
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_ShinseiInfoDelete：開始", Nothing)
            Dim strSQLtxt As New StringBuilder

            strSQLtxt.AppendLine("DELETE ")
            strSQLtxt.AppendLine("FROM   T_SHINSEIINFO  ")
            ' The certification ID has its quotes doubled the same way as the serial numbers
            ' above.
            strSQLtxt.AppendLine("WHERE  CERTIFICATION_ID = '" & Replace(dtCretificationID, "'", "''") & "' ")
            strSQL = strSQLtxt.ToString
        Catch ex As Exception
            Throw ex
        Finally
            'ログ出力 
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_ShinseiInfoDelete：終了", Nothing)
        End Try

        Return strSQL

    End Function

End Class
