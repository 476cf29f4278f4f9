' Saves the edited certification data into the W_ work tables of the school database opened from
' strSchoolFile, using SQLite statements built as strings. chkWorkData is the gate: it rejects an
' empty batch, any row with STATUS 2, or a duplicate reported by DuplicateDBCheck. workDataInsert
' then opens one transaction and takes a single school serial number for the whole batch. For each
' base row it writes a loss row and a new-qualification row to W_SHINSEIINFO, then clears and
' refills that ID's rows in each related work table from the matching dstData table. Any exception
' rolls back the whole batch.
Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an INSERT of one row into T_JKSDAITYO_DETAIL from dtRow. There are 72 values in all:
    ''' 7 key and audit values, then 60 monthly amounts, then 5 totals. Values line up with the
    ''' column list by position only, so a column added to one list must be added at the same place
    ''' in the other.
    ''' </summary>
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String
        Try
            Dim strSQL As New System.Text.StringBuilder
            Dim cnt As Integer

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' For each month 1 to 12 the five columns are emitted in this order: FEES, REDUCE,
            ' PAY, ADD, TOTAL. For example, month 2 gives FEES_AMOUNT_2 through TOTAL_AMOUNT_2 as
            ' columns 13 to 17.
            For cnt = 1 To 12
                strSQL.AppendLine(" , FEES_AMOUNT_" & cnt.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & cnt.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & cnt.ToString)
                strSQL.AppendLine(" , ADD_AMOUNT_" & cnt.ToString)
                strSQL.AppendLine(" , TOTAL_AMOUNT_" & cnt.ToString)
            Next
            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Single quotes are doubled so that an ID or year containing ' stays inside the SQL
            ' string literal.
            strSQL.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "' ")
            strSQL.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' New detail rows always start with DELETE_FLG 0.
            strSQL.AppendLine(" ,0 ")
            ' The value loop must walk the months and amounts in exactly the order of the column
            ' loop above. Each cell goes through funcCnvToDBData rather than being quoted here.
            For cnt = 1 To 12
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & cnt.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & cnt.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & cnt.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_AMOUNT_" & cnt.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & cnt.ToString)))
            Next
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")))
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' ワークデータが存在しない場合は更新処理を行わない
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkWorkData() As Boolean

        Try
            ' With no base rows there is nothing to save, so the user is warned and the save
            ' stops.
            If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '1件でもエラーデータがあれば更新できない
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & 2).Length > 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", "", "", ""), MessageBoxIcon.Exclamation,
                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '資格証情報重複チェック
            If DuplicateDBCheck() Then

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", "", "", ""), MessageBoxIcon.Exclamation,
                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                setDataGridView()
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

        ' Reached only when all three checks pass.
        Return True
    End Function

    ''' <summary>
    ''' 受給資格ワークデータを登録する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function workDataInsert() As Boolean
        Dim strCertiificationID As String
        Dim result As Boolean

        ' Stays False unless the commit succeeds, so every failure path reports False to the
        ' caller.
        result = False

        Using dbmain As New clsDBCommon

            Try
                'オブジェクトオープン
                dbmain.Open(CStr(strSchoolFile))

                'トランザクション開始
                dbmain.BeginTransaction()

                'W_STATE_MANAGE採番値取得
                Dim tblWorkJksState As New DataTable

                ' The school serial number is fetched once, before the loop, so every
                ' certification saved in this batch shares the same intStateMax.
                dbmain.Fill(CreateSQL_GetWorkJksStateMax, tblWorkJksState)

                Dim intStateMax As Integer
                ' SRL_MAX can come back as zero-padded text, for example '000042'; adding 1 turns
                ' it into 43. With both work tables empty the query gives 0, so intStateMax is 1.
                intStateMax = tblWorkJksState.Rows(0).Item("SRL_MAX") + 1

                ' Work rows are replaced per certification. Each base row drives a delete and
                ' reinsert of its own ID's rows in every W_ table below, all inside the one
                ' transaction.
                For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    '証明書ＩＤを保持
                    strCertiificationID = CStr(dtRow("CERTIFICATION_ID")).Replace("'", "''")

                    'Ｗ_申請情報の削除
                    dbmain.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    Dim tblWorkShinseiInfo As New DataTable

                    dbmain.Fill(CreateSQL_WorkShinseiInfoMaxGet(strCertiificationID), tblWorkShinseiInfo)

                    Dim intSerialNo As Integer

                    ' The preceding DELETE has already removed every W_SHINSEIINFO row for this ID
                    ' in this transaction, so the max returns 0 here and intSerialNo is 1. The
                    ' loss row then gets 1 and the new-qualification row gets 2.
                    intSerialNo = tblWorkShinseiInfo.Rows(0).Item("SERIAL_MAX") + 1

                    ' Ｗ_申請情報の削除
                    dbmain.Execute(CreateSQL_WorkShinseiInfoDelete(strCertiificationID))

                    '資格喪失
                    dbmain.Execute(CreateSQL_InsertWorkSinseiInfoSk(dtRow, intSerialNo, intStateMax))

                    '新規資格
                    dbmain.Execute(CreateSQL_InsertWorkSinseiInfoSy(dtRow, intSerialNo + 1, intStateMax))

                    ' Ｗ_授業料給付金 (変更所得状況)
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    ' Each remaining block follows the same pattern: delete the ID's work rows,
                    ' then insert every dstData row whose CERTIFICATION_ID matches. A table with
                    ' no matching rows is left empty for that ID.
                    Dim dtNew As DataRow

                    ' Income rows are tied to the serial number of the new-qualification
                    ' application (intSerialNo + 1), not to the loss application.
                    For Each dtNew In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_InsertWorkSyunyu(dtNew, intSerialNo + 1))
                    Next

                    ' Ｗ_授業料給付金
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    ' This Select finds the very base row being looped over, plus any other base
                    ' row with the same ID.
                    For Each dtNew In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_InsertWorkDaityouBase(dtNew))
                    Next

                    ' Ｗ_授業料給付金(学生状況)
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    For Each dtNew In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_IncWorkJyuState(dtNew))
                    Next

                    ' Ｗ_授業料給付金(支援措置)  
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    For Each dtNew In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_IncWorkJyuKasan(dtNew))
                    Next

                    ' Ｗ_授業料給付金(納入額等） 
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    ' Detail rows use CreateSQL_IncWorkJyuDtl, not CreateSQL_IncJyuDtl at the top
                    ' of this class, which targets T_JKSDAITYO_DETAIL.
                    For Each dtNew In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_IncWorkJyuDtl(dtNew))
                    Next

                    ' Ｗ_グループ情報 
                    dbmain.Execute("DELETE FROM W_GROUP_INFO WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    For Each dtNew In dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_IncWorkGroupInfo(dtNew))
                    Next

                    'Ｗ_授業料給付金 （単位） 
                    dbmain.Execute("DELETE FROM W_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strCertiificationID & "'")

                    For Each dtNew In dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & strCertiificationID & "'")
                        dbmain.Execute(CreateSQL_IncWorkJyuTanni(dtNew))
                    Next

                Next
                'コミット
                dbmain.Commit()
                ' Set only after Commit returns, so a commit failure still yields False.
                result = True

            Catch ex As Exception
                ' ロールバック
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                ' The error is logged before the rollback, so it is recorded even if the rollback
                ' itself throws.
                dbmain.Rollback()

                ' The Finally block still runs and closes the connection before this False is
                ' returned.
                Return result

            Finally
                'オブジェクトクローズ
                dbmain.Close()

            End Try

        End Using

        ' Reached after a successful commit, with result True.
        Return result

    End Function

    ''' <summary>
    ''' 申請情報ワークMAX値取得
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_WorkShinseiInfoMaxGet(ByVal dCertificationID As String) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：開始", Nothing)

            Dim strSQL As New System.Text.StringBuilder

            ' ifnull turns the NULL that max returns over no matching rows into 0, so the caller
            ' can always add 1.
            strSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            strSQL.AppendLine("FROM   W_SHINSEIINFO  ")
            ' The ID is inserted verbatim, so callers must pass it already quote-doubled, as
            ' workDataInsert does.
            strSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & dCertificationID & "' ")
            ' Only rows with STATUS 1 are counted; rows with any other status do not affect the
            ' next serial number.
            strSQL.AppendLine("AND    STATUS = 1 ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：終了", Nothing)

        End Try

    End Function


    Private Function CreateSQL_GetWorkJksStateMax() As String
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            ' The outer max picks the larger of the two per-table maxima. For example, '000042'
            ' from W_SHINSEIINFO and '000057' from W_STATE_MANAGE give '000057'.
            strSQL.AppendLine("  max( SRL_MAX ) as SRL_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            ' Padding with six zeros and keeping the last six characters makes text comparison
            ' follow numeric order up to six digits. For example, 42 becomes '000042', which sorts
            ' after '000009'. Longer numbers keep only their last six digits.
            strSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            strSQL.AppendLine("  FROM   W_SHINSEIINFO ")
            strSQL.AppendLine("  UNION ALL ")
            strSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            strSQL.AppendLine("  FROM   W_STATE_MANAGE ")
            strSQL.AppendLine(") ")
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報ワークデータ削除SQL作成
    ''' </summary>
    ''' <param name="dtCretificationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_WorkShinseiInfoDelete(ByVal dtCretificationID As String) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]CreateSQL_ShinseiInfoDelete：開始", Nothing)

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("DELETE ")
            strSQL.AppendLine("FROM   W_SHINSEIINFO  ")
            ' Like the max query, this expects an ID that is already quote-doubled.
            strSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & dtCretificationID & "' ")
            ' Only STATUS 1 rows for the ID are removed; rows with other statuses remain.
            strSQL.AppendLine("AND    STATUS = 1 ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]CreateSQL_ShinseiInfoDelete：終了", Nothing)

        End Try

    End Function

    ''' <summary>
    ''' 申請情報に更新登録する(資格喪失)
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer, _
                                                   ByVal iSchoolSerialNo As Integer) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")

            strSQL.AppendLine("INSERT INTO W_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("  CERTIFICATION_ID ")
            strSQL.AppendLine(" ,SERIAL_NUMBER ")
            strSQL.AppendLine(" ,DELETE_FLG ")
            strSQL.AppendLine(" ,APPLY_KUBUN ")
            strSQL.AppendLine(" ,START_YM ")
            strSQL.AppendLine(" ,APPLY_DAY ")
            strSQL.AppendLine(" ,STATUS ")
            strSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' The ID is taken from the row and passed through RpKg, not from the string prepared
            ' by the caller.
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" , " & iSerialNo)
            strSQL.AppendLine(" ,0 ")
            ' APPLY_KUBUN '01' marks this row as the loss application; the companion insert uses
            ' '04'.
            strSQL.AppendLine(" ,'01' ")
            ' START_YM is the first day of the month of the row's APPLY_DAY. For example, an
            ' APPLY_DAY of 2/17 gives 2/1 of that year. A non-date APPLY_DAY makes CDate throw,
            ' which rolls back the caller's transaction.
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString())))))
            ' APPLY_DAY comes from the on-screen certificate date, not from the row, so every
            ' application in the batch gets the same date.
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            strSQL.AppendLine(" ,'1' ")
            ' SCHOOL_SERIAL_NUMBER is the batch-wide number the caller derived from the
            ' W_SHINSEIINFO and W_STATE_MANAGE maxima.
            strSQL.AppendLine(" , " & iSchoolSerialNo)
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 申請情報に更新登録する(新規資格)
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer, _
                                                      ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")

            strSQL.AppendLine("INSERT INTO W_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("  CERTIFICATION_ID ")
            strSQL.AppendLine(" ,SERIAL_NUMBER ")
            strSQL.AppendLine(" ,DELETE_FLG ")
            strSQL.AppendLine(" ,APPLY_KUBUN ")
            strSQL.AppendLine(" ,START_YM ")
            strSQL.AppendLine(" ,STATUS ")
            strSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            ' The column order differs from the loss insert: APPLY_DAY comes after
            ' SCHOOL_SERIAL_NUMBER here. The VALUES list below follows this order.
            strSQL.AppendLine(" ,APPLY_DAY ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" , " & iSerialNo)
            strSQL.AppendLine(" ,0 ")
            ' APPLY_KUBUN '04' marks the new-qualification application. Apart from kubun, serial
            ' and column order, the values match the loss insert.
            strSQL.AppendLine(" ,'04' ")
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString())))))
            strSQL.AppendLine(" ,'1' ")
            strSQL.AppendLine(" , " & iSchoolSerialNo)
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 変更所得状況ワークに登録
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("  CERTIFICATION_ID ")
            strSQL.AppendLine(" ,SERIAL_NUMBER ")
            strSQL.AppendLine(" ,DELETE_FLG ")
            strSQL.AppendLine(" ,KIKAN_KBN ")
            strSQL.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            strSQL.AppendLine(" ,GUARDIAN_1_INCOME ")
            strSQL.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            strSQL.AppendLine(" ,GUARDIAN_2_INCOME ")
            strSQL.AppendLine(" ,KASAN_KBN ")
            strSQL.AppendLine(" ,TARGET_YEAR ")
            strSQL.AppendLine(" ,INCOME_KIKAN ")
            strSQL.AppendLine(" ,CREATE_DATE ")
            strSQL.AppendLine(" ,CREATE_USER_ID ")
            strSQL.AppendLine(" ,UPDATE_DATE ")
            strSQL.AppendLine(" ,UPDATE_USER_ID ")
            strSQL.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            strSQL.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            strSQL.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' Every value here, including the integer serial number, is written as a quoted
            ' literal after RpKg, so the database receives text.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            strSQL.AppendLine(" , 0 ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' These last three values must stay in step with SHINSEI_SHINAI_FLG and the two _2
            ' income columns, which are listed after the audit columns.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
