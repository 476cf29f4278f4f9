' Builds the in-memory working tables for the income-status notification screen, checks that base
' data was loaded into them, and writes the notification into the school database's
' W_STATE_MANAGE, W_SHINSEIINFO and W_JKSDAITYO_SYUNYU tables in one transaction. InitMakeTable
' must run first because the other methods read g_dstData tables by name. InsertWorkData assigns a
' new serial in g_intSinseiNo and adds a status row under that serial. For each T_SHINSEIINFO row
' it replaces earlier processing-category '04' records and links the new application and income
' rows to that status row. The SQL builders read shared state: g_intSinseiNo, g_intModifyNo,
' g_strCSVFileName, the date picker and the school key in clsDefine. The two search builders
' filter on the same school key and category '04' that the inserts write.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

#Region "宣言"

    'データテーブル

    '====================================
    ' 入力用項目
    '------------------------------------

#End Region

#Region "申請情報の入力処理"

    '********************************************************************************
    '機能      :ワークテーブル作成 
    '引数      :なし
    '返り値    :なし
    '機能説明  :ワークテーブル作成
    '           
    '備考      :
    '********************************************************************************
    Private Sub InitMakeTable()


        ' The Try only logs and rethrows, so a failed schema read leaves g_dstData as a new
        ' DataSet that is missing the later tables.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]InitMakeTable：開始", Nothing)

            ' ワークテーブル作成
            g_dstData = New DataSet

            '学校マスターの調書作成状況を参照し、更新する
            Dim t As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Each table gets an extra decimal ROW_ID column to hold the base record's ROWID,
            ' which the search SQL below returns under the alias ROW_ID.
            t.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '申請の情報を取得するためのテーブルを作成
            Dim t2 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            ' T_SHINSEIINFO gets three extra columns besides ROW_ID. SHINSEI_EXISTS_STATUS
            ' receives the '1'/'0' value that CreateSQL_SearchWorkShinseiInfo computes.
            t2.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            t2.Columns.Add("DGV_STATUS", Type.GetType("System.Decimal"))
            t2.Columns.Add("JUKYU_SERIAL_NUMBER", Type.GetType("System.Decimal"))
            '申請内容のレコード存在フラグ
            t2.Columns.Add("SHINSEI_EXISTS_STATUS", Type.GetType("System.String"))

            '収入状況届出のための情報取得テーブルを作成（審査を求める場合)
            Dim t3 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_SYUNYU")
            t3.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_BASE
            Dim t5 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            t5.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_STATE
            Dim t6 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            t6.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_KASAN
            Dim t7 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            t7.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_DETAIL
            Dim t8 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            t8.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_TEISHI
            Dim t9 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            t9.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_GROUP_INFO
            Dim t_syunyu As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            t_syunyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_UNITS
            Dim tUnits As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            tUnits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))


            ' Other methods fetch these tables by name, such as g_dstData.Tables("T_SHINSEIINFO"),
            ' so each schema table must keep its database table name. Replacing g_dstData above
            ' discards any rows loaded earlier.
            g_dstData.Tables.Add(t)                 'T_STATE_MANAGE
            g_dstData.Tables.Add(t2)                'T_SHINSEIINFO
            g_dstData.Tables.Add(t3)                'T_JKSDAITYO_SYUNYU
            g_dstData.Tables.Add(t5)                'T_JKSDAITYO_BASE
            g_dstData.Tables.Add(t6)                'T_JKSDAITYO_STATE
            g_dstData.Tables.Add(t7)                'T_JKSDAITYO_KASAN
            g_dstData.Tables.Add(t8)                'T_JKSDAITYO_DETAIL
            g_dstData.Tables.Add(t9)                'T_JKSDAITYO_TEISHI
            g_dstData.Tables.Add(t_syunyu)          'T_GROUP_INFO
            g_dstData.Tables.Add(tUnits)            'T_JKSDAITYO_UNITS

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]InitMakeTable：終了", Nothing)

        End Try

    End Sub


    '********************************************************************************
    '機能      :ワークデータチェック
    '引数      :なし
    '返り値    :データ連結成否(True:成功,False:失敗)
    '機能説明  :
    '           
    '備考      :
    '********************************************************************************
    Private Function ChkWorkData() As Boolean


        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]ChkWorkData：開始", Nothing)

            ' Relies on InitMakeTable having added T_JKSDAITYO_BASE. An empty base table means
            ' there is nothing to process: the user sees warning MSG_002 and the caller gets
            ' False.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then

                '該当データは存在しません。
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""),
                           MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ' Returning inside the Try still runs the Finally, so the end-of-method trace is
                ' logged on this path too.
                Return False
            End If
        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]ChkWorkData：終了", Nothing)

        End Try

        ' Reached only when the base table has at least one row.
        Return True

    End Function

    '*******************************************************************************
    '機能      : 新規データ登録
    '引数      : なし
    '返り値    : True:正常　False:エラー
    '機能説明  : 
    '       
    '備考      :
    '*******************************************************************************
    Private Function InsertWorkData() As Boolean

        'エラーフラグ
        Dim blnErrFlag As Boolean = False
        ' A single clsDBCommon connection and transaction carries every delete and insert below,
        ' so the whole notification is saved or rolled back as one unit.
        Using cmdDB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]InsertWorkData：開始", Nothing)

                cmdDB.Open(g_strSchoolFile)
                ' The transaction starts before the serial is read, so the max lookup and the
                ' inserts that use it happen inside the same transaction.
                cmdDB.BeginTransaction()

                'DBコネクション
                '新しい申請NOを採番
                Dim dt As New DataTable
                ' Reads the largest six-character serial across W_SHINSEIINFO and W_STATE_MANAGE.
                ' The result is a string such as '000042', or 0 when both tables are empty.
                cmdDB.Fill(CreateSQL_GetWorkJksStateMax(), dt)
                ' With Option Strict Off, the late-bound addition turns '000042' + 1 into 43, and
                ' 0 + 1 into 1. The next statement clears any status row already carrying this
                ' serial, and the one after it inserts the status row that every W_SHINSEIINFO row
                ' below links to through SCHOOL_SERIAL_NUMBER.
                g_intSinseiNo = dt.Rows(0)("SRL_MAX") + 1

                'ステータス管理の挿入は一度削除してから行う
                cmdDB.Execute("DELETE FROM W_STATE_MANAGE WHERE SERIAL_NUMBER = '" & g_intSinseiNo & "'")

                'ステータス管理挿入
                cmdDB.Execute(Me.CreateSQL_InsertWorkSt())

                '給付の申請内容のデータを挿入する
                For Each t_row As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    Dim strCertificationID As String
                    Dim dtShinseiInfoExists As DataTable
                    Dim dtJksSyunyu As DataTable
                    Dim iShinseiInfoMaxSerial As Integer

                    ' The income rows are deleted before the application rows on purpose. The
                    ' income delete's EXISTS test joins W_SHINSEIINFO to a '04' status row, so
                    ' deleting the application row first would make that test fail and leave the
                    ' income rows in place.
                    strCertificationID = t_row("CERTIFICATION_ID")

                    '調書を削除
                    cmdDB.Execute(CreateSQL_DeleteWorkJksSyunyu(strCertificationID))
                    '届出内容を削除
                    cmdDB.Execute(CreateSQL_DeleteWorkShinseiInfo(strCertificationID))

                    '新しい申請内容連番を設定する
                    dtShinseiInfoExists = New DataTable
                    ' The serial is taken after the deletes, so it counts only the surviving rows
                    ' for this certification ID. If rows 1 and 2 survive, the new row gets 3; if
                    ' none survive, ifnull yields 0 and the new row gets 1.
                    cmdDB.Fill(CreateSQL_GetWorkShinseiInfoMax(strCertificationID), dtShinseiInfoExists)
                    ' The same per-ID serial is used for the income row below, because the search
                    ' SQL joins the two tables on both CERTIFICATION_ID and SERIAL_NUMBER.
                    iShinseiInfoMaxSerial = dtShinseiInfoExists.Rows(0)("SERIAL_MAX") + 1

                    '給付の申請内容のデータを挿入する
                    cmdDB.Execute(CreateSQL_InsertWorkSinseiInfoSy(t_row, iShinseiInfoMaxSerial))


                    '特別児童扶養当y収入テーブルを挿入する
                    For Each t_jksrow As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows

                        ' Matches on the first column of the in-memory income row, as a string,
                        ' against the certification ID. If no row matches, this application is
                        ' saved without an income row.
                        If t_jksrow(0).ToString.Equals(strCertificationID) Then
                            cmdDB.Execute(Me.CreateSQL_InsertWorkSyunyu(t_jksrow, iShinseiInfoMaxSerial))
                            ' Exit For means only the first matching income row is inserted. Any
                            ' later duplicate for the same ID is ignored.
                            Exit For
                        End If

                    Next

                Next

                '不要なステータス管理を削除
                cmdDB.Execute(CreateSQL_DeleteWorkSt)

                ' The commit follows the orphan-status delete. That delete removes every status
                ' row that no W_SHINSEIINFO row references, including older ones emptied by the
                ' deletes above. If T_SHINSEIINFO had no rows, it also removes the status row just
                ' inserted.
                cmdDB.Commit()
                ' The function returns True after a commit. Every failure is rethrown from the
                ' Catch rather than reported as False.
                Return True

            Catch ex As Exception

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                ' The rollback undoes the status row and every per-row delete and insert made so
                ' far, so a failure partway through the loop leaves the work tables as they were.
                cmdDB.Rollback()

                Throw ex


            Finally
                'DBコネクションの切断
                cmdDB.Close()

                ' The Finally closes the connection on both the success and failure paths before
                ' the Using block disposes cmdDB.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]InsertWorkData：終了", Nothing)


            End Try

        End Using

    End Function

    '********************************************************************************
    '機能      :収入状況届出・Max取得用SQL文作成
    '引数      : なし
    '返り値    : SQL文
    '機能説明  :SQL文を作成する
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_GetWorkJksStateMax() As String


        Dim strSQL As String

        Try

            Dim stbSQL As New StringBuilder


            ' Both inner queries left-pad the serial with zeros and keep the last six characters,
            ' so max() compares strings of equal length. For example, 42 becomes '000042' and 137
            ' becomes '000137', so the string order matches the numeric order.
            stbSQL.AppendLine("SELECT ")
            stbSQL.AppendLine("  max( SRL_MAX ) as SRL_MAX ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("( ")
            ' 申請情報の連番の最大値を取得するため、UNIONをしている
            stbSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            stbSQL.AppendLine("  FROM   W_SHINSEIINFO ")
            stbSQL.AppendLine("  UNION ALL ")
            ' The status table is included as well as W_SHINSEIINFO, so the new serial also stays
            ' above a status serial that has no application row yet. The outer max picks the
            ' larger of the two results.
            stbSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            stbSQL.AppendLine("  FROM   W_STATE_MANAGE ")
            stbSQL.AppendLine(") ")

            strSQL = stbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Returns the highest W_SHINSEIINFO SERIAL_NUMBER for one certification ID. InsertWorkData
    ''' adds 1 to get the next per-ID serial.
    ''' </summary>
    Private Function CreateSQL_GetWorkShinseiInfoMax(ByVal dCertificationID As String) As String


        Dim strSQL As String

        Try

            Dim stbSQL As New StringBuilder

            ' ifnull turns the NULL that max() gives for an ID with no rows into 0, so the
            ' caller's + 1 yields 1.
            stbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            stbSQL.AppendLine("FROM   W_SHINSEIINFO  ")
            ' The ID passes through clsDBCommon.RpKg before it is placed between single quotes in
            ' the SQL text.
            stbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            strSQL = stbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :  届出内容の削除
    '引数      :  dtCretificationID - DataRow(PrimaryKey)
    '返り値    : SQL文
    '機能説明  :  SQL文を作成する
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_DeleteWorkShinseiInfo(ByVal dtCretificationID As String) As String


        Dim strSQL As String

        Try

            Dim strDelete As New StringBuilder

            strDelete.AppendLine("DELETE ")
            strDelete.AppendLine("FROM ")
            strDelete.AppendLine(" W_SHINSEIINFO ")
            strDelete.AppendLine("WHERE ")
            ' Only rows for this ID that also meet both conditions below are removed. Application
            ' rows of any other status or processing category stay in place.
            strDelete.AppendLine(" CERTIFICATION_ID = '" + clsDBCommon.RpKg(dtCretificationID) + "' ")
            strDelete.AppendLine(" AND    STATUS = 1 ")
            ' The EXISTS test is correlated on SCHOOL_SERIAL_NUMBER. A row is deleted only if its
            ' own linked status row has processing category '04'.
            strDelete.AppendLine(" AND  EXISTS ( ")
            strDelete.AppendLine("       SELECT * ")
            strDelete.AppendLine("       FROM  ")
            strDelete.AppendLine("         W_STATE_MANAGE  ")
            strDelete.AppendLine("       WHERE  ")
            strDelete.AppendLine("         W_STATE_MANAGE.SERIAL_NUMBER = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strDelete.AppendLine("         AND W_STATE_MANAGE.SYORI_KBN = '04' ")
            strDelete.AppendLine("       ) ")

            strSQL = strDelete.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :  収入状況届出の削除
    '引数      :  dtCretificationID - DataRow(PrimaryKey)
    '返り値    : SQL文
    '機能説明  :  SQL文を作成する
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_DeleteWorkJksSyunyu(ByVal dtCretificationID As String) As String


        Dim strSQL As String

        Try

            Dim strDelete As New StringBuilder

            strDelete.AppendLine("DELETE ")
            strDelete.AppendLine("FROM ")
            strDelete.AppendLine(" W_JKSDAITYO_SYUNYU ")
            strDelete.AppendLine("WHERE ")
            strDelete.AppendLine(" CERTIFICATION_ID = '" + clsDBCommon.RpKg(dtCretificationID) + "' ")
            ' This subquery repeats the certification ID instead of referring to the income row's
            ' SERIAL_NUMBER. As soon as any application row for the ID is linked to a '04' status
            ' row, every income row for that ID is deleted.
            strDelete.AppendLine(" AND  EXISTS ( ")
            strDelete.AppendLine("       SELECT * ")
            strDelete.AppendLine("       FROM ")
            strDelete.AppendLine("         W_SHINSEIINFO ")
            strDelete.AppendLine("        INNER JOIN ")
            strDelete.AppendLine("         W_STATE_MANAGE  ")
            strDelete.AppendLine("        ON W_STATE_MANAGE.SERIAL_NUMBER = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strDelete.AppendLine("       WHERE  ")
            strDelete.AppendLine("         W_SHINSEIINFO.CERTIFICATION_ID = '" + clsDBCommon.RpKg(dtCretificationID) + "' ")
            strDelete.AppendLine("         AND W_STATE_MANAGE.SYORI_KBN = '04' ")
            strDelete.AppendLine("       ) ")

            strSQL = strDelete.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :不要なステータス管理削除用SQL作成
    '引数      :なし
    '返り値    : SQL文
    '機能説明  : 届出内容が存在しないステータス管理を削除する
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_DeleteWorkSt() As String

        Dim strSQL As String

        Try

            Dim strDelete As New StringBuilder

            strDelete.AppendLine("DELETE FROM ")
            strDelete.AppendLine("  W_STATE_MANAGE ")
            strDelete.AppendLine("WHERE ")
            ' NOT EXISTS keeps a status row only while at least one W_SHINSEIINFO row points at it
            ' through SCHOOL_SERIAL_NUMBER. InsertWorkData runs this after its loop to drop status
            ' rows left without applications.
            strDelete.AppendLine("  NOT EXISTS ( ")
            strDelete.AppendLine("      SELECT * ")
            strDelete.AppendLine("      FROM  ")
            strDelete.AppendLine("        W_SHINSEIINFO  ")
            strDelete.AppendLine("      WHERE  ")
            strDelete.AppendLine("        W_STATE_MANAGE.SERIAL_NUMBER = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strDelete.AppendLine("      ) ")

            strSQL = strDelete.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :ステータス管理挿入用SQL作成
    '引数      :なし
    '返り値    : SQL文
    '機能説明  : ステータス管理挿入用SQL作成
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_InsertWorkSt() As String

        Dim strSQL As String
        Try
            Dim strInsert As New StringBuilder

            strInsert.AppendLine("")
            strInsert.AppendLine("INSERT INTO W_STATE_MANAGE ")
            strInsert.AppendLine("(")
            strInsert.AppendLine("  TDFK_ID ")
            strInsert.AppendLine(" ,SCHOOL_SYU ")
            strInsert.AppendLine(" ,SCHOOL_ID ")
            strInsert.AppendLine(" ,COURSE ")
            strInsert.AppendLine(" ,TARGET_YEAR ")
            strInsert.AppendLine(" ,SERIAL_NUMBER ")
            strInsert.AppendLine(" ,DELETE_FLG ")
            strInsert.AppendLine(" ,SYORI_KBN ")
            strInsert.AppendLine(" ,MODIFY_TIMES ")
            strInsert.AppendLine(" ,STATUS ")
            '申請CSVﾌｧｲﾙ名
            strInsert.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")
            strInsert.AppendLine(" , CREATE_DATE ")
            strInsert.AppendLine(" , CREATE_USER_ID ")
            strInsert.AppendLine(" , UPDATE_DATE ")
            strInsert.AppendLine(" , UPDATE_USER_ID ")
            strInsert.AppendLine(" ) ")
            strInsert.AppendLine("VALUES ")
            strInsert.AppendLine(" ( ")

            ' The first five values are the school key from clsDefine: prefecture, school type,
            ' school, course and target year. The search builders filter on the same key, so the
            ' rows written here are the ones they return.
            strInsert.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) + "' ")                       '都道府県
            strInsert.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) + "' ")                      '学校種
            strInsert.AppendLine(" ,'" & clsDefine._strSchoolCode + "' ")                                       '学校ID
            strInsert.AppendLine(" ,'" & clsDefine._strSchoolCource + "' ")                                     '課程
            strInsert.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString + "' ")                              '処理対象年度
            ' g_intSinseiNo is written unquoted as the serial. It must already be set, as
            ' InsertWorkData does, before this SQL is built.
            strInsert.AppendLine(" ," & g_intSinseiNo.ToString)                                                 '調書の連番
            strInsert.AppendLine(" ,0 ")                                                                        '削除フラグ
            ' The category '04' written here is the value that the delete and search SQL in this
            ' file test for.
            strInsert.AppendLine(" ,'04' ")                                                                     '処理区分(調書作成)
            strInsert.AppendLine(" ,'" & g_intModifyNo.ToString + "' ")                                         '修正回数
            strInsert.AppendLine(" ,'1' ")                                                                      'チェックOK
            strInsert.AppendLine(" ,'" & clsDBCommon.RpKg(g_strCSVFileName) & "'")                              'ＣＳＶファイル名
            ' Creation and update timestamps both come from SQLite's datetime('now','localtime'),
            ' so a new row starts with equal created and updated times.
            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '作成年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '作成ﾕｰｻﾞID
            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '更新年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '更新ﾕｰｻﾞID

            strInsert.AppendLine(" ) ")

            strSQL = strInsert.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :届出内容挿入(管理対象)用SQL作成
    '引数      : dtRow:更新対象行
    '         : iSerialNo:挿入するシリアル番号
    '返り値    : SQL文
    '機能説明  :届出内容挿入(管理対象)用SQL作成
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_InsertWorkSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        Dim strSQL As String

        Try

            Dim strInsert As New StringBuilder

            strInsert.AppendLine("")
            strInsert.AppendLine("INSERT INTO W_SHINSEIINFO ")
            strInsert.AppendLine("(")
            strInsert.AppendLine("  CERTIFICATION_ID ")
            strInsert.AppendLine(" ,SERIAL_NUMBER ")
            strInsert.AppendLine(" ,DELETE_FLG ")
            strInsert.AppendLine(" ,APPLY_KUBUN ")
            strInsert.AppendLine(" ,START_YM ")
            strInsert.AppendLine(" ,STATUS ")
            strInsert.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            strInsert.AppendLine(" ,APPLY_DAY ")
            strInsert.AppendLine(" ,BIKOU ")
            strInsert.AppendLine(" , CREATE_DATE ")
            strInsert.AppendLine(" , CREATE_USER_ID ")
            strInsert.AppendLine(" , UPDATE_DATE ")
            strInsert.AppendLine(" , UPDATE_USER_ID ")
            strInsert.AppendLine(" ) ")
            strInsert.AppendLine("VALUES ")
            ' An empty START_YM becomes "9999/12/01" before funcStMonthFirst and
            ' funcCnvDateToDBDate run. Their result is appended without quotes, so it is placed in
            ' the SQL as returned.
            strInsert.AppendLine(" ( ")
            '認定ID()
            strInsert.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) + "' ")
            'WシリアルNo
            strInsert.AppendLine(" , " & iSerialNo)
            '削除フラグ(はい)
            strInsert.AppendLine(" ,0 ")
            '申請区分
            strInsert.AppendLine(" ,'04' ")
            '届出開始年月
            strInsert.AppendLine(" , " + clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(IIf(dtRow("START_YM").ToString.Equals(""), "9999/12/01", dtRow("START_YM").ToString))))
            'ステータス
            strInsert.AppendLine(" ,'1' ")
            ' SCHOOL_SERIAL_NUMBER takes the status row's serial, which links this application row
            ' to the status row inserted earlier.
            strInsert.AppendLine(" , " & g_intSinseiNo.ToString)                                            '申請No
            ' The application day comes from the date picker's text through CDate. Text that is
            ' not a date raises an exception, which makes InsertWorkData roll back.
            strInsert.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))       '処理日
            'インポートした値をセット
            strInsert.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) + "' ")                     '備考

            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '作成年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '作成ﾕｰｻﾞID
            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '更新年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '更新ﾕｰｻﾞID
            strInsert.AppendLine(" ) ")


            strSQL = strInsert.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
    '********************************************************************************
    '機能      :収入状況届出挿入用SQL作成
    '引数      : dtRow:更新対象行
    '         : iSerialNo:挿入するシリアル番号
    '返り値    : SQL文
    '機能説明  :収入状況届出挿入用SQL作成
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_InsertWorkSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        Dim strSQL As String
        Try

            Dim strInsert As New StringBuilder

            strInsert.AppendLine("")
            strInsert.AppendLine("INSERT INTO W_JKSDAITYO_SYUNYU ")
            strInsert.AppendLine("(")
            strInsert.AppendLine("  CERTIFICATION_ID ")
            strInsert.AppendLine(" ,SERIAL_NUMBER ")
            strInsert.AppendLine(" ,DELETE_FLG ")
            strInsert.AppendLine(" ,KIKAN_KBN ")
            strInsert.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            strInsert.AppendLine(" ,GUARDIAN_1_INCOME ")
            strInsert.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            strInsert.AppendLine(" ,GUARDIAN_2_INCOME ")
            strInsert.AppendLine(" ,KASAN_KBN ")
            strInsert.AppendLine(" ,TARGET_YEAR ")
            strInsert.AppendLine(" ,INCOME_KIKAN ")
            strInsert.AppendLine(" ,CREATE_DATE ")
            strInsert.AppendLine(" ,CREATE_USER_ID ")
            strInsert.AppendLine(" ,UPDATE_DATE ")
            strInsert.AppendLine(" ,UPDATE_USER_ID ")
            strInsert.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            strInsert.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            strInsert.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            strInsert.AppendLine(" ) ")
            strInsert.AppendLine("VALUES ")
            strInsert.AppendLine(" ( ")
            ' Every value, the numeric serial included, is passed through clsDBCommon.RpKg and
            ' quoted. The field values are read from the in-memory row by column name.
            strInsert.AppendLine("   '" + clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) + "' ")
            ' iSerialNo equals the SERIAL_NUMBER given to the matching W_SHINSEIINFO row. The
            ' search SQL needs that match to join income rows to their applications.
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) + "' ")
            strInsert.AppendLine(" , 0 ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) + "' ")
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) + "' ")
            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '作成年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '作成ﾕｰｻﾞID
            strInsert.AppendLine(" ,  datetime('now' , 'localtime') ")                                          '更新年月日
            strInsert.AppendLine(" ,  '" + clsDefine._strUserID + "' ")                                         '更新ﾕｰｻﾞID
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) + "' ")                         '申請しないフラグ
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) + "' ")                         '保護者負担額
            strInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) + "' ")                         '保護者負担額
            strInsert.AppendLine(" ) ")

            strSQL = strInsert.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :収入状況届出選択用SQL作成
    '引数      : なし
    '返り値    : SQL文
    '機能説明  : 
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_SearchWorkJksSyunyu() As String


        Dim strSQL As String

        Try

            Dim strSelect As New StringBuilder

            strSelect.AppendLine("select ")
            strSelect.AppendLine("  W_JKSDAITYO_SYUNYU.* ")
            ' The base record's ROWID is returned as ROW_ID, lining up with the ROW_ID column that
            ' InitMakeTable adds to the in-memory tables.
            strSelect.AppendLine("  ,  T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSelect.AppendLine("from ")
            strSelect.AppendLine("      T_JKSDAITYO_BASE ")
            strSelect.AppendLine("      INNER JOIN ")
            strSelect.AppendLine("      W_SHINSEIINFO ")
            strSelect.AppendLine("          ON ")
            strSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")
            strSelect.AppendLine("      INNER JOIN ")
            strSelect.AppendLine("      W_STATE_MANAGE ")
            strSelect.AppendLine("          ON ")
            strSelect.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")
            strSelect.AppendLine("      INNER JOIN ")
            strSelect.AppendLine("      W_JKSDAITYO_SYUNYU ")
            strSelect.AppendLine("          ON ")
            strSelect.AppendLine("            W_SHINSEIINFO.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' The join needs both ID and serial to match. An income row whose serial differs from
            ' its application row's serial is left out of the results.
            strSelect.AppendLine("            AND W_SHINSEIINFO.SERIAL_NUMBER = W_JKSDAITYO_SYUNYU.SERIAL_NUMBER ")
            strSelect.AppendLine("WHERE ")
            strSelect.AppendLine("  W_STATE_MANAGE.SYORI_KBN = '04' ")
            strSelect.AppendLine("  AND (W_STATE_MANAGE.TDFK_ID='" + clsDefine._strTDFKCode + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.SCHOOL_SYU='" + clsDefine._strSchoolShu + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.SCHOOL_ID='" + clsDefine._strSchoolCode + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.COURSE='" + clsDefine._strSchoolCource + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.TARGET_YEAR='" & clsDefine._intShoriNendo & "'")
            strSelect.AppendLine("      )")
            ' Base records with CERTIFICATE_STATUS '1', '70' or '81' are excluded. Results come
            ' back ordered by certification ID.
            strSelect.AppendLine("  AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS NOT IN ('1','70','81') ")
            strSelect.AppendLine("ORDER BY ")
            strSelect.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            strSQL = strSelect.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    '********************************************************************************
    '機能      :届出内容選択用SQL作成
    '引数      : なし
    '返り値    : SQL文
    '機能説明  : 
    '           
    '備考      :
    '********************************************************************************
    Private Function CreateSQL_SearchWorkShinseiInfo() As String


        Dim strSQL As String

        Try

            Dim strSelect As New StringBuilder

            ' DISTINCT is needed because the left join below can match several T_SHINSEIINFO rows
            ' for one ID. Each match would repeat the W_SHINSEIINFO row with the same constant
            ' '1', so the copies are identical and collapse into one.
            strSelect.AppendLine("SELECT DISTINCT ")
            strSelect.AppendLine(" W_SHINSEIINFO.* ")
            strSelect.AppendLine(" ,  T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' SHINSEI_EXISTS_STATUS is '1' when T_SHINSEIINFO holds a row with STATUS '1' for the
            ' certification ID. With no such row the left join gives NULL, and ifnull turns it
            ' into '0'.
            strSelect.AppendLine(" , ifnull(T_SHINSEIINFO_SHINSEI_EXISTS.STATUS,'0') AS SHINSEI_EXISTS_STATUS ")
            strSelect.AppendLine("from ")
            strSelect.AppendLine("  T_JKSDAITYO_BASE ")
            strSelect.AppendLine("INNER JOIN ")
            strSelect.AppendLine("  W_SHINSEIINFO ")
            strSelect.AppendLine("ON ")
            strSelect.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")
            strSelect.AppendLine("INNER JOIN ")
            strSelect.AppendLine("  W_STATE_MANAGE ")
            strSelect.AppendLine("ON ")
            strSelect.AppendLine("  W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")
            strSelect.AppendLine("LEFT OUTER JOIN ")
            strSelect.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO_SHINSEI_EXISTS ")
            strSelect.AppendLine("ON ")
            strSelect.AppendLine("  T_SHINSEIINFO_SHINSEI_EXISTS.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")
            ' The STATUS condition sits in the ON clause rather than the WHERE clause. Application
            ' rows without a matching T_SHINSEIINFO row are therefore kept, not filtered out.
            strSelect.AppendLine("  AND T_SHINSEIINFO_SHINSEI_EXISTS.STATUS = '1' ")
            strSelect.AppendLine("WHERE ")
            strSelect.AppendLine("  W_STATE_MANAGE.SYORI_KBN = '04' ")
            strSelect.AppendLine("  AND (W_STATE_MANAGE.TDFK_ID='" + clsDefine._strTDFKCode + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.SCHOOL_SYU='" + clsDefine._strSchoolShu + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.SCHOOL_ID='" + clsDefine._strSchoolCode + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.COURSE='" + clsDefine._strSchoolCource + "'")
            strSelect.AppendLine("        AND W_STATE_MANAGE.TARGET_YEAR='" & clsDefine._intShoriNendo & "'")
            strSelect.AppendLine("      )")
            ' The filters are the same as in CreateSQL_SearchWorkJksSyunyu: category '04', the
            ' current school key, and the same excluded certificate statuses. The two result sets
            ' therefore cover the same certification IDs.
            strSelect.AppendLine("  AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS NOT IN ('1','70','81') ")
            strSelect.AppendLine("ORDER BY ")
            strSelect.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            strSQL = strSelect.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

#End Region

End Class
