' Wraps one SQLite connection and at most one open transaction per instance. Callers Open a file,
' optionally BeginTransaction, run Fill, Execute or ExecuteScalar, then Commit or Rollback, and
' finally Close; Dispose releases anything Close did not. Every statement run through the query
' methods is handed to clsLogCommon.WriteLog from a Finally block, so it is logged whether it
' succeeds or throws. Shared helpers build a SELECT * with AND-joined WHERE items and an ORDER BY
' that falls back to the primary key. They also apply patch SQL files to the master and school
' databases, and copy database files into backup folders.
Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Instances are not shared: each Shared helper below creates its own instance in a Using block and
''' opens and closes it there.
''' </summary>
Public Class clsDBCommon
    Implements IDisposable

    ''' <summary>
    ''' Set by Open and cleared by Close or Dispose; every query method uses it directly, so Open
    ''' must come first.
    ''' </summary>
    Private _objConn As SQLiteConnection
    ''' <summary>
    ''' Nothing outside a transaction. Execute enlists in it by itself, but Fill and ExecuteScalar
    ''' never pass it; only Fill_Tran and ExecuteScalar_Tran do.
    ''' </summary>
    Private _objTran As SQLiteTransaction

#Region "Constants"

    ''' <summary>
    ''' {0} receives the file path given to Open, inserted as is.
    ''' </summary>
    Private Const STR_CONNECTION_STRING As String = "Data Source={0};Version=3;New=False;Compress=True;"
    ''' <summary>
    ''' The path sits inside double quotes and the alias is fixed, so each Attach must be paired
    ''' with Detach before the same connection can attach again.
    ''' </summary>
    Private Const STR_ATTACH_STRING As String = "Attach Database ""{0}"" As MASTERDB"
    Private Const STR_DETACH_STRING As String = "Detach Database MASTERDB"
    ''' <summary>
    ''' Looked up directly under clsDefine._strSetupFolder; only that folder's top level is scanned,
    ''' so files moved into the applied subfolder are never picked up again.
    ''' </summary>
    Private Const STR_PATCH_SQL_FOLDER_NAME As String = "Patch"
    Private Const STR_APPLIED_FOLDER_NAME As String = "99_適用済み"
    ''' <summary>
    ''' Matched as a case-sensitive substring of the whole patch file path, not only the file name.
    ''' </summary>
    Private Const STR_DB_NAME_MASTER As String = "MASTER"
    Private Const STR_DB_NAME_SCHOOL As String = "SCHOOL"
    ''' <summary>
    ''' DbFileBackUp copies one file here with a timestamp; AutoBackUpDatabase uses the SysBackUp
    ''' folder below with one subfolder per day.
    ''' </summary>
    Private Const STR_DB_BACKUP_FOLDER_NAME As String = "BackUp"

    Private Const STR_AUTO_DB_BACKUP_FOLDER_NAME As String = "SysBackUp"

#End Region

#Region "DB操作"

    ''' <summary>
    ''' Only creates an empty database file when none exists; an existing file is left untouched and
    ''' nothing is opened.
    ''' </summary>
    Public Sub CreateDB(ByVal strDBPath As String)
        Try
            If File.Exists(strDBPath) = False Then
                SQLiteConnection.CreateFile(strDBPath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh connection each call; a later Close clears it, so the same instance can open
    ''' one file after another, as ApplyPatchToDB does.
    ''' </summary>
    Public Sub Open(ByVal strDBPath As String)
        Try
            _objConn = New SQLiteConnection
            _objConn.ConnectionString = String.Format(STR_CONNECTION_STRING, strDBPath)
            _objConn.Open()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call with nothing open: every step checks for Nothing first.
    ''' </summary>
    Public Sub Close()
        Try
            ' 未確定のトランザクションは接続とともに終える（ロールバック）
            If _objTran IsNot Nothing Then
                _objTran.Dispose()
                _objTran = Nothing
            End If
            If _objConn IsNot Nothing Then
                If _objConn.State = ConnectionState.Open Then
                    _objConn.Close()
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even when Close throws, so the instance always ends without a connection and a
            ' second Close or Dispose finds nothing to do.
            If _objConn IsNot Nothing Then
                _objConn.Dispose()
            End If
            _objConn = Nothing
        End Try
    End Sub
#End Region

#Region "トランザクション処理"

    ''' <summary>
    ''' Requires an open connection.
    ''' </summary>
    Public Sub BeginTransaction()
        Try
            _objTran = _objConn.BeginTransaction
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The Finally block disposes and clears _objTran even when Commit throws, so after any call
    ''' the instance has no transaction.
    ''' </summary>
    Public Sub Commit()
        Try
            _objTran.Commit()
        Catch ex As Exception
            Throw ex
        Finally
            _objTran.Dispose()
            _objTran = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Has no Nothing check, so it may only be called while a transaction begun by BeginTransaction
    ''' is still active.
    ''' </summary>
    Public Sub Rollback()
        _objTran.Rollback()
        _objTran.Dispose()
        _objTran = Nothing
    End Sub

#End Region

#Region "SELECT SQL 発行"

    ''' <summary>
    ''' Rows go into the DataSet table named tblNm, which Fill creates if absent. The SQL is logged
    ''' in Finally even when filling throws.
    ''' </summary>
    Public Sub Fill(ByVal strSQL As String, ByRef ds As DataSet, ByVal tblNm As String)
        Dim da As SQLiteDataAdapter = Nothing
        Try
            da = New SQLiteDataAdapter(strSQL, _objConn)
            da.Fill(ds, tblNm)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(da) Then
                da.Dispose()
                da = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' If dt already has columns, as GetDataTable prepares, the adapter loads rows into them by
    ''' column name.
    ''' </summary>
    Public Sub Fill(ByVal strSQL As String, ByRef dt As DataTable)
        Dim da As SQLiteDataAdapter = Nothing
        Try
            da = New SQLiteDataAdapter(strSQL, _objConn)
            da.Fill(dt)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(da) Then
                da.Dispose()
                da = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same as the DataSet Fill above, but the select command is enlisted in the current
    ''' transaction, which must already exist.
    ''' </summary>
    Public Sub Fill_Tran(ByVal strSQL As String, ByRef ds As DataSet, ByVal tblNm As String)
        Dim da As SQLiteDataAdapter = Nothing
        Try
            da = New SQLiteDataAdapter(strSQL, _objConn)
            da.SelectCommand.Transaction = _objTran
            da.Fill(ds, tblNm)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(da) Then
                da.Dispose()
                da = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "その他のSQL 発行"

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query yields no rows.
    ''' </summary>
    Public Function ExecuteScalar(ByVal strSQL As String) As Object
        Dim objCmd As SQLiteCommand = Nothing
        Try
            objCmd = New SQLiteCommand(strSQL, _objConn)
            ExecuteScalar = objCmd.ExecuteScalar()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(objCmd) Then
                objCmd.Dispose()
                objCmd = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as ExecuteScalar, but runs inside the current transaction.
    ''' </summary>
    Public Function ExecuteScalar_Tran(ByVal strSQL As String) As Object
        Dim objCmd As SQLiteCommand = Nothing
        Try
            objCmd = New SQLiteCommand(strSQL, _objConn, _objTran)
            ExecuteScalar_Tran = objCmd.ExecuteScalar()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(objCmd) Then
                objCmd.Dispose()
                objCmd = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Returns the affected-row count. ApplyPatchToDB passes a whole patch file's non-ALTER lines
    ''' here as one command text.
    ''' </summary>
    Public Function Execute(ByVal strSQL As String) As Integer
        Dim objCmd As SQLiteCommand = Nothing
        Try
            If Not IsNothing(_objTran) Then
                objCmd = New SQLiteCommand(strSQL, _objConn, _objTran)
            Else
                objCmd = New SQLiteCommand(strSQL, _objConn)
            End If
            Execute = objCmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(objCmd) Then
                objCmd.Dispose()
                objCmd = Nothing
            End If
        End Try
    End Function


#End Region

#Region "デタッチ処理"
    ''' <summary>
    ''' Makes the given file's tables reachable on this connection under the MASTERDB alias, e.g.
    ''' MASTERDB.table; requires Open first.
    ''' </summary>
    Public Sub Attach(ByVal strDBPath As String)
        Dim objCmd As SQLiteCommand = Nothing
        Try
            objCmd = New SQLiteCommand
            ' SQLite opens the path as given, so the "\" the callers join paths with becomes the
            ' platform's separator (on Windows it already is).
            objCmd = New SQLiteCommand(String.Format(STR_ATTACH_STRING, strDBPath.Replace("\"c, IO.Path.DirectorySeparatorChar)), _objConn)
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Removes the MASTERDB alias added by Attach; it throws if nothing is attached under that
    ''' name.
    ''' </summary>
    Public Sub Detach()
        Dim objCmd As SQLiteCommand = Nothing
        Try
            objCmd = New SQLiteCommand
            objCmd = New SQLiteCommand(STR_DETACH_STRING, _objConn)
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Set after the first call so later Dispose calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' The connection is closed and disposed before the transaction object is released.
    ''' disposedValue is set even when disposing is False; this class defines no finalizer, so that
    ''' path is only reached from a derived class.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    If Not IsNothing(_objConn) Then
                        If _objConn.State = ConnectionState.Open Then
                            _objConn.Close()
                        End If
                    End If
                    If Not IsNothing(_objConn) Then
                        _objConn.Dispose()
                        _objConn = Nothing
                    End If
                    If Not IsNothing(_objTran) Then
                        _objTran.Dispose()
                        _objTran = Nothing
                    End If
                End If

            End If
            Me.disposedValue = True
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Reached at the end of each Using block in the shared helpers; those already call Close, so
    ''' _objConn is normally Nothing by then.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "クォーテーション処理"
    ''' <summary>
    ''' クォーテーション処理
    ''' </summary>
    ''' <param name="argObjData">更新データ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RpKg(ByVal argObjData As Object) As String
        ' Doubles each single quote so the value can sit inside a '...' literal: "it's" becomes
        ' "it''s". Nothing, DBNull and "" all give "". Other values are turned into text by
        ' Replace, so 12 becomes "12".
        Try
            If TypeOf argObjData Is String Then
                If String.IsNullOrEmpty(argObjData) Then
                    Return ""
                Else
                    Return Replace(argObjData, "'", "''")
                End If

            Else
                If IsDBNull(argObjData) OrElse IsNothing(argObjData) Then
                    Return ""
                Else
                    Return Replace(argObjData, "'", "''")
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "パッチ処理"
    ''' <summary>
    ''' For each patch file in name order, picks the target databases and splits the file's lines
    ''' into ADD COLUMN statements and everything else. Each target is patched in its own
    ''' transaction, then the file is moved into the applied folder. blnRetVal is never changed, so
    ''' a normal return is always True; failures surface as an exception after the MSG_003 error
    ''' message.
    ''' </summary>
    Public Shared Function ApplyPatchToDB() As Boolean
        Dim blnRetVal As Boolean = True
        Dim strPatchSqlFolderPath As String = ""
        Dim strAppliedSqlFolderPath As String = ""
        Dim strAscSqlFilePath As String = ""
        Dim strAppliedSqlFileName As String = ""
        Dim strAppliedSqlFilePath As String = ""

        Dim sbPatchSql As New StringBuilder

        ' Reused across patch files: a MASTER file appends the master path, a SCHOOL file replaces
        ' the list with getSchoolDbPath's result, and it is cleared after each processed file.
        Dim alTargetDbFilePath As ArrayList = New ArrayList
        Dim alPatchSqlFilePath As ArrayList = New ArrayList

        Dim oParser As TextFieldParser

        Using objDbAcR As clsDBCommon = New clsDBCommon()

            Try
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始", Nothing)

                strPatchSqlFolderPath = Path.Combine(clsDefine._strSetupFolder, STR_PATCH_SQL_FOLDER_NAME)
                strAppliedSqlFolderPath = Path.Combine(strPatchSqlFolderPath, STR_APPLIED_FOLDER_NAME)

                alPatchSqlFilePath = getPatchSqlFilePath()
                ' The start message, and later the MSG_002 completion message, appear only when at
                ' least one patch file was found.
                If alPatchSqlFilePath.Count > 0 Then
                    clsMsgCommon.funcShowMsgInformation(
                                                        clsMsgCommon.GetMessage("clsDBCommon", "MSG_001", "", "", "") _
                                                        , MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    For intLoopCnt = 0 To alPatchSqlFilePath.Count - 1
                        strAscSqlFilePath = alPatchSqlFilePath(intLoopCnt)

                        ' A path containing both names is treated as a MASTER patch only.
                        If strAscSqlFilePath.Contains(STR_DB_NAME_MASTER) = True Then
                            alTargetDbFilePath.Add(Path.Combine(clsDefine._strConfDbFolder, "MASTER.db"))
                        ElseIf strAscSqlFilePath.Contains(STR_DB_NAME_SCHOOL) = True Then
                            alTargetDbFilePath = getSchoolDbPath()
                        End If

                        ' When the school list is empty, the file is neither run nor moved, so it
                        ' stays in the patch folder and is tried again on the next run.
                        If alTargetDbFilePath.Count > 0 Then

                            oParser = New TextFieldParser(strAscSqlFilePath, System.Text.Encoding.UTF8)

                            Dim alAlterCommand As ArrayList = New ArrayList()

                            'AlterコマンドとCreate以外のSQLを区別する
                            While oParser.EndOfData = False
                                Dim strAs As String = oParser.ReadLine.ToString
                                ' A line counts as ADD COLUMN only if the whole line matches,
                                ' ignoring case: "ALTER TABLE T_A ADD COLUMN NOTE TEXT;" matches,
                                ' but the same line with a trailing space, or a statement split
                                ' over lines, does not and goes into the batch instead. These
                                ' lines are held back because SQLite rejects adding a column that
                                ' already exists.
                                If (Regex.IsMatch(strAs, "^ALTER TABLE .+ ADD COLUMN .+ .+;$", RegexOptions.IgnoreCase)) Then
                                    alAlterCommand.Add(strAs)
                                Else
                                    ' Every other line, CREATE statements included, is joined with
                                    ' CRLF into one batch run by a single Execute call.
                                    sbPatchSql.Append(strAs + vbCrLf)
                                End If
                            End While
                            oParser.Close()

                            'パッチ適用先データベースループ
                            For Each strAsDbFilePath As String In alTargetDbFilePath   'パッチ適用先DBリスト

                                ' Target files that do not exist are skipped without a message or
                                ' log entry.
                                If File.Exists(strAsDbFilePath) = True Then   'DBファイル存在時処理
                                    Try
                                        'パッチ適用先DBオープン
                                        objDbAcR.Open(strAsDbFilePath)
                                        ' The batch and the ALTER lines share one transaction per
                                        ' database, so each database is patched wholly or not at
                                        ' all. Databases already committed for this file stay
                                        ' patched if a later one fails; the file is then not
                                        ' moved, and a rerun executes the batch on them again.
                                        objDbAcR.BeginTransaction()

                                        'ホワイトリストSQLをすべて実行
                                        If String.IsNullOrEmpty(sbPatchSql.ToString) = False Then
                                            objDbAcR.Execute(sbPatchSql.ToString)
                                        End If

                                        If alAlterCommand.Count > 0 Then
                                            For Each strAlterCommand As String In alAlterCommand
                                                'テーブルにカラムが存在するかを確認
                                                If clsDBCommon.isExistsTableField(strAsDbFilePath, strAlterCommand) Then
                                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" &
                                                    "パッチSQL：該当データベースには既に適応済みのため未実施（SQL：" & strAlterCommand & "、DB：" & strAsDbFilePath & "）", Nothing)
                                                Else
                                                    objDbAcR.Execute(strAlterCommand)
                                                End If
                                            Next
                                        End If

                                        objDbAcR.Commit()
                                    Catch ex As Exception
                                        ' Rethrowing stops all remaining databases and files; the
                                        ' outer Catch shows MSG_003 and rethrows again.
                                        objDbAcR.Rollback()
                                        Throw ex
                                    Finally
                                        ' Closing here leaves objDbAcR reusable for the next
                                        ' target's Open.
                                        objDbAcR.Close()
                                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]パッチSQLファイルパス：" & strAscSqlFilePath, Nothing)
                                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]パッチ適用DBファイルパス：" & strAsDbFilePath, Nothing)

                                    End Try
                                End If
                            Next

                            strAppliedSqlFileName = Path.GetFileName(strAscSqlFilePath)
                            ' The "yyyyMMdd_HHmmss-" prefix keeps repeated file names apart in the
                            ' applied folder unless two moves happen within the same second.
                            strAppliedSqlFileName = System.DateTime.Now.ToString("yyyyMMdd_HHmmss-") & strAppliedSqlFileName
                            strAppliedSqlFilePath = Path.Combine(strAppliedSqlFolderPath, strAppliedSqlFileName)

                            If Directory.Exists(strAppliedSqlFolderPath) = False Then
                                Directory.CreateDirectory(strAppliedSqlFolderPath)
                            End If
                            ' The file is moved once the loop finishes, even if some target files
                            ' were missing and skipped.
                            File.Move(strAscSqlFilePath, strAppliedSqlFilePath)

                            ' Emptied so the next file's batch does not rerun this file's
                            ' statements; alAlterCommand is recreated per file instead.
                            sbPatchSql.Clear()
                            alTargetDbFilePath.Clear()
                        End If
                    Next

                    clsMsgCommon.funcShowMsgInformation(
                                                      clsMsgCommon.GetMessage("clsDBCommon", "MSG_002", "", "", "") _
                                                      , MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Catch ex As Exception

                clsMsgCommon.funcShowMsgErr(
                                                   clsMsgCommon.GetMessage("clsDBCommon", "MSG_003", "", "", "") _
                                                   , MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Throw ex
            Finally
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了", Nothing)
            End Try

        End Using

        Return blnRetVal
    End Function

    ''' <summary>
    ''' パッチSQLファイルパス取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getPatchSqlFilePath() As ArrayList
        ' Returns the full paths of top-level *.sql files under the patch folder whose paths
        ' contain MASTER or SCHOOL, sorted as strings. The list is empty when the folder is
        ' missing.
        Dim alList As New ArrayList
        Dim strTargetFolder As String = ""
        Dim strFiltering As String = ""

        Try
            '所定フォルダパス
            strTargetFolder = Path.Combine(clsDefine._strSetupFolder, STR_PATCH_SQL_FOLDER_NAME)

            If Directory.Exists(strTargetFolder) Then
                ''対象フォルダ配下のSQLファイルパス取得
                strFiltering = "*.sql"
                For Each strAs As String In Directory.GetFileSystemEntries(strTargetFolder, strFiltering)
                    'MasterDbとSchoolDBが対象ファイルか確認
                    If strAs.Contains(STR_DB_NAME_MASTER) = True OrElse strAs.Contains(STR_DB_NAME_SCHOOL) = True Then
                        alList.Add(strAs)
                    End If
                Next

                '名前順でソート
                alList.Sort()

            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return alList
    End Function

    ''' <summary>
    ''' 校舎テーブルから校舎情報を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getSchoolDbPath() As ArrayList
        ' Reads DATABASE_NAME from M_DATABASE_INFO in MASTER.db, in the order given by ORDER BY,
        ' and joins each name with the configuration DB folder. No rows give an empty list.
        Dim arSchoolDbPath As New ArrayList
        Dim dtSchoolList As DataTable
        Dim sbSQL As StringBuilder
        Dim strMasterDbPath As String = ""

        Using objDbAcR = New clsDBCommon()
            Try
                dtSchoolList = New DataTable("M_DATABASE_INFO")

                'マスタDBのパスを作成
                strMasterDbPath = Path.Combine(clsDefine._strConfDbFolder, "MASTER.db")

                '校舎DB一覧のSELECT SQL作成
                sbSQL = New StringBuilder()
                sbSQL.AppendLine("SELECT DATABASE_NAME ")
                sbSQL.AppendLine("FROM M_DATABASE_INFO ")
                sbSQL.AppendLine("ORDER BY TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE ")

                objDbAcR.Open(strMasterDbPath)
                objDbAcR.Fill(sbSQL.ToString, dtSchoolList)

                Dim dr As DataRow
                For Each dr In dtSchoolList.Rows
                    ' Path.Combine returns the stored name unchanged when it is already a rooted
                    ' path.
                    arSchoolDbPath.Add(Path.Combine(clsDefine._strConfDbFolder, dr("DATABASE_NAME").ToString))
                Next

            Catch ex As Exception
                Throw ex
            Finally
                objDbAcR.Close()
            End Try
        End Using

        Return arSchoolDbPath

    End Function
#End Region

#Region "公開系処理"
    ''' <summary>
    ''' Copies the file to BackUp as name_yyyyMMdd_HHmmss.ext, so "MASTER.db" becomes "MASTER_" plus
    ''' the timestamp plus ".db". Returns False only when the source does not exist; the BackUp
    ''' folder is created either way. File.Copy does not overwrite, so two backups of one file
    ''' within the same second throw.
    ''' </summary>
    Public Shared Function DbFileBackUp(ByVal p_strDbFilePath As Object) As Boolean

        Dim blRet As Boolean = True
        Dim strBackUpFolderPath As String = ""
        Dim strDbFilePath As String = ""
        Dim strDbFileExtension As String = ""
        Dim strDbFileName As String = ""
        Dim strBackUpFilePath As String = ""

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始", Nothing)

            strBackUpFolderPath = System.IO.Path.Combine(clsDefine._strConfDbFolder, STR_DB_BACKUP_FOLDER_NAME)
            If Directory.Exists(strBackUpFolderPath) = False Then
                Directory.CreateDirectory(strBackUpFolderPath)
            End If

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & "バックアップ元DBファイルパス：" & p_strDbFilePath, Nothing)

            If File.Exists(p_strDbFilePath) = True Then
                strDbFileName = Path.GetFileName(p_strDbFilePath)
                strDbFileExtension = Path.GetExtension(strDbFileName)
                strDbFilePath = strDbFileName.Replace(strDbFileExtension, "") & System.DateTime.Now.ToString("_yyyyMMdd_HHmmss") & strDbFileExtension
                strBackUpFilePath = Path.Combine(strBackUpFolderPath, strDbFilePath)
                File.Copy(p_strDbFilePath, strBackUpFilePath)
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & "バックアップ先DBファイルパス：" & strBackUpFilePath, Nothing)
            Else
                blRet = False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了", Nothing)
        End Try

        Return blRet
    End Function

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <param name="p_alWhere">where文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataTable(ByVal p_strTableName As String,
                                        Optional ByRef p_alWhere As ArrayList = Nothing,
                                        Optional ByRef p_alOrderBy As ArrayList = Nothing) As DataTable

        Dim dtRet As DataTable = Nothing
        Dim strDbFilePath As String = ""
        ' Opens the school database path supplied by clsCommon.getSchoolFilePath for this one
        ' query, then closes it.
        Using objDbAcR As clsDBCommon = New clsDBCommon
            Try
                strDbFilePath = clsCommon.getSchoolFilePath()
                objDbAcR.Open(strDbFilePath)
                dtRet = clsDBCommon.GetDataTable(objDbAcR, p_strTableName, p_alWhere, p_alOrderBy)

            Catch ex As Exception
                Throw ex
            Finally
                objDbAcR.Close()
            End Try
        End Using

        Return dtRet
    End Function

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <param name="p_strDBFilePath">DBファイルパス</param>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <param name="p_alWhere">where文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataTable(ByVal p_strDBFilePath As String,
                                    ByVal p_strTableName As String,
                                        Optional ByRef p_alWhere As ArrayList = Nothing,
                                        Optional ByRef p_alOrderBy As ArrayList = Nothing) As DataTable

        Dim dtRet As DataTable = Nothing

        ' Same as above, but on the database file the caller names.
        Using objDbAcR As clsDBCommon = New clsDBCommon
            Try
                objDbAcR.Open(p_strDBFilePath)
                dtRet = clsDBCommon.GetDataTable(objDbAcR, p_strTableName, p_alWhere, p_alOrderBy)

            Catch ex As Exception
                Throw ex
            Finally
                objDbAcR.Close()
            End Try
        End Using

        Return dtRet
    End Function
    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <param name="p_alWhere">where文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataTable(ByRef p_dbAcr As clsDBCommon,
                                        ByVal p_strTableName As String,
                                        Optional ByRef p_alWhere As ArrayList = Nothing,
                                        Optional ByRef p_alOrderBy As ArrayList = Nothing) As DataTable

        ' Loads every row of the table through the given open instance, filtered by p_alWhere and
        ' ordered by p_alOrderBy or by the primary key.
        Dim rtDt As DataTable
        Dim strSql As String = ""

        Try

            rtDt = New DataTable(p_strTableName)

            Dim strDbFileName As String
            ' The schema call is given the school file path from clsCommon even when the caller
            ' opened another file through the path overload.
            strDbFileName = clsCommon.getSchoolFilePath()
            ' The table created above is replaced by the one this call returns, and Fill then
            ' loads the selected rows into it.
            rtDt = clsCalcCommon.funcGetDBTableSchema_Trans(p_dbAcr, strDbFileName, p_strTableName)

            strSql = GetSelectSQL(p_dbAcr, p_strTableName, p_alWhere, p_alOrderBy)

            p_dbAcr.Fill(strSql, rtDt)

        Catch ex As Exception
            Throw ex
        End Try
        Return rtDt

    End Function

#End Region

#Region "非公開処理"

    ''' <summary>
    ''' SELCET SQL取得
    ''' </summary>
    ''' <param name="p_dbAcr">DBAcsessConponent</param>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <param name="p_alWhere">where句</param>
    ''' <param name="p_alOrderBy">ORDER BY句</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSelectSQL(ByRef p_dbAcr As clsDBCommon,
                                         ByVal p_strTableName As String,
                                         Optional ByRef p_alWhere As ArrayList = Nothing,
                                         Optional ByRef p_alOrderBy As ArrayList = Nothing) As String

        ' Each WHERE item is inserted verbatim and joined with AND: {"A = 1", "B = 'x'"} gives
        ' WHERE A = 1 AND B = 'x'. The table name is inserted unquoted.
        Dim sbSql As StringBuilder
        Dim intCnt As Integer

        Dim strOrderBy As String

        Try
            sbSql = New StringBuilder()
            sbSql.AppendLine(" SELECT * ")
            sbSql.AppendLine(" FROM ")
            sbSql.AppendLine("     " & p_strTableName & " ")

            If Not IsNothing(p_alWhere) AndAlso p_alWhere.Count > 0 Then
                sbSql.AppendLine(" WHERE ")
                For intCnt = 0 To p_alWhere.Count - 1
                    If intCnt = 0 Then
                        sbSql.AppendLine("     " &
                                         p_alWhere(intCnt).ToString & " ")
                    Else
                        sbSql.AppendLine(" AND " &
                                         p_alWhere(intCnt).ToString & " ")
                    End If
                Next
            End If

            If Not IsNothing(p_alOrderBy) AndAlso p_alOrderBy.Count > 0 Then
                sbSql.AppendLine(" ORDER BY ")
                For intCnt = 0 To p_alOrderBy.Count - 1
                    If intCnt = 0 Then
                        sbSql.AppendLine("     " & p_alOrderBy(intCnt).ToString & " ")
                    Else
                        sbSql.AppendLine(" ,   " & p_alOrderBy(intCnt).ToString & " ")
                    End If
                Next
            Else
                ' Without explicit ordering, the table's primary key columns are used; a table
                ' with no primary key yields an empty string and so no ORDER BY.
                strOrderBy = GetOrderByFromTableInfo(p_dbAcr, p_strTableName)
                sbSql.AppendLine(strOrderBy)
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return sbSql.ToString

    End Function

    ''' <summary>
    ''' PRAGMA文から主キーを取得し、ORDER BY句を作成する
    ''' </summary>
    ''' <param name="p_dbAcr">DBAcsessConponent</param>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOrderByFromTableInfo(ByRef p_dbAcr As clsDBCommon,
                                        ByVal p_strTableName As String) As String

        Dim dt As DataTable = Nothing
        Dim drA() As DataRow = Nothing

        Dim sbSql As StringBuilder
        Dim strRet As String = ""

        Try

            sbSql = New StringBuilder()
            dt = New DataTable()

            sbSql.AppendLine(" PRAGMA table_info ")
            sbSql.AppendLine(" ('" & RpKg(p_strTableName) & "') ")
            p_dbAcr.Fill(sbSql.ToString, dt)
            sbSql.Clear()

            ' Select is given no sort expression, so the pk sequence numbers are used only to pick
            ' key columns, not to order them.
            drA = dt.Select("pk > 0")

            If drA.Length > 0 Then
                sbSql.AppendLine(" ORDER BY ")
                For intCnt = 0 To drA.Length - 1
                    If intCnt = 0 Then
                        sbSql.AppendLine("     " & drA(intCnt)("name").ToString & " ")
                    Else
                        sbSql.AppendLine(" ,   " & drA(intCnt)("name").ToString & " ")
                    End If
                Next
            End If

            strRet = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strRet

    End Function

#End Region

#Region "DBバックアップ処理"

    ''' <summary>
    ''' DBファイル自動バックアップ処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub AutoBackUpDatabase()

        ' Backs up at most once per day: everything runs only when today's yyyyMMdd folder under
        ' SysBackUp does not exist yet. It copies MASTER.db, School.db and then each school
        ' database from M_DATABASE_INFO.
        Dim alSchoolDbList As New ArrayList

        Dim strBackUpRootFolderPath As String = String.Empty
        Dim strBackUpFolderPath As String = String.Empty
        Dim strSchoolDbPath As String

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始", Nothing)

            'バックアップルートフォルダ存在チェック
            strBackUpRootFolderPath = Path.Combine(clsDefine._strConfDbFolder, STR_AUTO_DB_BACKUP_FOLDER_NAME)
            If Not Directory.Exists(strBackUpRootFolderPath) Then
                Directory.CreateDirectory(strBackUpRootFolderPath)
            End If

            'バックアップフォルダ存在チェック
            strBackUpFolderPath = Now.ToString("yyyyMMdd")
            strBackUpFolderPath = Path.Combine(strBackUpRootFolderPath, strBackUpFolderPath)
            ' The dated folder is created before any copy, so once it exists the day counts as
            ' backed up, whichever copies then succeeded.
            If Not Directory.Exists(strBackUpFolderPath) Then

                '確認メッセージ表示
                clsMsgCommon.funcShowMsgInformation(
                        clsMsgCommon.GetMessage("clsDBCommon", "MSG_004", "", "", "") _
                        , MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                'DBオートバックアップ処理
                Directory.CreateDirectory(strBackUpFolderPath)
                FileCopy(Path.Combine(clsDefine._strConfDbFolder, "MASTER.db"), strBackUpFolderPath)
                ' If a school database in M_DATABASE_INFO is also named School.db, the second copy
                ' is skipped by FileCopy rather than overwriting the first.
                FileCopy(Path.Combine(clsDefine._strConfDbFolder, "School.db"), strBackUpFolderPath)

                'SCHOOLDBバックアップ 対象存在時処理
                alSchoolDbList = getSchoolDbPath()
                ' getSchoolDbPath opens MASTER.db, which has already been copied by this point.
                If alSchoolDbList.Count > 0 Then
                    For Each strSchoolDbPath In alSchoolDbList
                        FileCopy(strSchoolDbPath, strBackUpFolderPath)
                    Next
                End If

                '完了メッセージ表示
                clsMsgCommon.funcShowMsgInformation(
                        clsMsgCommon.GetMessage("clsDBCommon", "MSG_005", strBackUpFolderPath, "", "") _
                        , MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            End If
        Catch ex As Exception

            clsMsgCommon.funcShowMsgErr(
                    clsMsgCommon.GetMessage("clsDBCommon", "MSG_006", "", "", "") _
                    , MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            ' MSG_006 is shown before the exception propagates to the caller.
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' ファイルコピー
    ''' </summary>
    ''' <param name="sourceFileName">コピー対象ファイル</param>
    ''' <param name="destFolderName">先フォルダ</param>
    ''' <remarks></remarks>
    Public Shared Sub FileCopy(sourceFileName As String, destFolderName As String)

        ' destFolderName is a folder; the copy keeps the source file name. A missing source or an
        ' existing target is only logged, never an error, and an existing file is never
        ' overwritten.
        Dim strCopyFilePath As String = String.Empty

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始", Nothing)
            'コピーファイル判定
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & "コピー対象ファイル：" & sourceFileName, Nothing)

            If File.Exists(sourceFileName) Then

                'コピー先フォルダ存在チェック
                If Not Directory.Exists(destFolderName) Then
                    Directory.CreateDirectory(destFolderName)
                End If

                'コピー先ファイルパスを設定
                strCopyFilePath = Path.GetFileName(sourceFileName)
                strCopyFilePath = Path.Combine(destFolderName, strCopyFilePath)

                If Not File.Exists(strCopyFilePath) Then
                    'ファイルコピー
                    File.Copy(sourceFileName, strCopyFilePath)
                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & "コピーファイル：" & strCopyFilePath, Nothing)
                Else
                    ' コピー先に既にファイルが存在する場合
                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" &
                        "コピー先フォルダに、既に同じ名前のファイルが存在しています。（" & strCopyFilePath & "）", Nothing)
                End If
            Else
                ' コピー対象ファイルが存在しない場合
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" &
                        "コピー対象ファイルが存在しません。（" & sourceFileName & "）", Nothing)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' テーブルにカラムの存在を確認
    ''' </summary>
    ''' <param name="p_strDBFilePath">DBファイルフルパス</param>
    ''' <param name="p_AlterStr">ALTER文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isExistsTableField(ByVal p_strDBFilePath As String, ByVal p_AlterStr As String) As Boolean

        Dim blnResult As Boolean = False

        Try
            ' Splits on single spaces and takes tokens 2 and 5: "ALTER TABLE T_X ADD COLUMN NOTE
            ' TEXT;" gives table T_X and column NOTE. Doubled spaces add empty tokens and shift
            ' these positions.
            Dim arrAlterStr As String() = Split(p_AlterStr, " ")
            Dim strTableName As String = arrAlterStr(2)
            Dim strFieldName As String = arrAlterStr(5)
            Dim strSql As String = String.Empty

            Using objDbAcR As clsDBCommon = New clsDBCommon()
                Try
                    objDbAcR.Open(p_strDBFilePath)

                    'テーブルの存在確認
                    Dim dtTable As DataTable = New DataTable
                    strSql = "SELECT COUNT(*) AS CNT " & _
                              "FROM sqlite_master " & _
                              "WHERE type='table' AND name='" & RpKg(strTableName) & "';"
                    objDbAcR.Fill(strSql, dtTable)
                    ' COUNT(*) always returns one row, and DataRow lookup finds the CNT column
                    ' from "cnt" because column names match without regard to case.
                    If dtTable.AsEnumerable.ElementAtOrDefault(0)("cnt") > 0 Then
                        'カラムの存在確認
                        dtTable = New DataTable
                        strSql = "PRAGMA table_info('" & RpKg(strTableName) & "');"
                        objDbAcR.Fill(strSql, dtTable)
                        If dtTable.Rows.Count > 0 Then
                            'カラム存在チェック
                            For Each dr As DataRow In dtTable.Rows
                                ' Returns True on the first column whose name equals the parsed
                                ' field; a missing table or column leaves the result False.
                                If dr("name").ToString = strFieldName Then
                                    blnResult = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    objDbAcR.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return blnResult
    End Function

#End Region

End Class
