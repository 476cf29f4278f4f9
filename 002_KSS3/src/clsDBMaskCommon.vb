Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' Holds only Shared members and constants, so it is used without creating an instance; the two
''' shared lists are the only state kept between calls.
''' </summary>
Public Class clsDBMaskCommon
#Region "定数定義"
    '---------------------------------
    'マスキング処理対象フォルダ区分
    '---------------------------------
    Public Const TRG_ALL_ID As Integer = 0                                     'すべて
    Public Const TRG_ALL_NAME As String = ""
    ''' <summary>
    ''' Ids 1 and 2 select the DB-folder and backup-folder branches in isTrgFile and
    ''' isTrgFileMaster; every other id, 0 included, falls into the automatic backup branch there.
    ''' </summary>
    Public Const TRG_DB_FOLDER_ID As Integer = 1                               'DB格納先フォルダ
    Public Const TRG_DB_FOLDER_NAME = "DB格納先フォルダ"
    Public Const TRG_BACKUP_FOLDER_ID As Integer = 2                           'バックアップフォルダ
    Public Const TRG_BACKUP_FOLDER_NAME = "バックアップフォルダ"
    Public Const TRG_SYS_BACKUP_FOLDER_ID As Integer = 3                       '自動バックアップフォルダ
    Public Const TRG_SYS_BACKUP_FOLDER_NAME = "自動バックアップフォルダ"

    '---------------------------------
    'バックアップフォルダ配下のフォルダ名称
    '---------------------------------
    Public Const BACKUP_FOLDER_NAME As String = "BackUp"
    ''' <summary>
    ''' Both names are joined onto the folder passed to cleanFolder; the dated subfolders under
    ''' SysBackUp are expected to match SUB_FOLDER_PTN_IN_TRG_SYS_BACKUP_FOLDER.
    ''' </summary>
    Public Const SYS_BACKUP_FOLDER_NAME As String = "SysBackUp"
    '---------------------------------
    'マスキング処理対象DBファイル名
    '---------------------------------
    Public Const FILE_PTN_IN_TRG_DB_FOLDER As String = "^[0-9]{9}[.]db$"
    ''' <summary>
    ''' Backup copies add _ + 8 digits + _ + 6 digits, so the date starts at character 11 and the
    ''' time at character 20, the positions isTrgFile reads with Mid.
    ''' </summary>
    Public Const FILE_PTN_IN_TRG_BACKUP_FOLDER As String = "^[0-9]{9}[_][0-9]{8}[_][0-9]{6}[.]db$"
    ''' <summary>
    ''' Same pattern as the DB folder: automatic backups keep the plain name and differ only by
    ''' sitting in a dated subfolder.
    ''' </summary>
    Public Const FILE_PTN_IN_TRG_SYS_BACKUP_FOLDER As String = "^[0-9]{9}[.]db$"

    ''' <summary>
    ''' Master patterns mirror the school ones with the literal MASTER in place of the nine digits;
    ''' with IgnoreCase, master.db matches too.
    ''' </summary>
    Public Const FILE_PTN_IN_TRG_DB_FOLDER_MASTER As String = "^MASTER[.]db$"
    ''' <summary>
    ''' MASTER is six characters, so here the date begins at position 8 and the time at 17, which
    ''' isTrgFileMaster relies on.
    ''' </summary>
    Public Const FILE_PTN_IN_TRG_BACKUP_FOLDER_MASTER As String = "^MASTER[_][0-9]{8}[_][0-9]{6}[.]db$"
    Public Const FILE_PTN_IN_TRG_SYS_BACKUP_FOLDER_MASTER As String = "^MASTER[.]db$"

    '---------------------------------
    'サブフォルダ名パターン
    '---------------------------------
    Public Const SUB_FOLDER_PTN_IN_TRG_SYS_BACKUP_FOLDER As String = "^[0-9]{8}$"

    '---------------------------------
    'マスキング用フォルダ名称
    '---------------------------------
    Public Const MASK_FOLDER_NAME As String = "mask"
    '---------------------------------
    'マスキング用DBファイル名付加文字列
    '---------------------------------
    Public Const MASK_DB_ADD_STR As String = "_mask"

    '---------------------------------
    'マスキング対象DB区分
    '---------------------------------
    Public Const DB_TYPE_SCHOOL As Integer = 1                      '学校DB
    ''' <summary>
    ''' dbMask picks aryMaskInfo for 1 and aryMaskInfoMaster for 2; any other value leaves an empty
    ''' list, so nothing is updated and DB_MASK_OK comes back.
    ''' </summary>
    Public Const DB_TYPE_MASTER As Integer = 2                      'マスターDB
    ''' <summary>
    ''' Return codes of dbMask; when tables report different results, NG (-1) outranks WARNING (1),
    ''' which outranks OK (0).
    ''' </summary>
    Public Const DB_MASK_OK As Integer = 0                          '処理成功
    Public Const DB_MASK_NG As Integer = -1                         '処理失敗
    Public Const DB_MASK_WARNING As Integer = 1                     '処理警告

    '---------------------------------
    '個人情報削除対象情報「配列文字列」の区切り文字
    '---------------------------------
    Public Const ARY_MASK_INFO_DELIMITER_1 As String = ";"         '第一区切り
    ''' <summary>
    ''' Each mask entry has the form TABLE;COL='v',COL2='v2';WHERE. It is split first on ';' and its
    ''' middle part then on ',', so no column value may contain ';' or ','. Each SET item is split
    ''' again on '=', which must appear only once in it.
    ''' </summary>
    Public Const ARY_MASK_INFO_DELIMITER_2 As String = ","          '第二区切り
    ''' <summary>
    ''' Indexes into the ';'-split array; index 2 is the WHERE text, which is empty when an entry
    ''' ends with ';' and nothing after it, leaving the whole table in scope.
    ''' </summary>
    Public Const ARY_MASK_INFO_TABLE_NAME As Integer = 0            'テーブル名要素数
    Public Const ARY_MASK_INFO_SET As Integer = 1                   'Set句要素数
    Public Const ARY_MASK_INFO_WHERE As Integer = 2                 'Where句要素数
    Public Const ARY_MASK_INFO_SET_COLUMNS_NAME As Integer = 0      'Set句（項目名）要素数
    Public Const ARY_MASK_INFO_SET_COLUMNS_VALUE As Integer = 1     'Set句（更新後の値）要素数

    '---------------------------------
    'マスキング処理ログ
    '---------------------------------
    Public Const MASK_LOG As Boolean = True
    Public Const MASK_LOG_FILE As String = "mask.log"

    '---------------------------------
    'マスキング処理時のテーブル更新時に分割更新するか？
    '---------------------------------
    Public Const UPDATE_BUNKATSU As Boolean = True
    ''' <summary>
    ''' Threshold and window width for split updates: above this many matching rows dbMask updates
    ''' rowid ranges of this width, and getBunkatsuWhereStr hard-codes the same width minus one as
    ''' 9999.
    ''' </summary>
    Public Const UPDATE_BUNKATSU_SU As Integer = 10000

    '---------------------------------
    'マスターDBをマスキング対象にする場合は、下記定数を変更する
    '---------------------------------
    Public Const TARGET_MASTER_DB As Boolean = False

    '---------------------------------
    'その他の処理設定
    '---------------------------------
    Public Const DELETE_ERROR_FILE As Boolean = True
    Public Const CLEARN_FOLDER As Boolean = True
    Public Const DSP_FOLDER_PATH_KSS3 As Boolean = True
#End Region

#Region "共有変数"
    '---------------------------------
    '個人情報削除対象情報 格納用配列
    '---------------------------------
    Public Shared aryMaskInfo As ArrayList

    '---------------------------------
    '個人情報削除対象情報（マスター） 格納用配列
    '---------------------------------
    Public Shared aryMaskInfoMaster As ArrayList
#End Region

#Region "マスキング処理実行の為に必要な個人情報削除対象情報を配列に設定する"
    ''' <summary>
    ''' マスキング処理実行の為に必要な個人情報削除対象情報を配列に設定する
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''  1) 2015/08/18    新規作成
    ''' </history>
    Public Shared Sub setMaskInfo()

        ' Filled only while still Nothing, so the repeated calls from dbMask keep the first list
        ' and never add duplicate entries.
        If IsNothing(aryMaskInfo) Then

            aryMaskInfo = New ArrayList

            With aryMaskInfo

                ' Entries ending in ';' have an empty WHERE part, so their SET applies to every
                ' row of the table.
                .Add("T_GROUP_INFO;" & "GROUP_NAME='○○○○'," & "BIKOU='○○○○';") '学校ID.記入

                .Add("T_JISSEIKIINFO;" & "BIKOU='○○○○';") '実施記録.記録

                .Add("T_JKSDAITYO_BASE;" & "NAME='○○　○○'," & "NAME_KANA='ああ　ああ'," & "BIRTHDAY='2000-04-01'," & "ADDRESS='○○○○'," & "REASON='○○○○'," & "BIKOU='○○○○';")  '家計支出台帳基本情報.氏名,.ふりがな,.生年月日（西暦),.郵送先住所,.申請理由,.記録

                .Add("T_JKSDAITYO_UNITS;" & "BIKOU='○○○○';") '支出内訳について.記録

                .Add("T_KOJINKOUFUINFO;" & "BIKOU='○○○○';") '個人交付情報.記録

                .Add("T_KOUFUINFO;" & "BIKOU='○○○○';") '支出内訳について.備考

                .Add("T_SHINSEIINFO;" & "REASON='○○○○'," & "BIKOU='○○○○';") '申請理由:.理由,.記録

                ' T_SHINSEIINFO appears twice: the earlier entry updates every row, this one only
                ' rows matching APPLY_KUBUN='05', since the text after the second ';' is the WHERE
                ' itself; dbMask runs them as two UPDATEs in list order.
                .Add("T_SHINSEIINFO;" & "SETVALUE='○○　○○'," & "SETVALUE2='ああ　ああ'," & "SETVALUE3='2000-04-01'," & "SETVALUE4='○○○○';" & "APPLY_KUBUN='05'") '基本情報（震災・原発）各項目39,40,41,47

                .Add("T_SHRISEIKYUINFO;" & "BIKOU='○○○○';") '診療費請求内訳書.記録

                .Add("T_STATE_MANAGE;" & "BIKOU='○○○○';") '状態管理.備考

                .Add("T_KANENDO_SIKYU_INFO;" & "BIKOU='○○○○';") '過年度支給情報.記録

                ' The W_ tables get the same column sets as the T_ tables above; a table missing
                ' from a given file only produces a warning in dbMask.
                .Add("W_GROUP_INFO;" & "GROUP_NAME='○○○○'," & "BIKOU='○○○○';") '学校ID.記入

                .Add("W_JISSEIKIINFO;" & "BIKOU='○○○○';") '実施記録.記録

                .Add("W_JKSDAITYO_BASE;" & "NAME='ああ　ああ'," & "NAME_KANA='ああ　ああ'," & "BIRTHDAY='2000-04-01'," & "ADDRESS='○○○○'," & "REASON='○○○○'," & "BIKOU='○○○○';")  '家計支出台帳基本情報.氏名,.ふりがな,.生年月日（西暦),.郵送先住所,.申請理由,.記録

                .Add("W_JKSDAITYO_UNITS;" & "BIKOU='○○○○';") '支出内訳について.記録

                .Add("W_KOJINKOUFUINFO;" & "BIKOU='○○○○';") '個人交付情報.記録

                .Add("W_KOUFUINFO;" & "BIKOU='○○○○';") '支出内訳について.備考

                .Add("W_SHINSEIINFO;" & "REASON='○○○○'," & "BIKOU='○○○○';") '申請理由:.理由,.記録

                ' Same split as the T_SHINSEIINFO pair: this entry touches only W_SHINSEIINFO rows
                ' with APPLY_KUBUN='05'.
                .Add("W_SHINSEIINFO;" & "SETVALUE='○○　○○'," & "SETVALUE2='ああ　ああ'," & "SETVALUE3='2000-04-01'," & "SETVALUE4='○○○○';" & "APPLY_KUBUN='05'") '基本情報（震災・原発）各項目39,40,41,47

                .Add("W_SHRISEIKYUINFO;" & "BIKOU='○○○○';") '診療費請求内訳書.記録

                .Add("W_STATE_MANAGE;" & "BIKOU='○○○○';") '状態管理.備考

                .Add("W_KANENDO_SIKYU_INFO;" & "BIKOU='○○○○';") '過年度支給情報.記録

            End With

        End If

        ' The master list is created empty, so dbMask with DB_TYPE_MASTER updates nothing and
        ' returns DB_MASK_OK once the open and data checks pass.
        If IsNothing(aryMaskInfoMaster) Then

            aryMaskInfoMaster = New ArrayList

            With aryMaskInfoMaster

            End With

        End If

    End Sub
#End Region

#Region "マスキング処理ログ出力"
    ''' <summary>
    ''' マスキング処理ログメッセージ出力
    ''' </summary>
    ''' <history>
    ''' </history>
    Public Shared Sub WriteMaskLog(ByVal LogFile As String, ByVal LogMsg As String)

        ' Declared outside Try so that Finally can close the writer even when WriteLine fails.
        Dim sw As StreamWriter = Nothing

        Try

            '出力先フォルダ
            Dim FolderPath As String = Path.GetDirectoryName(LogFile)
            ' Creates the log file's folder first, because StreamWriter does not create missing
            ' folders.
            If Not Directory.Exists(FolderPath) Then
                Directory.CreateDirectory(FolderPath)
            End If

            ' Opens in append mode with Shift-JIS, so each call adds one line to the end of the
            ' existing log; the file is opened and closed once per message.
            sw = New StreamWriter(LogFile, True, System.Text.Encoding.GetEncoding("Shift-JIS"))
            sw.WriteLine(LogMsg)

        Catch ex As Exception

            ' A failed log write is only traced; the caller is not told, and masking goes on.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]WriteMaskLog：マスキング処理ログ出力失敗（" & ex.Message.ToString() & "）", ex)

        Finally

            If Not IsNothing(sw) Then
                sw.Close()
                sw = Nothing
            End If

        End Try

    End Sub
#End Region

#Region "汎用処理"
    ''' <summary>
    ''' フォルダ作成処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function makeFolder(ByVal FOLDER_PATH As String) As Boolean

        ' Returns True when the folder already exists or was created; any exception is logged and
        ' turned into False.
        Dim rtnFlg As Boolean = False

        Try

            'フォルダが存在するかチェック
            If Not Directory.Exists(FOLDER_PATH) Then

                '存在しない場合、フォルダを作成
                Directory.CreateDirectory(FOLDER_PATH)

            End If

            rtnFlg = True

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]makeFolder：フォルダ作成処理失敗（" & ex.Message.ToString() & "）", ex)

            rtnFlg = False
        End Try

        Return rtnFlg

    End Function

    ''' <summary>
    ''' ファイルコピー処理（上書き無し）
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function dbFileCopy(ByVal TRG_FILE As String, ByVal CP_FILE As String) As Boolean

        ' File.Copy is called without overwrite, so an existing CP_FILE raises an exception and
        ' the result is False.
        Dim rtnFlg As Boolean = False

        Try

            File.Copy(TRG_FILE, CP_FILE)

            rtnFlg = True

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]dbFileCopy：ファイルコピー処理失敗（" & ex.Message.ToString() & "）", ex)

            rtnFlg = False
        End Try

        Return rtnFlg

    End Function

    ''' <summary>
    ''' リネーム処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function dbFileRename(ByVal BEF_FILE As String, ByVal MV_FILE As String) As Boolean

        ' File.Move renames or moves; it throws, giving False, when MV_FILE already exists or
        ' BEF_FILE is missing.
        Dim rtnFlg As Boolean = False

        Try

            File.Move(BEF_FILE, MV_FILE)
            rtnFlg = True

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]dbFileRename：マスク後のリネーム処理失敗（" & ex.Message.ToString() & "）", ex)

            rtnFlg = False
        End Try

        Return rtnFlg

    End Function

    ''' <summary>
    ''' 指定されたフォルダが自動バックアップフォルダ配下フォルダかチェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function isSubFolderInSysBackUpFolder(ByVal SUB_FOLDER As String) As Boolean

        ' Only the last path element is checked, so the rest of SUB_FOLDER does not matter;
        ' exceptions are rethrown to the caller.
        Try

            'フォルダ名称取得
            Dim FolderNm As String = System.IO.Path.GetFileName(SUB_FOLDER)

            '自動バックアップフォルダ配下のフォルダパターンに合致するか
            If System.Text.RegularExpressions.Regex.IsMatch(FolderNm, _
                                                            SUB_FOLDER_PTN_IN_TRG_SYS_BACKUP_FOLDER, _
                                                            System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                '合致する場合は、日付型の文字列か？
                If IsDate(Mid(FolderNm, 1, 4) & "-" & Mid(FolderNm, 5, 2) & "-" & Mid(FolderNm, 7, 2)) Then
                    ' Eight digits must also form a real calendar date: the name is rebuilt as
                    ' yyyy-MM-dd and tested with IsDate, so a digit string with month 13 fails.
                    Return True
                End If
            End If

            Return False

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 対象ファイルかチェックする
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function isTrgFile(ByVal TRG_FOLDER_ID As Integer, ByVal TRG_FILE As String) As Boolean

        ' Chooses the file-name pattern by TRG_FOLDER_ID; only the file-name part of TRG_FILE is
        ' tested, never its folder.
        Try

            Dim tmpRtnFlg As Boolean = False
            Dim FileNm As String = System.IO.Path.GetFileName(TRG_FILE)

            If TRG_FOLDER_ID = TRG_DB_FOLDER_ID Then

                'DB格納先フォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_DB_FOLDER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    '合致していれば対象ファイル
                    tmpRtnFlg = True
                End If

            ElseIf TRG_FOLDER_ID = TRG_BACKUP_FOLDER_ID Then

                'バックアップフォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_BACKUP_FOLDER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then

                    '合致する場合は、日時部分が日付型の文字列かチェック
                    If IsDate(Mid(FileNm, 11, 4) & "-" & Mid(FileNm, 15, 2) & "-" & Mid(FileNm, 17, 2) & " " & _
                              Mid(FileNm, 20, 2) & ":" & Mid(FileNm, 22, 2) & ":" & Mid(FileNm, 24, 2)) Then
                        ' Reached only when characters 11-18 and 20-25, read as yyyy-MM-dd
                        ' HH:mm:ss, form a valid date and time; a time part of 256000 fails
                        ' because 25 is not an hour.
                        tmpRtnFlg = True
                    End If
                End If

            Else

                '自動バックアップフォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_SYS_BACKUP_FOLDER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    '合致していれば対象ファイル
                    tmpRtnFlg = True
                End If

            End If

            ' False for any name that misses the pattern of its folder kind.
            Return tmpRtnFlg

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 対象ファイルかチェックする（マスター）
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function isTrgFileMaster(ByVal TRG_FOLDER_ID As Integer, ByVal TRG_FILE As String) As Boolean

        ' Same three-way choice as isTrgFile, but with the MASTER patterns and date offsets
        ' shifted for the six-letter prefix.
        Try

            Dim tmpRtnFlg As Boolean = False
            Dim FileNm As String = System.IO.Path.GetFileName(TRG_FILE)

            If TRG_FOLDER_ID = TRG_DB_FOLDER_ID Then

                'DB格納先フォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_DB_FOLDER_MASTER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    '合致していれば対象ファイル
                    tmpRtnFlg = True
                End If

            ElseIf TRG_FOLDER_ID = TRG_BACKUP_FOLDER_ID Then

                'バックアップフォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_BACKUP_FOLDER_MASTER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then

                    '合致する場合は、日時部分が日付型の文字列かチェック
                    If IsDate(Mid(FileNm, 8, 4) & "-" & Mid(FileNm, 12, 2) & "-" & Mid(FileNm, 14, 2) & " " & _
                              Mid(FileNm, 17, 2) & ":" & Mid(FileNm, 19, 2) & ":" & Mid(FileNm, 21, 2)) Then
                        ' The date at characters 8-15 and the time at 17-22 of
                        ' MASTER_yyyyMMdd_HHmmss.db must form a valid date and time.
                        tmpRtnFlg = True
                    End If
                End If

            Else

                '自動バックアップフォルダ

                'ファイル名パターンに合致しているか？
                If System.Text.RegularExpressions.Regex.IsMatch(FileNm, _
                                                                FILE_PTN_IN_TRG_SYS_BACKUP_FOLDER_MASTER, _
                                                                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    '合致していれば対象ファイル
                    tmpRtnFlg = True
                End If

            End If

            Return tmpRtnFlg

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' マスキング対象DBファイル用リネーム名称取得
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function getMaskDbRename(ByVal BEF_FILE As String) As String

        Try

            Dim strRtnName As String = String.Empty

            ' Inserts MASK_DB_ADD_STR between base name and extension in the same folder, e.g.
            ' db\123456789.db becomes db\123456789_mask.db.
            strRtnName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(BEF_FILE), _
                                                System.IO.Path.GetFileNameWithoutExtension(BEF_FILE) & _
                                                MASK_DB_ADD_STR & System.IO.Path.GetExtension(BEF_FILE))

            Return strRtnName

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' ファイルの削除
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function delFile(ByVal TRG_FILE As String) As Boolean

        Try

            ' A file that is already gone counts as success, and True is returned.
            If File.Exists(TRG_FILE) Then
                File.Delete(TRG_FILE)
            End If

            Return True

        Catch ex As Exception

            ' Failures such as a locked or read-only file are logged and reported as False.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]delFile：ファイル削除処理失敗（" & ex.Message.ToString() & "）", ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' フォルダの除去
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Sub cleanFolder(ByVal TRG_FOLDER As String)

        Dim strFolder As String = String.Empty
        Dim dirList, subdirList As String()
        Dim i As Integer
        Dim files As String()

        ' Removes only empty backup folders under TRG_FOLDER and never deletes files; any
        ' exception is logged and ends the rest of the cleanup.
        Try

            '指定されたフォルダが存在しない場合、処理を終了
            If Not System.IO.Directory.Exists(TRG_FOLDER) Then
                Exit Sub
            End If

            '********************************
            'バックアップフォルダの空削除チェック
            strFolder = System.IO.Path.Combine(TRG_FOLDER, BACKUP_FOLDER_NAME)
            If System.IO.Directory.Exists(strFolder) Then
                ' Only *.db files directly inside BackUp are counted. Directory.Delete here is
                ' non-recursive, so leftover other files or subfolders make it throw, and the
                ' catch below ends the cleanup.
                dirList = System.IO.Directory.GetFiles(strFolder, "*.db")
                If dirList.Length <= 0 Then
                    System.IO.Directory.Delete(strFolder)
                End If
            End If

            '********************************
            '自動バックアップフォルダの空削除チェック
            strFolder = System.IO.Path.Combine(TRG_FOLDER, SYS_BACKUP_FOLDER_NAME)
            ' SysBackUp is cleaned bottom-up: first each dated subfolder without *.db files, then
            ' SysBackUp itself if no subfolder is left.
            If System.IO.Directory.Exists(strFolder) Then

                '自動バックアップフォルダ配下の年月日フォルダ取得
                subdirList = System.IO.Directory.GetDirectories(strFolder)

                If subdirList.Length > 0 Then

                    '年月日フォルダ配下のファイルを削除チェック
                    For i = 0 To subdirList.Length - 1

                        ' Every subfolder is checked whatever its name;
                        ' isSubFolderInSysBackUpFolder is not applied here.
                        files = System.IO.Directory.GetFiles(subdirList(i), "*.db")

                        If files.Length <= 0 Then
                            System.IO.Directory.Delete(subdirList(i))
                        End If

                    Next i

                    '自動バックアップフォルダ配下の年月日フォルダ取得
                    subdirList = System.IO.Directory.GetDirectories(strFolder)
                    ' Re-read after the deletions, so a SysBackUp whose dated folders were all
                    ' just removed is deleted in the same call.
                    If subdirList.Length <= 0 Then
                        '年月日フォルダが非存在のため、自動バックアップフォルダを削除
                        System.IO.Directory.Delete(strFolder)
                    End If

                Else

                    '年月日フォルダが非存在のため、自動バックアップフォルダを削除
                    System.IO.Directory.Delete(strFolder)

                End If

            End If

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon]cleanFolder：フォルダ削除処理失敗（" & ex.Message.ToString() & "）", ex)

        End Try

    End Sub
#End Region

#Region "マスキング処理"
    ''' <summary>
    ''' マスキング処理
    ''' </summary>
    ''' <param name="DB_TYPE"></param>
    ''' <param name="TRG_DB"></param>
    ''' <param name="LOG_FILE"></param>
    ''' <returns>0 （処理成功）/ -1（処理失敗）/ 1（処理警告）</returns>
    ''' <remarks>データ過負荷時には登録対象データを10,000件ずつ処理する。</remarks>
    ''' <history>
    ''' </history>
    Public Shared Function dbMask(ByVal DB_TYPE As Integer, _
                                  ByVal TRG_DB As String, _
                                  Optional ByVal LOG_FILE As String = "") As Integer

        Dim LogMsg As String = String.Empty
        Dim blnOutLog As Boolean = False

        Try

            'サイレント時（ログ引数指定なし）、ログファイル出力しない
            If Not String.IsNullOrEmpty(LOG_FILE) Then
                ' An empty or missing LOG_FILE runs silently: messages still go to clsLogCommon,
                ' and only the mask log file is skipped.
                blnOutLog = True
            End If

            'ログ出力前にマスキング対象情報をセットする
            setMaskInfo()

            ' Using disposes the clsDBCommon connection on every return path below, including the
            ' early NG returns.
            Using dbAcr As New clsDBCommon

                '■DB存在確認／データベース接続
                Dim dbRet As Boolean = dbOpen(dbAcr, TRG_DB)

                ' An open failure has already been logged by dbOpen; NG is returned before any
                ' table is touched.
                If Not dbRet Then
                    LogMsg = "【失敗】接続に失敗しました。対象ファイルは、破損しているか正しいデータベースファイルではありません。（" & TRG_DB & "）"
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)
                    If blnOutLog Then
                        WriteMaskLog(LOG_FILE, LogMsg)
                    End If

                    Return DB_MASK_NG
                End If

                '■データ存在チェック
                Dim isDataExists As Boolean = chkTableExists(dbAcr)
                ' chkTableExists without a name counts every table in sqlite_master, so a file
                ' with no tables at all is rejected.
                If Not isDataExists Then
                    dbAcr.Close()
                    LogMsg = "【失敗】データが存在しませんでした。対象ファイルは、破損しているか正しいデータベースファイルではありません。（" & TRG_DB & "）"
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)
                    If blnOutLog Then
                        WriteMaskLog(LOG_FILE, LogMsg)
                    End If

                    Return DB_MASK_NG
                End If

                '■マスキング処理
                Dim blnNgWariar As Boolean = False
                Dim blnWarning As Boolean = False
                Dim aryMaskTarget As ArrayList = New ArrayList
                ' Assigns the shared list itself; the new ArrayList above stays as an empty
                ' fallback for an unknown DB_TYPE.
                Select Case DB_TYPE
                    Case Is = DB_TYPE_SCHOOL
                        aryMaskTarget = aryMaskInfo
                    Case Is = DB_TYPE_MASTER
                        aryMaskTarget = aryMaskInfoMaster
                End Select

                For TIdx As Integer = 0 To aryMaskTarget.Count - 1 '対象テーブル数LOOP

                    '対象テーブル毎にループ（テーブル名;SET内容;WHERE文）
                    Dim AryMaskInfoSplit() As String = Split(CType(aryMaskTarget.Item(TIdx), String), ARY_MASK_INFO_DELIMITER_1)

                    ' For T_SHINSEIINFO;REASON='x',BIKOU='y'; this gives table T_SHINSEIINFO, two
                    ' SET items and an empty WHERE.
                    Dim strMaskTgtTbl As String = AryMaskInfoSplit(ARY_MASK_INFO_TABLE_NAME)    'テーブル名
                    Dim AryMaskInfoSplitSet() As String = Split(AryMaskInfoSplit(ARY_MASK_INFO_SET), ARY_MASK_INFO_DELIMITER_2) 'Set句
                    Dim strMaskTgtTblWhere As String = AryMaskInfoSplit(ARY_MASK_INFO_WHERE)    'Where句

                    ' Each table has its own Try, so an error in one table marks the run NG while
                    ' the loop goes on with the next entry.
                    Try

                        '■テーブル存在確認
                        Dim isTblExists As Boolean = chkTableExists(dbAcr, strMaskTgtTbl)
                        If isTblExists Then

                            Dim tblMasking As New DataTable
                            dbAcr.Fill(CreateSQL_TableInfo(strMaskTgtTbl), tblMasking)

                            If tblMasking.Rows.Count > 0 Then

                                '対象テーブル存在する場合

                                '■マスキング更新
                                Dim setStr As String = String.Empty

                                For SIdx As Integer = 0 To AryMaskInfoSplitSet.Length - 1   'Set項目数LOOP

                                    Dim AryMaskInfoSplitSetColumns() As String = Split(AryMaskInfoSplitSet(SIdx), "=")

                                    Dim strMaskTgtTblSetClnm As String = AryMaskInfoSplitSetColumns(ARY_MASK_INFO_SET_COLUMNS_NAME)        'Set項目名
                                    Dim strMaskTgtTblSetVal As String = AryMaskInfoSplitSetColumns(ARY_MASK_INFO_SET_COLUMNS_VALUE)         'Set後の値

                                    '●更新対象のフィールドが存在すれば、更新
                                    Dim selString As String = "name='" & strMaskTgtTblSetClnm & "'"
                                    Dim dataSelect() As DataRow = tblMasking.Select(selString)

                                    If dataSelect.Length > 0 Then
                                        '該当フィールドが存在する

                                        If Not String.IsNullOrEmpty(setStr) Then
                                            setStr = setStr & ","
                                        End If

                                        ' Builds e.g. REASON='x',BIKOU='y' by joining the kept
                                        ' items with ','; a missing column is dropped and only
                                        ' raises a warning.
                                        setStr = setStr & strMaskTgtTblSetClnm & "=" & strMaskTgtTblSetVal

                                    Else
                                        '該当フィールドが存在しない

                                        blnWarning = True

                                        Dim errMsg As String = "【警告】個人情報削除：対象テーブル[" & strMaskTgtTbl & _
                                            "]に個人情報の削除対象フィールド[" & strMaskTgtTblSetClnm & "]が存在しませんでした。" & _
                                            "データベースファイルが古い可能性があります。"

                                        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & errMsg, Nothing)

                                        If blnOutLog Then
                                            WriteMaskLog(LOG_FILE, errMsg)
                                        End If
                                    End If


                                Next

                                ' An empty SET means none of the configured columns exist; it is
                                ' logged as success, although each missing column has already set
                                ' the warning flag.
                                If Not String.IsNullOrEmpty(setStr) Then

                                    '対象件数カウント
                                    Dim prmDataCount As Integer = getMaskingTrgDataCount(dbAcr, strMaskTgtTbl, strMaskTgtTblWhere)

                                    ' A count of 0 skips the UPDATE and logs success with no
                                    ' target data.
                                    If prmDataCount > 0 Then

                                        If prmDataCount > UPDATE_BUNKATSU_SU Then

                                            Dim ROWID_MIN As Integer = -1
                                            Dim ROWID_MAX As Integer = -1
                                            ' Rowid bounds are read with the same WHERE; both must
                                            ' be positive and ordered, otherwise the table is
                                            ' marked NG without any update.
                                            If getRowid(dbAcr, ROWID_MAX, ROWID_MIN, strMaskTgtTbl, strMaskTgtTblWhere) AndAlso ROWID_MAX > 0 And ROWID_MIN > 0 And ROWID_MAX >= ROWID_MIN Then
                                                '一応0件じゃない

                                                Dim MaskCountTotal As Integer = 0 'ログ用

                                                '分割回数算出
                                                Dim KaisuTotal As Integer = getBunkatsuKaisu(ROWID_MAX, ROWID_MIN)

                                                ' getBunkatsuKaisu returns -1 on error; MIN 1 and
                                                ' MAX 25000 give 3 windows of width 10000.
                                                If KaisuTotal > 0 Then

                                                    For kaisu As Integer = 1 To KaisuTotal
                                                        ' Window kaisu runs from MIN + 10000*(kaisu-1)
                                                        ' through 9999 further, capped at MAX.
                                                        Dim strMaskTgtBunkatsuTblWhere As String = getBunkatsuWhereStr(ROWID_MAX, ROWID_MIN, kaisu)
                                                        If Not String.IsNullOrEmpty(strMaskTgtBunkatsuTblWhere) Then
                                                            If Not String.IsNullOrEmpty(strMaskTgtTblWhere) Then
                                                                ' The entry's WHERE is ANDed with the window, e.g.
                                                                ' APPLY_KUBUN='05' AND (rowid >= 1 AND rowid <=
                                                                ' 10000), so the filter still applies inside each
                                                                ' window.
                                                                strMaskTgtBunkatsuTblWhere = strMaskTgtTblWhere & " AND " & strMaskTgtBunkatsuTblWhere
                                                            End If

                                                            '対象件数更新
                                                            Dim MaskCount As Integer = maskingTable(dbAcr, strMaskTgtTbl, setStr, strMaskTgtBunkatsuTblWhere)
                                                            ' A window may update fewer than 10000 rows, since
                                                            ' rowids in it can be missing or fail the WHERE; the
                                                            ' running total is logged against prmDataCount.
                                                            MaskCountTotal = MaskCountTotal + MaskCount

                                                            If MaskCount > -1 Then
                                                                LogMsg = "【成功】個人情報削除：対象テーブル：" & strMaskTgtTbl & "：" & _
                                                                          "成功（" & MaskCount.ToString() & "件（累計：" & MaskCountTotal.ToString() & "件）/" & prmDataCount.ToString() & "件）[" & kaisu.ToString() & "/" & KaisuTotal.ToString() & "]"

                                                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                                If blnOutLog Then
                                                                    WriteMaskLog(LOG_FILE, LogMsg)
                                                                End If

                                                            Else
                                                                ' One failed window marks the whole run NG, but the
                                                                ' remaining windows are still attempted.
                                                                blnNgWariar = True
                                                                LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除に失敗しました。"

                                                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                                If blnOutLog Then
                                                                    WriteMaskLog(LOG_FILE, LogMsg)
                                                                End If
                                                            End If
                                                        Else
                                                            ' An empty string from getBunkatsuWhereStr signals
                                                            ' an error there; that window is skipped and the run
                                                            ' marked NG.
                                                            blnNgWariar = True
                                                            LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除に失敗しました。"

                                                            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                            If blnOutLog Then
                                                                WriteMaskLog(LOG_FILE, LogMsg)
                                                            End If
                                                        End If

                                                    Next kaisu
                                                Else
                                                    blnNgWariar = True
                                                    LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除に失敗しました。"

                                                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                    If blnOutLog Then
                                                        WriteMaskLog(LOG_FILE, LogMsg)
                                                    End If
                                                End If

                                            Else
                                                ' Reached when getRowid fails or its bounds fail the
                                                ' checks above.
                                                blnNgWariar = True
                                                LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除に失敗しました。"

                                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                If blnOutLog Then
                                                    WriteMaskLog(LOG_FILE, LogMsg)
                                                End If
                                            End If
                                        Else
                                            '対象件数更新
                                            Dim MaskCount As Integer = maskingTable(dbAcr, strMaskTgtTbl, setStr, strMaskTgtTblWhere)

                                            ' maskingTable returns -1 only when an exception
                                            ' occurs, so 0 updated rows still counts as success.
                                            If MaskCount > -1 Then
                                                LogMsg = "【成功】個人情報削除：対象テーブル：" & strMaskTgtTbl & "：成功（" & MaskCount.ToString() & "件/" & prmDataCount.ToString() & "件）"
                                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                If blnOutLog Then
                                                    WriteMaskLog(LOG_FILE, LogMsg)
                                                End If
                                            Else
                                                blnNgWariar = True
                                                LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除に失敗しました。"

                                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                                If blnOutLog Then
                                                    WriteMaskLog(LOG_FILE, LogMsg)
                                                End If
                                            End If
                                        End If

                                    Else
                                        '対象データなし
                                        LogMsg = "【成功】個人情報削除：対象テーブル：" & strMaskTgtTbl & "：成功（対象データなし）"
                                        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                        If blnOutLog Then
                                            WriteMaskLog(LOG_FILE, LogMsg)
                                        End If
                                    End If
                                Else
                                    '更新対象のフィールドが一つも存在しなかった場合
                                    LogMsg = "【成功】個人情報削除：対象テーブル：" & strMaskTgtTbl & "：成功（個人情報の削除対象フィールドなし）"
                                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                    If blnOutLog Then
                                        WriteMaskLog(LOG_FILE, LogMsg)
                                    End If
                                End If
                            Else

                                '対象テーブル定義が存在しない場合
                                blnWarning = True
                                LogMsg = "【警告】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]が存在しませんでした。データベースファイルが古い可能性があります。（テーブル定義未存在）"

                                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                                If blnOutLog Then
                                    WriteMaskLog(LOG_FILE, LogMsg)
                                End If
                            End If
                        Else

                            '対象テーブル存在しない場合
                            blnWarning = True
                            ' A table absent from an older file is a warning, not a failure, so
                            ' older databases still get whatever tables they have masked.
                            LogMsg = "【警告】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]が存在しませんでした。データベースファイルが古い可能性があります。"

                            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                            If blnOutLog Then
                                WriteMaskLog(LOG_FILE, LogMsg)
                            End If
                        End If

                    Catch ex As Exception
                        ' Any exception from this table lands here, including a count query error
                        ' rethrown by getMaskingTrgDataCount.
                        blnNgWariar = True ' ★ただし、個々のマスキング失敗で処理は続行

                        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & ex.Message.ToString(), ex)

                        LogMsg = "【失敗】個人情報削除：対象テーブル[" & strMaskTgtTbl & "]の個人情報削除中に予期せぬエラーが発生しました。" & _
                                 "（" & ex.Message.ToString() & "）"
                        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbMask]" & LogMsg, Nothing)

                        If blnOutLog Then
                            WriteMaskLog(LOG_FILE, LogMsg)
                        End If
                    End Try

                Next

                ' Closed explicitly before the result is chosen; Using still calls Dispose on
                ' leaving the block.
                dbAcr.Close()

                'マスキング処理結果応答
                If blnNgWariar Then
                    ' NG wins over a warning: one failed table makes the whole file NG even if the
                    ' others succeeded.
                    Return DB_MASK_NG
                ElseIf blnWarning Then
                    Return DB_MASK_WARNING
                Else
                    Return DB_MASK_OK
                End If

            End Using

        Catch ex As Exception

            ' Exceptions outside the per-table handler, such as from setMaskInfo or the
            ' clsDBCommon constructor, reach the caller.
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' データベース接続（オープン）
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function dbOpen(ByVal dbAcr As clsDBCommon, ByVal DB As String) As Boolean

        ' Any exception from Open is logged and reported as False, which dbMask turns into
        ' DB_MASK_NG.
        Dim dbRet As Boolean = False

        Try

            dbAcr.Open(DB)
            dbRet = True

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][dbOpen]" & ex.Message.ToString(), ex)

        End Try

        Return dbRet

    End Function

    ''' <summary>
    ''' テーブル存在確認（「sqlite_master」に対象テーブルが存在することをもって判定）
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function chkTableExists(ByVal dbAcr As clsDBCommon, Optional ByVal TBL_NM As String = "") As Boolean

        ' Counts rows in SQLITE_MASTER with TYPE 'table', filtered by name when TBL_NM is given; a
        ' query error gives False, the same as not found.
        Dim resultFlg As Boolean = False

        Try

            Dim tmpTbl As New DataTable
            dbAcr.Fill(CreateSQL_TableExists(TBL_NM), tmpTbl)

            ' True only when a result row exists and its COUNT is above zero.
            If tmpTbl.Rows.Count > 0 AndAlso tmpTbl.Rows(0).Item("COUNT") > 0 Then
                resultFlg = True
            End If

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][chkTableExists]" & ex.Message.ToString(), ex)

        End Try

        Return resultFlg

    End Function

    ''' <summary>
    ''' 対象フィールドデータ件数取得
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getMaskingTrgDataCount(ByVal dbAcr As clsDBCommon, _
                                                  ByVal TBL_NM As String, _
                                                  Optional ByVal WHERE_STR As String = "") As Integer

        ' Returns 0 when the count row is absent or zero; unlike the other query helpers, it
        ' rethrows errors and leaves them to the caller.
        Dim intDataCount As Integer = 0

        Try

            Dim tmpTbl As New DataTable
            dbAcr.Fill(CreateSQL_SelectCountTrgData(TBL_NM, WHERE_STR), tmpTbl)

            If tmpTbl.Rows.Count > 0 AndAlso tmpTbl.Rows(0).Item("COUNT") > 0 Then
                intDataCount = CInt(tmpTbl.Rows(0).Item("COUNT"))
            End If

            Return intDataCount

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' テーブル更新処理（一般処理）（処理成功の場合：更新件数／処理失敗（エラー検知の場合）：-1）
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function maskingTable(ByVal dbAcr As clsDBCommon, _
                                        ByVal TBL_NM As String, _
                                        ByVal SET_STR As String, _
                                        Optional ByVal WHERE_STR As String = "") As Integer

        ' デフォルト値は「処理失敗」
        Dim rowsAffected As Integer = -1

        ' On success the result is whatever dbAcr.Execute returns for the UPDATE; an exception
        ' leaves the initial -1.
        Try

            ' 正常に実行された場合は、更新件数をセット
            rowsAffected = dbAcr.Execute(CreateSQL_maskingTable(TBL_NM, SET_STR, WHERE_STR))

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][maskingTable]" & ex.Message.ToString(), ex)

        End Try

        Return rowsAffected

    End Function

    ''' <summary>
    ''' 対象テーブルのRowidの最大値、最小値を取得する
    ''' </summary>
    ''' <param name="dbAcr"></param>
    ''' <param name="ROWID_MAX"></param>
    ''' <param name="ROWID_MIN"></param>
    ''' <param name="TBL_NM"></param>
    ''' <param name="WHERE_STR"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getRowid(ByVal dbAcr As clsDBCommon, _
                                    ByRef ROWID_MAX As Integer, _
                                    ByRef ROWID_MIN As Integer, _
                                    ByVal TBL_NM As String, _
                                    Optional ByVal WHERE_STR As String = "") As Boolean

        ' ROWID_MAX and ROWID_MIN are ByRef outputs, written only when the query returns a row.
        Dim resultFlg As Boolean = False

        Try

            Dim tmpTbl As New DataTable
            dbAcr.Fill(CreateSQL_SelectRowid(TBL_NM, WHERE_STR), tmpTbl)

            If tmpTbl.Rows.Count > 0 Then

                ' Without GROUP BY, MIN and MAX over an empty selection come back as NULL. CInt
                ' then throws, the catch logs it, and False is returned.
                ROWID_MIN = CInt(tmpTbl.Rows(0).Item("ROWID_MIN"))
                ROWID_MAX = CInt(tmpTbl.Rows(0).Item("ROWID_MAX"))

                resultFlg = True

            End If

        Catch ex As Exception

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][getRowid]" & ex.Message.ToString(), ex)

        End Try

        Return resultFlg

    End Function

    ''' <summary>
    ''' マスキング処理時にテーブル更新を10,000件ずつ分割更新する場合の分割回数を取得する
    ''' </summary>
    ''' <param name="ROWID_MAX"></param>
    ''' <param name="ROWID_MIN"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getBunkatsuKaisu(ByVal ROWID_MAX As Integer, _
                                            ByVal ROWID_MIN As Integer) As Integer

        ' -1 remains the result if the calculation throws.
        Dim intKaisuTotal As Integer = -1

        Try

            ' Counts windows over the rowid span, not over matching rows: MAX 25000 and MIN 1 give
            ' 25000/10000 = 2.5, rounded up to 3, so gaps in rowids still cost windows.
            intKaisuTotal = CInt(Math.Ceiling((ROWID_MAX - ROWID_MIN + 1) / UPDATE_BUNKATSU_SU))

        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][getBunkatsuKaisu]" & ex.Message.ToString(), ex)
        End Try

        Return intKaisuTotal

    End Function

    ''' <summary>
    ''' 分割Where文字列取得
    ''' </summary>
    ''' <param name="ROWID_MAX"></param>
    ''' <param name="ROWID_MIN"></param>
    ''' <param name="COUNT_SU"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getBunkatsuWhereStr(ByVal ROWID_MAX As Integer, _
                                               ByVal ROWID_MIN As Integer, _
                                               ByVal COUNT_SU As Integer) As String

        Dim strRet As String = String.Empty

        Try

            Dim WhereSidou As Integer = 0
            Dim WhereEidou As Integer = 0

            ' Start of the 1-based COUNT_SU-th window; with MIN 1, window 3 starts at 1 + 10000*2
            ' = 20001.
            WhereSidou = ROWID_MIN + (UPDATE_BUNKATSU_SU * (COUNT_SU - 1))
            ' The end lies 9999 past the start, making each window UPDATE_BUNKATSU_SU rowids wide,
            ' and the last one is clipped to ROWID_MAX, e.g. 20001..25000.
            WhereEidou = WhereSidou + 9999
            If WhereEidou > ROWID_MAX Then
                WhereEidou = ROWID_MAX
            End If

            ' Both ends are inclusive, so consecutive windows neither overlap nor leave gaps.
            strRet = "(rowid >= " & WhereSidou.ToString() & " AND rowid <= " & WhereEidou & ")"

        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsDBMaskCommon][getBunkatsuWhereStr]" & ex.Message.ToString(), ex)
        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' DBファイル名から都道府県コード取得
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getTdfkIdFromDbFileName(ByVal FILE_NM As String) As String

        Try

            ' Characters 1-3 of the nine-digit name; this expects the bare file name, since a
            ' leading folder path would shift every position.
            Return Mid(FILE_NM, 1, 3)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' DBファイル名から学校種類コード取得
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getSchoolSyuFromDbFileName(ByVal FILE_NM As String) As String

        Try

            ' Characters 4-5, directly after the three-character prefix.
            Return Mid(FILE_NM, 4, 2)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' DBファイル名から学校コード取得
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function getSchoolIdFromDbFileName(ByVal FILE_NM As String) As String

        Try

            ' Characters 6-9, the last four of the nine digits; 123456789.db gives 6789.
            Return Mid(FILE_NM, 6, 4)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' フォルダ変換機能（DB格納場所が相対指定の場合、基準となる場所を除去して返却）
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function ConvFolder(ByVal FOLDER_NM As String) As String

        Dim strRet As String = FOLDER_NM

        Try

            ' The path changes only when _intConfDbFoldeKbn is 1; then every occurrence of the
            ' folder two levels above _strConfDbFolder is removed, not just a leading one.
            If clsDefine._intConfDbFoldeKbn = 1 Then
                '相対指定のため、マスキング用の基準フォルダからの相対場所に変換
                strRet = Replace(strRet, System.IO.Directory.GetParent(clsDefine._strConfDbFolder).Parent.FullName, String.Empty)

                '先頭に「\」は不要なため除去
                If Left(strRet, 1) = System.IO.Path.DirectorySeparatorChar.ToString Then
                    ' Drops the separator left at the front after the removal, so base\sub\db
                    ' comes back as sub\db rather than \sub\db.
                    strRet = Mid(strRet, 2)
                End If

            End If


        Catch ex As Exception

            Throw ex

        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' フォルダ変換機能（DB格納場所が相対指定の場合、基準となる場所 + 引数の値を付加）
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function DeConvFolder(ByVal FOLDER_NM As String) As String

        Dim strRet As String = FOLDER_NM

        Try

            ' Reverses ConvFolder by joining the same base, two levels above _strConfDbFolder, in
            ' front of FOLDER_NM; Path.Combine returns FOLDER_NM unchanged if it is already
            ' rooted.
            If clsDefine._intConfDbFoldeKbn = 1 Then
                '相対指定のため、相対を絶対にする
                strRet = System.IO.Path.Combine(System.IO.Directory.GetParent(clsDefine._strConfDbFolder).Parent.FullName, strRet)
            End If

        Catch ex As Exception

            Throw ex

        End Try

        Return strRet

    End Function
#End Region

#Region "SQL作成処理"
    ''' <summary>
    ''' A-1-1 テーブル存在確認取得用SELECT文作成処理
    ''' </summary>
    ''' <remarks> </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function CreateSQL_TableExists(Optional ByVal TBL_NM As String = "") As String
        Dim sb As StringBuilder

        Try
            ' TBL_NM is placed inside single quotes as given; the optional name filter lets the
            ' same query serve both the any-table check and the single-table check.
            sb = New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("  COUNT(*) AS COUNT ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  SQLITE_MASTER ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  TYPE = 'table' ")
            If Not String.IsNullOrEmpty(TBL_NM) Then
                sb.AppendLine("  AND name = '" & TBL_NM & "' ")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' A-1-2 テーブル定義情報取得用SELECT文作成処理
    ''' </summary>
    ''' <remarks> </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function CreateSQL_TableInfo(ByVal TBL_NM As String) As String
        Dim sb As StringBuilder

        Try
            sb = New StringBuilder
            sb.AppendLine(" PRAGMA table_info ('" & TBL_NM & "') ")

        Catch ex As Exception
            Throw ex
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' A-2 マスキング対象件数取得用SELECT文作成処理
    ''' </summary>
    ''' <remarks> </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function CreateSQL_SelectCountTrgData(ByVal TBL_NM As String, Optional ByVal WHERE_STR As String = "") As String
        Dim sb As StringBuilder

        Try
            ' Table name and WHERE text are inserted as given; without WHERE_STR every row is
            ' counted.
            sb = New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("  COUNT(*) AS COUNT ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  " & TBL_NM & " ")

            If Not String.IsNullOrEmpty(WHERE_STR) Then
                sb.AppendLine("WHERE ")
                sb.AppendLine("  " & WHERE_STR & " ")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' A-3 各テーブルマスキング処理用UPDATE分作成処理
    ''' </summary>
    ''' <remarks> </remarks>
    ''' <history>
    ''' </history>
    Public Shared Function CreateSQL_maskingTable(ByVal TBL_NM As String, ByVal SET_STR As String, Optional ByVal WHERE_STR As String = "") As String
        Dim sb As StringBuilder

        Try
            ' SET_STR is the comma-joined column=value list from dbMask; without WHERE_STR every
            ' row of the table is updated.
            sb = New StringBuilder
            sb.AppendLine("UPDATE ")
            sb.AppendLine("  " & TBL_NM & " ")
            sb.AppendLine("SET ")
            sb.AppendLine("  " & SET_STR & " ")
            If Not String.IsNullOrEmpty(WHERE_STR) Then
                sb.AppendLine("WHERE ")
                sb.AppendLine("  " & WHERE_STR & " ")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' B-1 対象テーブルの最大・最小のROWIDを取得するためのSELECT分作成処理
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function CreateSQL_SelectRowid(ByVal TBL_NM As String, Optional ByVal WHERE_STR As String = "") As String
        Dim sb As StringBuilder

        Try
            ' Returns MIN and MAX of ROWID in one row under the names getRowid reads, ROWID_MIN
            ' and ROWID_MAX; the table needs a rowid, as ordinary SQLite tables have.
            sb = New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("  MIN(ROWID) AS ROWID_MIN ")
            sb.AppendLine("  ,MAX(ROWID) AS ROWID_MAX ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  " & TBL_NM & " ")

            If Not String.IsNullOrEmpty(WHERE_STR) Then
                sb.AppendLine("WHERE ")
                sb.AppendLine("  " & WHERE_STR & " ")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return sb.ToString
    End Function
#End Region

End Class
