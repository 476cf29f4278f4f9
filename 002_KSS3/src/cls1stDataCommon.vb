' Imports up to three tab-separated master files (prefectures, school founders, schools) from the
' setup folder into the MASTER.db database and archives each file that loads cleanly. get1stCsv
' drives the run: for each master it sets the shared file paths, then calls that master's import
' routine. The import routine reads the file line by line, validates each line with the matching
' Check function, and uses the Select builder and getTableRowCount to skip keys already present.
' Only new rows are inserted, all in one transaction per file and target table. The shared path
' fields must be set before an import routine runs, because the routines read them.
Imports KSS3
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports System.IO
''' <summary>
''' All members are Shared and the path fields are overwritten on each call, so two imports running
''' at once would read each other's paths.
''' </summary>
Public Class cls1stDataCommon


    'CSVファイル名
    Private Const C_TDFK_FILE_NAME As String = "prefecture.csv"
    Private Const C_SCL_SETTISYA_FILE_NAME As String = "founder.csv"
    Private Const C_SCHOOL_FILE_NAME As String = "school.csv"
    ''' <summary>
    ''' Subfolder of the setup folder that takes each imported file; a file moved here is no longer
    ''' found in the setup folder on the next run.
    ''' </summary>
    Private Const C_BACKUP_FOLDER As String = "99_取込済みCSV"

    '接続DB
    Private Shared strDBFile As String

    'CSV取込フォルダ
    Private Shared strMainDir As String

    'バックアップフォルダ
    Private Shared strBackUpDir As String

    'CSV取込ファイルパス
    Private Shared strFilePassMain As String

    'バックアップファイルパス
    Private Shared strFilePassBackUp As String

    ''' <summary>
    ''' Returns True only when every master whose file is present imported without a rejected line;
    ''' a missing file is skipped and counts as success. A failure warning is shown for each failed
    ''' master only after all three have been tried.
    ''' </summary>
    Public Shared Function get1stCsv()
        ' Overall result; the three ck flags below record which master failed, so the matching
        ' warning can be shown.
        Dim TucCommonDataFlg As Boolean = True
        Dim ckTdfkFlg As Boolean = True
        Dim ckSclSettisyaFlg As Boolean = True
        Dim ckSchoolFlg As Boolean = True
        ' Target table name handed to each import routine; it also names the DataSet table that
        ' getTableRowCount reads.
        Dim strMsgn As String = ""

        Try
            '**************************************************************************************************
            'フォルダセット
            '**************************************************************************************************
            strMainDir = clsDefine._strSetupFolder
            ' Backup folder sits inside the setup folder, for example setup\99_取込済みCSV.
            strBackUpDir = strMainDir & "\" & C_BACKUP_FOLDER
            ' Every import routine opens this same database file on its own connection.
            strDBFile = clsDefine._strConfDbFolder & "\MASTER.db"

            'フォルダ存在確認
            If System.IO.Directory.Exists(strBackUpDir) = False Then
                ' The folder is created up front because File.Move below needs the destination
                ' folder to exist.
                System.IO.Directory.CreateDirectory(strBackUpDir)
            End If

            '**************************************************************************************************
            '都道府県マスタ取込
            '**************************************************************************************************
            strFilePassMain = strMainDir & "\" & C_TDFK_FILE_NAME
            strFilePassBackUp = strBackUpDir & "\" & C_TDFK_FILE_NAME

            ' Each master is imported only if its file is present, so a folder holding just
            ' school.csv updates only the school tables.
            If System.IO.File.Exists(strFilePassMain) = True Then

                strMsgn = "M_TDFK"

                ' setTdfkCsvData reads strFilePassMain, so the path must be assigned just before
                ' this call.
                If setTdfkCsvData(strMsgn) = False Then
                    ckTdfkFlg = False
                    TucCommonDataFlg = False
                End If

                'データ取込が成功していたらバックアップ
                If ckTdfkFlg = True Then

                    ' File.Move throws if the destination already exists, so any older archived
                    ' copy is deleted first and the newest import replaces it.
                    If System.IO.File.Exists(strFilePassBackUp) = True Then
                        System.IO.File.Delete(strFilePassBackUp)
                    End If

                    ' A file that failed validation stays in the setup folder and is read again on
                    ' the next run.
                    System.IO.File.Move(strFilePassMain, strFilePassBackUp)

                End If

            End If

            '**************************************************************************************************
            '学校設置者マスタ取込
            '**************************************************************************************************
            strFilePassMain = strMainDir & "\" & C_SCL_SETTISYA_FILE_NAME
            strFilePassBackUp = strBackUpDir & "\" & C_SCL_SETTISYA_FILE_NAME

            ' The founder file may be loaded into two tables, and each load opens and commits or
            ' rolls back its own transaction.
            If System.IO.File.Exists(strFilePassMain) = True Then

                ' The settings table is always loaded first, whatever the user and system mode.
                strMsgn = "M_SCL_SETTISYA_SETTEI"

                If setSclSettisyaCsvData(strMsgn) = False Then
                    ckSclSettisyaFlg = False
                    TucCommonDataFlg = False
                End If

                ' The same file is also loaded into the base table only when both _strUserKbn and
                ' _intConfSystemMode equal 2. If the first load failed, this second load still
                ' runs and may commit, although the file is then not archived.
                If clsDefine._strUserKbn = 2 And clsDefine._intConfSystemMode = 2 Then

                    strMsgn = "M_SCL_SETTISYA"

                    ' Both loads share ckSclSettisyaFlg, so a failure in either one keeps the file
                    ' out of the backup folder.
                    If setSclSettisyaCsvData(strMsgn) = False Then
                        ckSclSettisyaFlg = False
                        TucCommonDataFlg = False
                    End If
                End If

                'データ取込が成功していたらバックアップ
                If ckSclSettisyaFlg = True Then

                    If System.IO.File.Exists(strFilePassBackUp) = True Then
                        System.IO.File.Delete(strFilePassBackUp)
                    End If

                    ' Reached only when every load attempted for this file succeeded.
                    System.IO.File.Move(strFilePassMain, strFilePassBackUp)

                End If

            End If

            '**************************************************************************************************
            '学校マスタ取込
            '**************************************************************************************************
            strFilePassMain = strMainDir & "\" & C_SCHOOL_FILE_NAME
            strFilePassBackUp = strBackUpDir & "\" & C_SCHOOL_FILE_NAME

            ' Same two-table pattern as the founders: M_SCHOOL_SETTEI always, M_SCHOOL only in
            ' user and mode 2.
            If System.IO.File.Exists(strFilePassMain) = True Then

                strMsgn = "M_SCHOOL_SETTEI"

                If setSchoolCsvData(strMsgn) = False Then
                    ckSchoolFlg = False
                    TucCommonDataFlg = False
                End If

                ' With the flags at, for example, 1 and 2, only M_SCHOOL_SETTEI is loaded and the
                ' file is archived after that single load.
                If clsDefine._strUserKbn = 2 And clsDefine._intConfSystemMode = 2 Then

                    strMsgn = "M_SCHOOL"

                    If setSchoolCsvData(strMsgn) = False Then
                        ckSchoolFlg = False
                        TucCommonDataFlg = False
                    End If
                End If

                'データ取込が成功していたらバックアップ
                If ckSchoolFlg = True Then

                    If System.IO.File.Exists(strFilePassBackUp) = True Then
                        System.IO.File.Delete(strFilePassBackUp)
                    End If

                    ' After this move the school file is gone from the setup folder, so running
                    ' get1stCsv again does nothing for schools until a new file is placed there.
                    System.IO.File.Move(strFilePassMain, strFilePassBackUp)

                End If

            End If

            ' Warnings come after all three masters have run, so a prefecture failure does not
            ' stop the founder and school imports.
            If ckTdfkFlg = False Then

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("cls1stDataCommon", "MSG_001", "都道府県マスタ", "", ""),
                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            End If

            If ckSclSettisyaFlg = False Then

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("cls1stDataCommon", "MSG_001", "学校設置者マスタ", "", ""),
                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            End If

            If ckSchoolFlg = False Then

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("cls1stDataCommon", "MSG_001", "学校マスタ", "", ""),
                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            End If


            ' The function has no declared return type, so this Boolean is returned as Object.
            get1stCsv = TucCommonDataFlg

        Catch ex As Exception
            ' An exception from any import ends the whole run, so later masters are not tried and
            ' no warnings are shown.
            Throw ex
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Loads the prefecture file into strTblName as one transaction. It returns False and rolls
    ''' back everything at the first line that fails CheckTdfkCsvData; otherwise it inserts each new
    ''' key and commits.
    ''' </summary>
    Private Shared Function setTdfkCsvData(ByVal strTblName As String) As Boolean
        Dim tucFlg As Boolean = True
        Dim objReader As FileIO.TextFieldParser = Nothing
        Dim strLine As String = ""
        Dim strSelectSqm As String
        Dim sbm As StringBuilder

        ' One connection per call, opened on strDBFile and closed in Finally even when the import
        ' fails.
        Using dbAcr As New clsDBCommon
            Try
                sbm = New StringBuilder
                'シフトJISで読み込む
                objReader = New FileIO.TextFieldParser(strFilePassMain, System.Text.Encoding.GetEncoding(932))

                'DB接続
                dbAcr.Open(strDBFile)

                'トランザクション開始
                dbAcr.BeginTransaction()

                ' The file is read as raw lines and split on tabs later. The TextFieldParser field
                ' settings are not used, and the first line is treated as data rather than as a
                ' header.
                strLine = objReader.ReadLine()

                ' At end of file ReadLine returns Nothing, which VB compares equal to "", so the
                ' loop stops there. It also stops at the first blank line, and any lines after it
                ' are ignored.
                While strLine <> ""

                    ' Validation happens before any SQL is built, so an invalid line is never sent
                    ' to the database.
                    If CheckTdfkCsvData(strLine) = True Then

                        strSelectSqm = getTdfkSelectSql(strLine, strTblName)

                        ' A key that is already stored is left untouched; rows are inserted but
                        ' never updated here.
                        If getTableRowCount(dbAcr, strTblName, strSelectSqm) = 0 Then

                            '***チェックで新規の場合INSERT
                            strSelectSqm = getTdfkInsertSql(strLine, strTblName)
                            dbAcr.Execute(strSelectSqm)

                        End If

                        ' The next line is read only after a valid line, so the Else branch can
                        ' stop on the bad line.
                        strLine = objReader.ReadLine()

                    Else
                        ' One bad line fails the whole file: rows inserted from earlier lines are
                        ' rolled back below.
                        tucFlg = False
                        Exit While
                    End If
                End While

                ' Closed here so the file can be moved by get1stCsv; Finally closes it again on
                ' the error path.
                objReader.Close()

                ' Commit or rollback covers every insert made for this file in this table.
                If tucFlg = True Then
                    dbAcr.Commit()
                Else
                    dbAcr.Rollback()
                End If

                setTdfkCsvData = tucFlg

            Catch ex As Exception
                ' An exception from the database or from parsing rolls back this table's inserts
                ' before it is rethrown to get1stCsv.
                dbAcr.Rollback()
                Throw ex
            Finally
                ' objReader stays Nothing if the parser constructor threw, and this check keeps
                ' Finally from failing in that case.
                If objReader IsNot Nothing Then objReader.Close()
                dbAcr.Close()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same flow as setTdfkCsvData for the founder file, keyed on prefecture code, founder category
    ''' and founder code.
    ''' </summary>
    Private Shared Function setSclSettisyaCsvData(ByVal strTblName As String) As Boolean
        Dim tucFlg As Boolean = True
        Dim objReader As FileIO.TextFieldParser = Nothing
        Dim strLine As String = ""
        Dim strSelectSqm As String
        Dim sbm As StringBuilder

        Using dbAcr As New clsDBCommon
            Try
                sbm = New StringBuilder
                'シフトJISで読み込む
                objReader = New FileIO.TextFieldParser(strFilePassMain, System.Text.Encoding.GetEncoding(932))

                'DB接続
                dbAcr.Open(strDBFile)

                'トランザクション開始
                dbAcr.BeginTransaction()

                strLine = objReader.ReadLine()

                ' As with prefectures, a blank line ends the import early and any later lines are
                ' ignored.
                While strLine <> ""

                    If CheckSclSettisyaCsvData(strLine) = True Then

                        strSelectSqm = getSclSettisyaSelectSql(strLine, strTblName)

                        ' A founder already present under the same three-part key is skipped, so
                        ' loading the same file again inserts nothing.
                        If getTableRowCount(dbAcr, strTblName, strSelectSqm) = 0 Then

                            '***チェックで新規の場合INSERT
                            strSelectSqm = getSclSettisyaInsertSql(strLine, strTblName)
                            dbAcr.Execute(strSelectSqm)

                        End If

                        strLine = objReader.ReadLine()

                    Else
                        tucFlg = False
                        Exit While
                    End If
                End While

                objReader.Close()

                If tucFlg = True Then
                    dbAcr.Commit()
                Else
                    dbAcr.Rollback()
                End If

                setSclSettisyaCsvData = tucFlg

            Catch ex As Exception
                dbAcr.Rollback()
                Throw ex
            Finally
                If objReader IsNot Nothing Then objReader.Close()
                dbAcr.Close()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same flow as setTdfkCsvData for the school file, keyed on prefecture code, school type,
    ''' school code and course code.
    ''' </summary>
    Private Shared Function setSchoolCsvData(ByVal strTblName As String) As Boolean
        Dim tucFlg As Boolean = True
        Dim objReader As FileIO.TextFieldParser = Nothing
        Dim strLine As String = ""
        Dim strSelectSqm As String
        Dim sbm As StringBuilder

        Using dbAcr As New clsDBCommon
            Try
                sbm = New StringBuilder
                'シフトJISで読み込む
                objReader = New FileIO.TextFieldParser(strFilePassMain, System.Text.Encoding.GetEncoding(932))

                'DB接続
                dbAcr.Open(strDBFile)

                'トランザクション開始
                dbAcr.BeginTransaction()

                strLine = objReader.ReadLine()

                ' Reading stops at end of file or at the first blank line.
                While strLine <> ""

                    If CheckSchoolCsvData(strLine) = True Then

                        strSelectSqm = getSchoolSelectSql(strLine, strTblName)

                        If getTableRowCount(dbAcr, strTblName, strSelectSqm) = 0 Then

                            '***チェックで新規の場合INSERT
                            strSelectSqm = getSchoolInsertSql(strLine, strTblName)
                            dbAcr.Execute(strSelectSqm)

                        End If

                        strLine = objReader.ReadLine()


                    Else
                        ' The first invalid school line rolls back all school rows inserted by
                        ' this call.
                        tucFlg = False
                        Exit While
                    End If
                End While

                objReader.Close()

                If tucFlg = True Then
                    dbAcr.Commit()
                Else
                    dbAcr.Rollback()
                End If

                ' False here means validation failed; database errors arrive as exceptions
                ' instead.
                setSchoolCsvData = tucFlg

            Catch ex As Exception
                dbAcr.Rollback()
                Throw ex
            Finally
                If objReader IsNot Nothing Then objReader.Close()
                dbAcr.Close()
            End Try
        End Using

    End Function

    'CSVファイルデータチェック(都道府県)
    Public Shared Function CheckTdfkCsvData(ByVal argStrLine) As Boolean
        ' A line must have at least 9 tab-separated fields; extra fields are ignored. Each check
        ' below only clears result, so every field is still checked after one fails, and a single
        ' False covers all problems.
        Dim strReturnMsg As String = ""
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            Dim values() As String = Split(argStrLine, vbTab)

            ' Split on a line with 8 tabs gives 9 elements. A line with fewer tabs fails here
            ' before any field index is touched.
            If values.Length >= 9 Then
                '都道府県コード
                If Trim(values(0)) = "" Then
                    result = False
                ElseIf Trim(values(0)).Length <> 3 Then
                    result = False
                ElseIf Not IsNumeric(values(0)) Then
                    result = False
                End If
                '都道府県名
                If Trim(values(1)) = "" Then
                    result = False
                ElseIf System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(1)) > 20 Then
                    result = False
                End If
                '知事
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(2)) > 100 Then
                    result = False
                End If
                '知事名
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(3)) > 100 Then
                    result = False
                End If
                '教育委員会名
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(4)) > 100 Then
                    result = False
                End If
                '私立担当者名
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(5)) > 100 Then
                    result = False
                End If
                '私立電話番号
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(6)) > 40 Then
                    ' The phone number fields allow 40 bytes, for example 40 half-width digits or
                    ' 20 full-width ones.
                    result = False
                End If
                '公立担当者名
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(7)) > 100 Then
                    result = False
                End If
                '公立電話番号
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(8)) > 40 Then
                    result = False
                End If

            Else

                ' A short line is rejected as a whole, without checking any of its fields.
                result = False

            End If

            CheckTdfkCsvData = result

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    'CSVファイルデータチェック(学校設置者)
    Public Shared Function CheckSclSettisyaCsvData(ByVal argStrLine) As Boolean
        Dim strReturnMsg As String = ""
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            Dim values() As String = Split(argStrLine, vbTab)

            ' A founder line needs 4 fields: a 3-digit prefecture code, a 1-digit category, a
            ' 4-digit founder code and a name.
            If values.Length >= 4 Then
                '都道府県コード
                If Trim(values(0)) = "" Then
                    result = False
                ElseIf Trim(values(0)).Length <> 3 Then
                    result = False
                ElseIf Not IsNumeric(values(0)) Then
                    result = False
                End If
                '設置者区分
                If Trim(values(1)) = "" Then
                    result = False
                ElseIf Trim(values(1)).Length <> 1 Then
                    result = False
                ElseIf Not IsNumeric(values(1)) Then
                    result = False
                End If
                '設置者コード
                If Trim(values(2)) = "" Then
                    result = False
                ElseIf Trim(values(2)).Length <> 4 Then
                    result = False
                ElseIf Not IsNumeric(values(2)) Then
                    result = False
                End If
                '設置者名
                If Trim(values(3)) = "" Then
                    result = False
                ElseIf System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(3)) > 60 Then
                    result = False
                End If

            Else

                result = False

            End If

            CheckSclSettisyaCsvData = result

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    'CSVファイルデータチェック(学校)
    Public Shared Function CheckSchoolCsvData(ByVal argStrLine) As Boolean
        Dim strReturnMsg As String = ""
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            Dim values() As String = Split(argStrLine, vbTab)

            ' A school line needs 5 fields: codes of 3, 2, 4 and 2 digits, then the school name.
            If values.Length >= 5 Then
                '都道府県コード
                If Trim(values(0)) = "" Then
                    result = False
                ElseIf Trim(values(0)).Length <> 3 Then
                    result = False
                ElseIf Not IsNumeric(values(0)) Then
                    result = False
                End If
                '学校種別
                If Trim(values(1)) = "" Then
                    result = False
                ElseIf Trim(values(1)).Length <> 2 Then
                    result = False
                ElseIf Not IsNumeric(values(1)) Then
                    result = False
                End If
                '学校コード
                If Trim(values(2)) = "" Then
                    result = False
                ElseIf Trim(values(2)).Length <> 4 Then
                    result = False
                ElseIf Not IsNumeric(values(2)) Then
                    result = False
                End If
                '課程コード
                If Trim(values(3)) = "" Then
                    result = False
                ElseIf Trim(values(3)).Length <> 2 Then
                    result = False
                ElseIf Not IsNumeric(values(3)) Then
                    result = False
                End If
                '学校名
                If Trim(values(4)) = "" Then
                    result = False
                ElseIf System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(values(4)) > 60 Then
                    result = False
                End If

            Else

                result = False

            End If

            CheckSchoolCsvData = result

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '該当テーブルの件数取得
    Public Shared Function getTableRowCount(ByRef dbAcr As clsDBCommon, ByVal strTblName As String, ByVal strSelectSQL As String) As Integer
        Dim strReturnMsg As String = Nothing

        ' 0 is returned when the query gives no rows, and the import routines then treat the key
        ' as new.
        getTableRowCount = 0

        Try

            'DataSetのインスタンスを生成
            Dim ds As New DataSet
            '引数のデータテーブル名でデータセットに取得
            dbAcr.Fill(strSelectSQL, ds, strTblName)
            '件数をセット
            If (ds.Tables(strTblName).Rows.Count > 0) Then

                ' Reads the column named COUNT from the first row. This works because every Select
                ' builder aliases COUNT(*) AS COUNT; a query without that alias would make this
                ' lookup throw.
                getTableRowCount = Integer.Parse(ds.Tables(strTblName).Rows(0)("COUNT").ToString)

            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Function
    '該当テーブルの件数取得のためのSQL取得（都道府県）
    Public Shared Function getTdfkSelectSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            ' The table name goes straight into the statement and takes values only from the
            ' constants set in get1stCsv.
            sb.AppendLine(" SELECT COUNT(*) AS COUNT FROM " & strTblName)
            ' The key is the raw field as split, not trimmed, so it must match the stored key text
            ' exactly.
            sb.AppendLine(" WHERE TDFK_ID = '" & strArrayAry(0) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getTdfkSelectSql = strReturnSql

    End Function
    '（INSERT文）（都道府県）
    Public Shared Function getTdfkInsertSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            ' Column order here must match the order of the VALUES list below, which follows the
            ' file's field order 0 to 8.
            sb.AppendLine("INSERT INTO " & strTblName)
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , TDFK_NAME ")
            sb.AppendLine(" , CHIJI ")
            sb.AppendLine(" , CHIJI_NAME ")
            sb.AppendLine(" , KYOUIKU_IINKAI_NAME ")
            sb.AppendLine(" , SHIRITSU_TANTO_NAME ")
            sb.AppendLine(" , SHIRITSU_TEL_NO ")
            sb.AppendLine(" , KOURITSU_TANTO_NAME ")
            sb.AppendLine(" , KOURITSU_TEL_NO ")
            sb.AppendLine(" ) VALUES ( ")
            ' The numeric code is inserted as is, while the text fields below pass through
            ' clsDBCommon.RpKg first.
            sb.AppendLine("   '" & strArrayAry(0) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(1)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(2)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(3)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(4)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(5)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(6)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(7)) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(8)) & "' ")
            sb.AppendLine(" ) ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getTdfkInsertSql = strReturnSql


    End Function
    '（UPDATE文）（都道府県）
    Public Shared Function getTdfkUpdateSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            ' Builds an UPDATE of every non-key prefecture column for the row matching field 0,
            ' using the same key as getTdfkSelectSql.
            sb.AppendLine(" UPDATE " & strTblName & " SET")
            sb.AppendLine(" TDFK_NAME           = '" & clsDBCommon.RpKg(strArrayAry(1)) & "', ")
            sb.AppendLine(" CHIJI               = '" & clsDBCommon.RpKg(strArrayAry(2)) & "', ")
            sb.AppendLine(" CHIJI_NAME          = '" & clsDBCommon.RpKg(strArrayAry(3)) & "', ")
            sb.AppendLine(" KYOUIKU_IINKAI_NAME = '" & clsDBCommon.RpKg(strArrayAry(4)) & "', ")
            sb.AppendLine(" SHIRITSU_TANTO_NAME = '" & clsDBCommon.RpKg(strArrayAry(5)) & "', ")
            sb.AppendLine(" SHIRITSU_TEL_NO     = '" & clsDBCommon.RpKg(strArrayAry(6)) & "', ")
            sb.AppendLine(" KOURITSU_TANTO_NAME = '" & clsDBCommon.RpKg(strArrayAry(7)) & "', ")
            sb.AppendLine(" KOURITSU_TEL_NO     = '" & clsDBCommon.RpKg(strArrayAry(8)) & "' ")
            ' The key comes from the same field used by getTdfkSelectSql and getTdfkInsertSql, so
            ' all three address the same row.
            sb.AppendLine(" WHERE TDFK_ID       = '" & strArrayAry(0) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getTdfkUpdateSql = strReturnSql

    End Function
    '該当テーブルの件数取得のためのSQL取得（学校設置者）
    Public Shared Function getSclSettisyaSelectSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine(" SELECT COUNT(*) AS COUNT FROM " & strTblName)
            ' The three key columns here must match the key used by getSclSettisyaInsertSql and
            ' getSclSettisyaUpdateSql, or a stored row would not be found again.
            sb.AppendLine(" WHERE TDFK_ID       = '" & strArrayAry(0) & "' ")
            sb.AppendLine(" AND SETTISYA_KBN    = '" & strArrayAry(1) & "' ")
            sb.AppendLine(" AND SETTISYA_ID     = '" & strArrayAry(2) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSclSettisyaSelectSql = strReturnSql


    End Function
    '（INSERT文）（学校設置者）
    Public Shared Function getSclSettisyaInsertSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO " & strTblName)
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , SETTISYA_KBN ")
            sb.AppendLine(" , SETTISYA_ID ")
            sb.AppendLine(" , SETTISYA_NAME ")
            sb.AppendLine(" ) VALUES ( ")
            ' The three code fields are inserted unchanged; only the name goes through
            ' clsDBCommon.RpKg.
            sb.AppendLine("   '" & strArrayAry(0) & "' ")
            sb.AppendLine(" , '" & strArrayAry(1) & "' ")
            sb.AppendLine(" , '" & strArrayAry(2) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(3)) & "' ")
            sb.AppendLine(" ) ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSclSettisyaInsertSql = strReturnSql

    End Function
    '（UPDATE文）（学校設置者）
    Public Shared Function getSclSettisyaUpdateSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine(" UPDATE " & strTblName & " SET")
            ' Only the founder name is changed; the three key fields select the row.
            sb.AppendLine(" SETTISYA_NAME       = '" & clsDBCommon.RpKg(strArrayAry(3)) & "' ")
            sb.AppendLine(" WHERE TDFK_ID       = '" & strArrayAry(0) & "' ")
            sb.AppendLine(" AND SETTISYA_KBN    = '" & strArrayAry(1) & "' ")
            sb.AppendLine(" AND SETTISYA_ID     = '" & strArrayAry(2) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSclSettisyaUpdateSql = strReturnSql

    End Function
    '該当テーブルの件数取得のためのSQL取得（学校）
    Public Shared Function getSchoolSelectSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine(" SELECT COUNT(*) AS COUNT FROM " & strTblName)
            ' The four-part key means one school code can appear once for each prefecture, school
            ' type and course combination.
            sb.AppendLine(" WHERE TDFK_ID       = '" & strArrayAry(0) & "' ")
            sb.AppendLine(" AND SCHOOL_SYU      = '" & strArrayAry(1) & "' ")
            sb.AppendLine(" AND SCHOOL_ID       = '" & strArrayAry(2) & "' ")
            sb.AppendLine(" AND COURSE          = '" & strArrayAry(3) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSchoolSelectSql = strReturnSql


    End Function
    '（INSERT文）（学校）
    Public Shared Function getSchoolInsertSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO " & strTblName)
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , SCHOOL_NAME ")
            sb.AppendLine(" ) VALUES ( ")
            ' Key fields 0 to 3 are inserted unchanged and field 4, the name, goes through
            ' clsDBCommon.RpKg.
            sb.AppendLine("   '" & strArrayAry(0) & "' ")
            sb.AppendLine(" , '" & strArrayAry(1) & "' ")
            sb.AppendLine(" , '" & strArrayAry(2) & "' ")
            sb.AppendLine(" , '" & strArrayAry(3) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strArrayAry(4)) & "' ")
            sb.AppendLine(" ) ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSchoolInsertSql = strReturnSql

    End Function
    '（UPDATE文）（学校）
    Public Shared Function getSchoolUpdateSql(ByVal argStrLine As String, ByVal strTblName As String) As String
        Dim sb As StringBuilder
        Dim strReturnSql As String = ""
        Dim strArrayAry() As String
        Dim result As Boolean = True

        Try

            'タブ区切りで分割
            strArrayAry = Split(argStrLine, "" & vbTab)

            sb = New StringBuilder()
            sb.AppendLine("")
            sb.AppendLine(" UPDATE " & strTblName & " SET")
            ' Only the school name is changed, and the row is matched on the same four key columns
            ' as getSchoolSelectSql.
            sb.AppendLine(" SCHOOL_NAME     = '" & clsDBCommon.RpKg(strArrayAry(4)) & "' ")
            sb.AppendLine(" WHERE TDFK_ID   = '" & strArrayAry(0) & "' ")
            sb.AppendLine(" AND SCHOOL_SYU  = '" & strArrayAry(1) & "' ")
            sb.AppendLine(" AND SCHOOL_ID   = '" & strArrayAry(2) & "' ")
            sb.AppendLine(" AND COURSE      = '" & strArrayAry(3) & "' ")

            strReturnSql = sb.ToString()

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        getSchoolUpdateSql = strReturnSql

    End Function

End Class
