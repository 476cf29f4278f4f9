' Builds SQLite statement text for the application, individual grant, grant total and
' confirmation-record tables, for use elsewhere in the frmSCGD020001 form; nothing here runs a
' query. The current scope (processing year, school type, school ID, course, prefecture code and
' user ID) is read from shared clsDefine fields when each string is built, so those fields must be
' set beforehand. Grant and total rows are tied to applications through CERTIFICATION_ID and
' APPLY_TIMES = SERIAL_NUMBER, which links the SELECT, INSERT and DELETE builders of each table.
' ID arguments pass through toSqlText, and the insert builders read column values from a DataRow,
' so that row must carry every column they name.
Option Explicit On

Imports GrapeCity.ActiveReports     '離脱障害対応 2015.10.08
Imports GrapeCity.ActiveReports.Export.Pdf.Section     '離脱障害対応 2012.12.10 


Imports pko = KSS3.MSP_PACK
Imports sadb = KSS3.clsScgNyuryokuDBCommon
Imports sacm = KSS3.clsScgNyuryokuCommon
Imports sacs = KSS3.clsScgCsv
Imports common = KSS3.clsCommon
Imports define = KSS3.clsDefine
Imports cnt = KSS3.clsControl
Imports ssql = KSS3.clsCreateSelectSql

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    'SQL文字列リテラル用に単一引用符を二重化する
    Private Shared Function toSqlText(ByVal value As String) As String
        ' A Nothing argument yields an empty string, so a missing ID becomes the literal '' in the
        ' SQL instead of raising an exception on Replace.
        If value Is Nothing Then
            Return String.Empty
        End If
        ' Doubling each single quote keeps the value inside the quotes the callers wrap around it:
        ' ab'c becomes ab''c, which the database reads back as ab'c. The result is only correct
        ' when placed between single quotes.
        Return value.Replace("'", "''")
    End Function

#Region "個人交付情報情報作成"
    '************************************************************************************************
    '* メソッド名     申請情報　DELETE文作成処理
    '* 
    '* 構文           Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, iSerialNo As Integer) As String
    '*
    '* 機能　　　　　 申請情報　DELETE文作成処理
    '*
    '* 引数           : String　strCerId ：登録データの検査ID
    '*                  Integer iSerialNo : 登録するシリアル番号
    '*
    '* 戻り値         :  String     createSQL_DeleteShinseiInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, iSerialNo As Integer) As String
        ' The application row is chosen by ID and serial number alone, with no year or school
        ' condition, so it is removed whatever school context is current. With strCerId A1 and
        ' serial 3 the WHERE reads (CERTIFICATION_ID = 'A1') AND (SERIAL_NUMBER = 3).
        Try
            '実行用DELETE文作成
            Dim sCmDel As New System.Text.StringBuilder

            sCmDel.AppendLine("DELETE FROM ")
            sCmDel.AppendLine("  T_SHINSEIINFO")
            sCmDel.AppendLine("WHERE ")
            sCmDel.AppendLine("  ( ")
            sCmDel.AppendLine("         (CERTIFICATION_ID = '" & toSqlText(strCerId) & "') ")
            ' The serial number is concatenated as a bare integer, so it is compared as a number,
            ' unlike the quoted ID text.
            sCmDel.AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")

            sCmDel.AppendLine("  ) ")

            Return sCmDel.ToString

        Catch ex As Exception
            ' Any exception goes back to the caller, and no SQL string is returned in that case.
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '* メソッド名     個人交付情報　SELECT文作成処理
    '* 
    '* 構文           Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
    '*
    '* 機能　　　　　 個人交付情報　SELECT文作成処理
    '*
    '* 引数           : Integer  iSchoolSerialNo : 選択した学校のシリアル番号
    '*
    '* 戻り値         :  String　createSQL_SelectKojinKoufuInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Returns every column of the individual grant rows in the current year and school scope
        ' whose application belongs to the chosen school serial number. Rows are sorted by ID, so
        ' callers see them in a stable order.
        Try
            '実行用SELECT文作成
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT ")
            sbSelect.AppendLine("  T_KOJINKOUFUINFO.* ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_SHINSEIINFO")
            sbSelect.AppendLine("      ON ")
            ' Each grant row is paired with its application by ID and by APPLY_TIMES =
            ' SERIAL_NUMBER. A grant row whose apply count matches no application serial is
            ' dropped. The iApplyTimes passed to createSQL_InsertKojinKoufuInfo must therefore
            ' equal an application serial number for the new row to show up here.
            sbSelect.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            ' The scope values are read from shared clsDefine fields when the string is built.
            ' Each one is wrapped in quotes, so the comparison is against a text literal.
            sbSelect.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            sbSelect.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
            sbSelect.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
            sbSelect.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
            sbSelect.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' The school serial is filtered on the application table, not the grant table; 15
            ' becomes '15' in the text.
            sbSelect.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            sbSelect.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '* メソッド名     個人交付情報　INSERT文作成処理
    '* 
    '* 構文           Private Function createSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, iApplyTimes As Integer) As String
    '*
    '* 機能　　　　　 個人交付情報　INSERT文作成処理
    '*
    '* 引数           : DataRow　dtRow：登録したい交付情報データの1行
    '*                  Integer  iApplyTimes ：登録する申請回数
    '*
    '* 戻り値         :  String    createSQL_InsertKojinKoufuInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, iApplyTimes As Integer) As String
        ' Builds one INSERT whose column list and VALUES list must stay aligned position by
        ' position. Each side holds 14 fixed entries, 48 subject entries from the loop and 6
        ' closing entries, 68 in all.
        Try
            '実行用INSERT文作成
            Dim sbRistInsert As New System.Text.StringBuilder
            Dim loopCnt As Integer  'カウンタ


            sbRistInsert.AppendLine("INSERT INTO ")
            sbRistInsert.AppendLine("  T_KOJINKOUFUINFO")
            sbRistInsert.AppendLine("(")
            sbRistInsert.AppendLine("   CERTIFICATION_ID ") 'T_SHINSEIINFO.CERTIFICATION_ID
            sbRistInsert.AppendLine(" , TARGET_YEAR ")      'T_SHINSEIINFO.TARGET_YEAR
            sbRistInsert.AppendLine(" , APPLY_TIMES ")      'T_SHINSEIINFO.SERIAL_NUMBER
            sbRistInsert.AppendLine(" , CREATE_DATE ")
            sbRistInsert.AppendLine(" , CREATE_USER_ID ")
            sbRistInsert.AppendLine(" , UPDATE_DATE ")
            sbRistInsert.AppendLine(" , UPDATE_USER_ID ")
            sbRistInsert.AppendLine(" , DELETE_FLG ")
            sbRistInsert.AppendLine(" , SCHOOL_SYU ")
            sbRistInsert.AppendLine(" , SCHOOL_ID ")
            sbRistInsert.AppendLine(" , COURSE ")
            sbRistInsert.AppendLine(" , APPLY_BUNSYO_NO ")
            sbRistInsert.AppendLine(" , DECIDE_BUNSYO_NO ")
            sbRistInsert.AppendLine(" , APPLY_KINGAKU ")
            '科目番号1～12のcolumn設定
            For loopCnt = 1 To 12
                ' The subject columns come out in groups of BASE_n, ADDA_n, ADDB_n, ADDC_n for n
                ' from 1 to 12: BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and so on. The value loop
                ' below must walk the same order.
                sbRistInsert.AppendLine(" , BASE_" & loopCnt.ToString)
                sbRistInsert.AppendLine(" , ADDA_" & loopCnt.ToString)
                sbRistInsert.AppendLine(" , ADDB_" & loopCnt.ToString)
                sbRistInsert.AppendLine(" , ADDC_" & loopCnt.ToString)
            Next
            sbRistInsert.AppendLine(" , DECIDE_BASE_SUM ")
            sbRistInsert.AppendLine(" , DECIDE_ADDA_SUM ")
            sbRistInsert.AppendLine(" , DECIDE_ADDB_SUM ")
            sbRistInsert.AppendLine(" , DECIDE_ADDC_SUM ")
            sbRistInsert.AppendLine(" , DECIDE_SUM ")
            sbRistInsert.AppendLine(" , BIKOU ")
            sbRistInsert.AppendLine(" ) ")
            sbRistInsert.AppendLine("VALUES ")


            sbRistInsert.AppendLine(" ( ")
            ' Values are read from dtRow by column name, and indexing a DataRow by an unknown name
            ' throws, so the row must contain every column used here. A DBNull value turns into an
            ' empty string through ToString.
            sbRistInsert.AppendLine("   '" & toSqlText(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("TARGET_YEAR").ToString) & "' ")
            ' The apply count comes from the parameter, not from dtRow, and is written unquoted.
            ' The next four values stamp creation and update with SQLite's
            ' datetime('now','localtime') and the shared user ID, so both pairs start equal.
            sbRistInsert.AppendLine(" , " & iApplyTimes)
            '登録日
            sbRistInsert.AppendLine(" ,  datetime('now' , 'localtime') ")
            '登録ユーザID
            sbRistInsert.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '更新日
            sbRistInsert.AppendLine(" ,  datetime('now' , 'localtime') ")
            '更新ユーザID
            sbRistInsert.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbRistInsert.AppendLine(" , '0' ")
            ' School type, ID and course are copied from dtRow rather than from clsDefine, so the
            ' stored scope follows the source row even when it differs from the current screen's
            ' scope.
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("SCHOOL_SYU").ToString) & "' ")
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("SCHOOL_ID").ToString) & "' ")
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("COURSE").ToString) & "' ")
            ' The document-number fields go through clsDBCommon.RpKg instead of toSqlText, and the
            ' result is still placed inside single quotes.
            sbRistInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            sbRistInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")
            ' The amount is quoted as text, unlike the subject and sum values that follow.
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("APPLY_KINGAKU").ToString) & "' ")
            ' This loop emits the same four-value group per subject number as the column loop
            ' above. Changing or reordering an entry in one loop but not the other shifts every
            ' later value into the wrong column.
            For loopCnt = 1 To 12
                ' The return value of funcCnvToDBData is spliced in with no surrounding quotes, so
                ' it has to supply a complete SQL literal by itself.
                sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("BASE_" & loopCnt.ToString)))
                sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & loopCnt.ToString)))
                sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & loopCnt.ToString)))
                sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & loopCnt.ToString)))
            Next
            sbRistInsert.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sbRistInsert.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sbRistInsert.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sbRistInsert.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sbRistInsert.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            ' The remark closes both lists, bringing the value count to 68 to match the columns.
            sbRistInsert.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")
            sbRistInsert.AppendLine(" ) ")

            Return sbRistInsert.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '* メソッド名     個人交付情報　DELETE文作成処理
    '* 
    '* 構文           Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, iApplyTimes As Integer) As String
    '*
    '* 機能　　　　　 個人交付情報　DELETE文作成処理
    '*
    '* 引数           : String  strCerId ：登録対象データの検査ID
    '*                  Integer iApplyTimes：登録対象の申請回数
    '*
    '* 戻り値         :  String     createSQL_DeleteKojinKoufuInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, iApplyTimes As Integer) As String
        ' Matches on ID, apply count and the current processing year from clsDefine. A row whose
        ' TARGET_YEAR was copied from a dtRow holding a different year is not removed by this
        ' statement. Unlike the SELECT builder, it applies no school-scope or DELETE_FLG
        ' condition.
        Try
            '実行用DELETE文作成
            Dim sCmDel As New System.Text.StringBuilder

            sCmDel.AppendLine("DELETE FROM ")
            sCmDel.AppendLine("  T_KOJINKOUFUINFO")
            sCmDel.AppendLine("WHERE ")
            sCmDel.AppendLine("  ( ")
            sCmDel.AppendLine("         (CERTIFICATION_ID = '" & toSqlText(strCerId) & "') ")
            sCmDel.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sCmDel.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sCmDel.AppendLine("  ) ")

            Return sCmDel.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function
#End Region

#Region "個人交付総計情報作成"
    '************************************************************************************************
    '* メソッド名     個人交付総計情報　SELECT文作成処理
    '* 
    '* 構文           Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
    '*
    '* 機能　　　　　 個人交付総計情報　SELECT文作成処理
    '*
    '* 引数           : Integer  iSchoolSerialNo : 選択した機関のシリアル番号
    '*
    '* 戻り値         :  String   createSQL_SelectKojinKoufuGokeiInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Uses the same join on ID and APPLY_TIMES = SERIAL_NUMBER as the individual grant query.
        ' It filters only by year, delete flag and school serial; school type, ID and course from
        ' clsDefine are not compared here.
        Try
            '実行用SELECT文作成
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT ")
            sbSelect.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_SHINSEIINFO")
            sbSelect.AppendLine("      ON ")
            sbSelect.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            sbSelect.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            sbSelect.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            sbSelect.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function


    '************************************************************************************************
    '* メソッド名     個人交付総計情報　INSERT文作成処理
    '* 
    '* 構文           Private Function createSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow,  iApplyTimes As Integer) As String
    '*
    '* 機能　　　　　 個人交付総計情報　INSERT文作成処理
    '*
    '* 引数           : DataRow　dtRow：登録したい交付情報データの1行
    '*                  Integer  iApplyTimes ：登録する申請回数
    '*
    '* 戻り値         : String    createSQL_InsertKojinKoufuGokeiInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, iApplyTimes As Integer) As String
        ' Writes one total row with 21 columns and 21 values: 8 key and audit fields, SUM_1 to
        ' SUM_12, then DECIDE_SUM. Both lists are written out by hand and must stay in matching
        ' order.
        Try
            '実行用INSERT文作成
            Dim sbRistInsert As New System.Text.StringBuilder

            sbRistInsert.AppendLine("INSERT INTO ")
            sbRistInsert.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sbRistInsert.AppendLine("(")
            sbRistInsert.AppendLine("   CERTIFICATION_ID ")         'T_SHINSEIINFO.CERTIFICATION_ID
            sbRistInsert.AppendLine(" , TARGET_YEAR ")      'T_SHINSEIINFO.TARGET_YEAR
            sbRistInsert.AppendLine(" , APPLY_TIMES ")      'T_SHINSEIINFO.SERIAL_NUMBER
            sbRistInsert.AppendLine(" , CREATE_DATE ")
            sbRistInsert.AppendLine(" , CREATE_USER_ID ")
            sbRistInsert.AppendLine(" , UPDATE_DATE ")
            sbRistInsert.AppendLine(" , UPDATE_USER_ID ")
            sbRistInsert.AppendLine(" , DELETE_FLG ")
            sbRistInsert.AppendLine(" , SUM_1 ")
            sbRistInsert.AppendLine(" , SUM_2 ")
            sbRistInsert.AppendLine(" , SUM_3 ")
            sbRistInsert.AppendLine(" , SUM_4 ")
            sbRistInsert.AppendLine(" , SUM_5 ")
            sbRistInsert.AppendLine(" , SUM_6 ")
            sbRistInsert.AppendLine(" , SUM_7 ")
            sbRistInsert.AppendLine(" , SUM_8 ")
            sbRistInsert.AppendLine(" , SUM_9 ")
            sbRistInsert.AppendLine(" , SUM_10 ")
            sbRistInsert.AppendLine(" , SUM_11 ")
            sbRistInsert.AppendLine(" , SUM_12 ")
            sbRistInsert.AppendLine(" , DECIDE_SUM ")
            sbRistInsert.AppendLine(" ) ")
            sbRistInsert.AppendLine("VALUES ")

            sbRistInsert.AppendLine(" ( ")
            sbRistInsert.AppendLine("   '" & toSqlText(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sbRistInsert.AppendLine(" , '" & toSqlText(dtRow("TARGET_YEAR").ToString) & "' ")
            ' As in the individual grant insert, the apply count comes from the parameter. The
            ' audit values use SQLite's local-time clock and the shared user ID.
            sbRistInsert.AppendLine(" , " & iApplyTimes)
            '登録日
            sbRistInsert.AppendLine(" ,  datetime('now' , 'localtime') ")
            '登録ユーザID
            sbRistInsert.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '更新日
            sbRistInsert.AppendLine(" ,  datetime('now' , 'localtime') ")
            '更新ユーザID
            sbRistInsert.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbRistInsert.AppendLine(" , '0' ")
            ' Each sum goes through funcCnvToDBData and is placed unquoted. dtRow must contain
            ' SUM_1 to SUM_12 and DECIDE_SUM, or the indexer throws.
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sbRistInsert.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            sbRistInsert.AppendLine(" ) ")

            Return sbRistInsert.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '* メソッド名     個人交付総計情報　DELETE文作成処理
    '* 
    '* 構文           Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, iApplyTimes As Integer) As String
    '*
    '* 機能　　　　　 個人交付総計情報　DELETE文作成処理
    '*
    '* 引数           : String  strCerId ：削除対象データの検査ID
    '*                : Integer iApplyTimes：削除対象の申請回数
    '*
    '* 戻り値         : String　createSQL_DeleteKojinKoufuGokeiInfo ：作成したＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, iApplyTimes As Integer) As String
        ' Uses the same key as the individual grant delete (ID, current processing year, apply
        ' count). Calling both with the same arguments targets a grant row and its total row
        ' together.
        Try
            '実行用DELETE文作成
            Dim sCmDel As New System.Text.StringBuilder

            sCmDel.AppendLine("DELETE FROM ")
            sCmDel.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sCmDel.AppendLine("WHERE ")
            sCmDel.AppendLine("  ( ")
            sCmDel.AppendLine("         (CERTIFICATION_ID = '" & toSqlText(strCerId) & "') ")
            sCmDel.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sCmDel.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sCmDel.AppendLine("  ) ")

            Return sCmDel.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function
#End Region

#Region "確定履歴関係"
    '************************************************************************************************
    '* メソッド名     確定リストSEQ値の最大値を取得する
    '* 
    '* 構文           Private Function createSQL_KakuteiRecordMaxSeqGet() As String
    '*
    '* 機能　　　　　 確定履歴のSEQ最大値取得用のＳＱＬ文作成
    '*
    '* 引数           : -
    '*
    '*
    '* 戻り値         　: String   createSQL_KakuteiRecordMaxSeqGet
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String
        ' Returns a single SEQ_MAX value for the confirmation-record table. Paired with the MAX+1
        ' value that createSQL_InsertKakuteiRecord expects, the first record gets SEQ 1 and later
        ' ones 2, 3 and so on.
        Try
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT ")
            ' MAX over an empty table gives NULL, which IFNULL turns into 0. The aggregate has no
            ' GROUP BY, so exactly one row comes back either way.
            sbSelect.AppendLine("  IFNULL( " & " MAX( SEQ ) , " & "0 ) AS SEQ_MAX ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_KAKUTEIRECORD")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '「決定」で更新を行う際、どの申請回数に対しての決定(必要書類の提出指示)を行うかを取得するSQL文作成関数
    Private Function createSQL_GetKakuteiRecordDecide() As String

        ' Finds the highest apply count among confirmation records whose application belongs to a
        ' state-management row that matches the current prefecture, school type, ID, course and
        ' year, with SYORI_KBN '08' or '09' and STATUS '3'. Because it is an aggregate without
        ' GROUP BY, one row comes back even with no match, and IFNULL then gives 0.
        Try
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT ")
            sbSelect.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 0 ) as APPLY_TIMES ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_KAKUTEIRECORD ")
            sbSelect.AppendLine("INNER JOIN ")
            sbSelect.AppendLine("  T_SHINSEIINFO ")
            sbSelect.AppendLine("ON ")
            ' Confirmation records link to applications by ID and serial number, and applications
            ' link to state-management rows through SCHOOL_SERIAL_NUMBER. A record missing either
            ' link is not counted.
            sbSelect.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sbSelect.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSelect.AppendLine("INNER JOIN ")
            sbSelect.AppendLine("  T_STATE_MANAGE ")
            sbSelect.AppendLine("ON ")
            sbSelect.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbSelect.AppendLine("WHERE")
            sbSelect.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sbSelect.AppendLine("  AND ( ")
            ' Either of the two processing codes qualifies. The parentheses keep the OR from
            ' splitting away from the other AND conditions.
            sbSelect.AppendLine("     T_STATE_MANAGE.SYORI_KBN = '08' ")
            sbSelect.AppendLine("     OR T_STATE_MANAGE.SYORI_KBN = '09' ")
            sbSelect.AppendLine("      ) ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.STATUS = '3' ")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Uses the same joins and school/year scope as createSQL_GetKakuteiRecordDecide, but narrows
    ''' to the given school serial number instead of the processing-code and status conditions. Only
    ''' records with an apply count of 1 or more are counted. With no match it returns 1 rather than
    ''' 0, so the result is never below 1; with records at apply counts 1 and 3 it returns 3.
    ''' </summary>
    Private Function createSQL_KakuteiRecordHenkouKoufuGet(ByVal pIntSchoolSerialNo As Integer) As String

        Try
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT ")
            sbSelect.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) as APPLY_TIMES ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_KAKUTEIRECORD ")
            sbSelect.AppendLine("INNER JOIN ")
            sbSelect.AppendLine("  T_SHINSEIINFO ")
            sbSelect.AppendLine("ON ")
            sbSelect.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sbSelect.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSelect.AppendLine("INNER JOIN ")
            sbSelect.AppendLine("  T_STATE_MANAGE ")
            sbSelect.AppendLine("ON ")
            sbSelect.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbSelect.AppendLine("WHERE")
            sbSelect.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSelect.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The school serial is quoted, so 15 becomes '15', as in the other school-serial
            ' filters.
            sbSelect.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")
            sbSelect.AppendLine("  AND T_KAKUTEIRECORD.APPLY_TIMES >= 1 ")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '************************************************************************************************
    '* メソッド名     確定履歴　INSERT文作成処理
    '* 
    '* 構文           Private Function createSQL_InsertKakuteiRecord(iSeq As Integer, strCerId As String, iSerialNo As Integer,
    '*                                                             iApplyTimes As Integer) As String
    '*
    '* 機能　　　　　 確定履歴登録用のＳＱＬ文作成
    '*
    '* 引数           : Integer : iSeq MAXSEQ値+1
    '*                : String  : strCerId 検査ID
    '*                : Integer : iSerialNo  登録したいシリアル番号
    '*                : Integer : iApplyTimes：登録する申請回数
    '*
    '* 戻り値         :  String  : ＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_InsertKakuteiRecord(ByVal iSeq As Integer, ByVal strCerId As String, ByVal iSerialNo As Integer,
                                                   ByVal iApplyTimes As Integer) As String
        ' Writes one confirmation record with 16 columns and 16 values in matching order. SEQ, ID,
        ' serial number and apply count come from the arguments. School type, ID, course and year
        ' come from clsDefine at build time, and the audit fields use the local-time clock and the
        ' shared user ID.
        Try
            '実行用INSERT文作成
            Dim sCmIns As New System.Text.StringBuilder
            sCmIns.AppendLine("INSERT INTO ")
            sCmIns.AppendLine("  T_KAKUTEIRECORD")
            sCmIns.AppendLine("(")
            sCmIns.AppendLine("   SEQ ")         'SEQ最大値 ＋ １
            sCmIns.AppendLine(" , CREATE_DATE ")
            sCmIns.AppendLine(" , CREATE_USER_ID ")
            sCmIns.AppendLine(" , UPDATE_DATE ")
            sCmIns.AppendLine(" , UPDATE_USER_ID ")
            sCmIns.AppendLine(" , DELETE_FLG ")
            sCmIns.AppendLine(" , DECIDE_KUBUN ")
            sCmIns.AppendLine(" , SCHOOL_SYU ")
            sCmIns.AppendLine(" , SCHOOL_ID ")
            sCmIns.AppendLine(" , COURSE ")
            sCmIns.AppendLine(" , CERTIFICATION_ID ")
            sCmIns.AppendLine(" , SERIAL_NUMBER ")
            sCmIns.AppendLine(" , APPLY_KUBUN ")
            sCmIns.AppendLine(" , TARGET_YEAR ")
            sCmIns.AppendLine(" , APPLY_TIMES ")
            sCmIns.AppendLine(" , DECIDE_FLAG ")
            sCmIns.AppendLine(" ) ")

            sCmIns.AppendLine("VALUES ")


            sCmIns.AppendLine(" ( ")
            ' iSeq is written as given; this builder does not look up the maximum, so the MAX+1
            ' value has to be worked out beforehand from the createSQL_KakuteiRecordMaxSeqGet
            ' result.
            sCmIns.AppendLine("  " & iSeq)
            '登録日
            sCmIns.AppendLine(" ,  datetime('now' , 'localtime') ")
            '登録ユーザID
            sCmIns.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '更新日
            sCmIns.AppendLine(" ,  datetime('now' , 'localtime') ")
            '更新ユーザID
            sCmIns.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '削除フラグ
            sCmIns.AppendLine(" , 0")
            sCmIns.AppendLine(" , '09' ")          ' 09:個人交付決定Ａ
            sCmIns.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sCmIns.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sCmIns.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sCmIns.AppendLine(" , '" & toSqlText(strCerId) & "' ")     '検査ID
            sCmIns.AppendLine(" , " & iSerialNo)            '通し番号
            ' The same code '09' is written to both DECIDE_KUBUN and APPLY_KUBUN.
            sCmIns.AppendLine(" , '09' ")
            sCmIns.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")      '対象年度
            sCmIns.AppendLine(" , " & iApplyTimes)          '申請回数

            sCmIns.AppendLine(" , '0' ")     '決定フラグ
            sCmIns.AppendLine(" ) ")

            Return sCmIns.ToString
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '* メソッド名     確定履歴　DELETE文作成処理
    '* 
    '* 構文           Private Function createSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String
    '*
    '* 機能　　　　　 確定履歴削除用のＳＱＬ文作成
    '*
    '* 引数           : String  : strCerId 検査ID
    '*                : Integer : iSerial 削除対象のシリアル番号
    '*
    '* 戻り値         :  String  : ＳＱＬ文
    '*
    '* 備考           
    '************************************************************************************************
    Private Function createSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String
        ' Matches on ID and serial number within the current school type, ID, course and year.
        ' That is the same scope createSQL_InsertKakuteiRecord writes from clsDefine, so a record
        ' inserted under the current context is found again by the same ID and serial. Records
        ' written under another school or year are left alone.
        Try
            '実行用DELETE文作成
            Dim sCmDel As New System.Text.StringBuilder

            sCmDel.AppendLine("DELETE FROM ")
            sCmDel.AppendLine("  T_KAKUTEIRECORD")
            sCmDel.AppendLine("WHERE ")
            sCmDel.AppendLine("  ( ")
            sCmDel.AppendLine("         (CERTIFICATION_ID = '" & toSqlText(strCerId) & "') ")
            sCmDel.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ") ")
            sCmDel.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
            sCmDel.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
            sCmDel.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")
            sCmDel.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "') ")
            sCmDel.AppendLine(" ) ")


            Return sCmDel.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function

#End Region

End Class
