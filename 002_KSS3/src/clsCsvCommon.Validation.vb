Imports System.IO
Imports System.Text

''' <summary>
''' CSVコモン（出力・ファイル操作・項目チェック・シリアルNoチェック）
''' </summary>
''' <remarks>
''' 書き出すファイルは InputCSV が読む形と同じにする：Shift-JIS（コードページ932）、タブ区切り、
''' 引用符なし、改行 CrLf。項目内の改行は文字列 "CrLf" に置き換える（InputCSV 11・12・14・18 が戻す）。
''' </remarks>
Partial Public Class clsCsvCommon

#Region "定数・変数"

    ''' <summary>メッセージのセクション名</summary>
    Private Const C_MSG_SECTION As String = "clsCsvCommon"

    ''' <summary>CSVのコードページ（Shift-JIS）</summary>
    Private Const C_CSV_CODE_PAGE As Integer = 932

    ''' <summary>項目内の改行を置き換える文字列（InputCSV が改行へ戻す）</summary>
    Private Const C_CSV_CRLF_STR As String = "CrLf"

    ''' <summary>区分項目の項目名（値は getCsvChkFmt の行タイプ0 に含まれること）</summary>
    Private Const C_CHK_KBN_NAME As String = "区分"

    ''' <summary>
    ''' 項目内容（必須・データ型・サイズ）をチェックするか。setChkSettei が system.ini の CsvInputChk から設定する。
    ''' </summary>
    Private Shared _blnChkCsvData As Boolean = True

    ''' <summary>
    ''' CSVファイル種別（InputCSV の iType）
    ''' </summary>
    Public Enum enmCsvType As Integer
        ''' <summary>
        ''' The member takes its number from enCsvType.eJissekiHoukoku, so a value of this enum and
        ''' that member of enCsvType always hold the same integer when converted between the two
        ''' types.
        ''' </summary>
        Csv_Jisseki = enCsvType.eJissekiHoukoku    '実績報告
    End Enum

#End Region

#Region "CSV出力"

    ''' <summary>
    ''' CSV出力
    ''' </summary>
    ''' <param name="strFileName">出力ファイルのフルパス</param>
    ''' <param name="alData">出力データ（1要素が1行、各行は値の配列）</param>
    ''' <param name="blnAppend">True:追記 False:上書き</param>
    ''' <param name="blnCrLfToStr">True:項目内の改行を文字列"CrLf"に置き換える</param>
    Public Shared Sub OutputCSV(ByVal strFileName As String, ByVal alData As ArrayList, _
                                ByVal blnAppend As Boolean, ByVal blnCrLfToStr As Boolean)
        ' Starts as Nothing so the Finally block can tell whether the writer was ever opened; if
        ' the constructor throws, there is nothing to close.
        Dim sw As StreamWriter = Nothing
        ' One builder serves every row and is emptied at the start of each row, so no separator or
        ' text carries over from the previous line.
        Dim sbLine As New StringBuilder
        Dim strValue As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]OutputCSV：開始", Nothing)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[clsCsvCommon]CSV出力ファイルパス：" & strFileName, Nothing)

            ' The append flag decides whether existing rows are kept (True) or the file is
            ' truncated (False); in both cases a missing file is created. The code page constant
            ' gives the Shift-JIS encoding used for every written row.
            sw = New StreamWriter(strFileName, blnAppend, Encoding.GetEncoding(C_CSV_CODE_PAGE))
            ' Set explicitly so each WriteLine ends a row with CR LF, matching the line ending the
            ' reading side splits on.
            sw.NewLine = vbCrLf

            ' Each element of the list becomes exactly one output line, whatever its shape.
            For Each objRow As Object In alData
                ' Setting Length to 0 clears the text but keeps the buffer's capacity for the next
                ' row.
                sbLine.Length = 0

                ' String implements IEnumerable of Char, so it is excluded here; without that test
                ' a string row such as "ab" would be written as "a", a tab, then "b".
                If TypeOf objRow Is IEnumerable AndAlso Not TypeOf objRow Is String Then
                    ' A tab goes before every field except the first, so a row of three values
                    ' gives two tabs. Example: {1, Nothing, "x"} becomes "1", tab, tab, "x", and
                    ' an empty array writes an empty line.
                    Dim blnFirst As Boolean = True
                    For Each objValue As Object In CType(objRow, IEnumerable)
                        If Not blnFirst Then sbLine.Append(ControlChars.Tab)
                        blnFirst = False

                        ' Every field passes through funcCsvValue, so null handling and line-break
                        ' replacement are the same for array rows and single-value rows.
                        strValue = funcCsvValue(objValue, blnCrLfToStr)
                        sbLine.Append(strValue)
                    Next
                Else
                    ' 配列でない要素は1項目の行
                    sbLine.Append(funcCsvValue(objRow, blnCrLfToStr))
                End If

                ' The row is written only after all its fields are joined, so a failing conversion
                ' leaves no partial line for that row.
                sw.WriteLine(sbLine.ToString)
            Next

        Catch ex As Exception
            Throw ex
        Finally
            ' Close runs whether or not writing failed; it flushes buffered rows and releases the
            ' file, so rows written before an exception stay in the file.
            If sw IsNot Nothing Then sw.Close()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]OutputCSV：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' CSV出力用の値を文字列にする（Nothing・DBNull は空文字）
    ''' </summary>
    Private Shared Function funcCsvValue(ByVal objValue As Object, ByVal blnCrLfToStr As Boolean) As String
        ' Nothing and DBNull both become an empty field, so blank grid cells and null DataRow
        ' values produce nothing between the tabs.
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""

        ' ToString formats dates and numbers with the current culture, so the text of a Date value
        ' depends on the machine's regional settings.
        Dim strValue As String = objValue.ToString
        If blnCrLfToStr Then
            ' CR LF is replaced before lone CR and lone LF so a Windows line break becomes one
            ' "CrLf" rather than two. Example: "a" CR LF "b" gives "aCrLfb". Only line breaks are
            ' replaced; a tab inside a value is written unchanged and reads back as a field
            ' boundary.
            strValue = strValue.Replace(vbCrLf, C_CSV_CRLF_STR).Replace(vbCr, C_CSV_CRLF_STR).Replace(vbLf, C_CSV_CRLF_STR)
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' データグリッドビューの内容をCSV出力
    ''' </summary>
    ''' <param name="strFileName">出力ファイルのフルパス</param>
    ''' <param name="dgv">出力するデータグリッドビュー</param>
    ''' <param name="blnHeader">True:見出し行を出力する</param>
    ''' <param name="blnVisibleOnly">True:表示中の列だけを出力する</param>
    Public Shared Sub OutputCsvFromDataGridView(ByVal strFileName As String, ByVal dgv As DataGridView, _
                                                ByVal blnHeader As Boolean, _
                                                Optional ByVal blnVisibleOnly As Boolean = False)
        ' Collects one object array per grid row, with an optional header array first, in the
        ' shape OutputCSV expects.
        Dim alData As New ArrayList

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]OutputCsvFromDataGridView：開始", Nothing)

            ' Builds the whole row list before the file is opened, so a failure while reading the
            ' grid leaves any existing file untouched.
            setCsvDataFromDataGridView(dgv, alData, blnHeader, blnVisibleOnly)
            ' Always overwrites (append False) and always replaces line breaks inside cells, so a
            ' multi-line cell stays on one CSV row.
            OutputCSV(strFileName, alData, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]OutputCsvFromDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドビューの内容をCSV出力データに追加
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <param name="alData">CSV出力データ（末尾に追加する）</param>
    ''' <param name="blnHeader">True:見出し行を追加する</param>
    ''' <param name="blnVisibleOnly">True:表示中の列だけを追加する</param>
    Public Shared Sub setCsvDataFromDataGridView(ByVal dgv As DataGridView, ByVal alData As ArrayList, _
                                                 ByVal blnHeader As Boolean, ByVal blnVisibleOnly As Boolean)
        ' One list is reused for every row; ToArray copies its contents, so clearing it for the
        ' next row does not change arrays already added to alData.
        Dim alRow As New ArrayList

        Try
            '見出し行
            If blnHeader Then
                ' Columns are taken in the Columns collection order, which is the column Index
                ' order and not the on-screen DisplayIndex order after the user moves columns.
                For Each col As DataGridViewColumn In dgv.Columns
                    ' The header and the data rows use the same visibility test, so header texts
                    ' and cell values stay aligned column by column.
                    If Not blnVisibleOnly OrElse col.Visible Then
                        alRow.Add(col.HeaderText)
                    End If
                Next
                alData.Add(alRow.ToArray)
            End If

            'データ行
            For Each dgvRow As DataGridViewRow In dgv.Rows
                ' Skips the blank input row the grid shows when users may add rows, so it never
                ' becomes an empty CSV line.
                If dgvRow.IsNewRow Then Continue For

                alRow.Clear()
                For Each col As DataGridViewColumn In dgv.Columns
                    If Not blnVisibleOnly OrElse col.Visible Then
                        ' The raw cell Value is taken, not its formatted display text, so grid
                        ' display formats are not applied; conversion to text happens later in
                        ' funcCsvValue.
                        alRow.Add(dgvRow.Cells(col.Index).Value)
                    End If
                Next
                ' Appends after any rows the caller already put in alData, so several grids can be
                ' gathered into one list before writing.
                alData.Add(alRow.ToArray)
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' CSVヘッダー情報（ヘッダーレコード・設置者レコード・学校レコード）の作成
    ''' </summary>
    ''' <param name="strCsvFileName">CSVファイル名（funcMakeCSVFileName で作った名前）</param>
    ''' <param name="objDate">申請日・通知日・報告日（Date または日付文字列）</param>
    ''' <param name="intNendo">処理年度</param>
    ''' <param name="intSerialNo">申請回数（学校シリアルNo）</param>
    ''' <param name="intModifyNo">修正回数</param>
    ''' <returns>3行分のCSV出力データ</returns>
    Public Shared Function getCsvHeaderInfoArray(ByVal strCsvFileName As String, ByVal objDate As Object, _
                                                 ByVal intNendo As Integer, ByVal intSerialNo As Integer, _
                                                 ByVal intModifyNo As Integer) As ArrayList
        Dim alData As New ArrayList
        Dim alField As New ArrayList
        Dim strDate As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]getCsvHeaderInfoArray：開始", Nothing)

            '１件目：ヘッダーレコード
            If TypeOf objDate Is Date OrElse IsDate(objDate) Then
                strDate = Format(CDate(objDate), "yyyy/MM/dd")
            Else
                strDate = CStr(objDate)
            End If
            ' Field order of the first record: file name, date, processing year, serial number,
            ' modify count; the integers become text only when the rows are written.
            alField.Add(strCsvFileName)
            alField.Add(strDate)
            alField.Add(intNendo)
            alField.Add(intSerialNo)
            alField.Add(intModifyNo)
            ' ToArray copies the fields, so clearing alField for the next record leaves this
            ' record intact.
            alData.Add(alField.ToArray)

            '学校マスタ・設置者マスタから取得
            Dim drSchool() As DataRow = clsDefine._dtSchoolMaster.Select( _
                    "TDFK_ID = '" & funcFilterValue(clsDefine._strTDFKCode) & "' AND " & _
                    "SCHOOL_SYU = '" & funcFilterValue(clsDefine._strSchoolShu) & "' AND " & _
                    "SCHOOL_ID = '" & funcFilterValue(clsDefine._strSchoolCode) & "' AND " & _
                    "COURSE = '" & funcFilterValue(clsDefine._strSchoolCource) & "'")
            ' The installer lookup uses keys read from the first school row, so the school master
            ' must contain the current school; when it does not, drSchool(0) throws and no rows
            ' are returned. Only the first matching row of each master is used.
            Dim drSettisya() As DataRow = clsDefine._dtSettishaMaster.Select( _
                    "TDFK_ID = '" & funcFilterValue(clsDefine._strTDFKCode) & "' AND " & _
                    "SETTISYA_KBN = '" & funcFilterValue(drSchool(0).Item("SETTISYA_KBN").ToString) & "' AND " & _
                    "SETTISYA_ID = '" & funcFilterValue(drSchool(0).Item("SETTISYA_ID").ToString) & "'")

            '２件目：設置者レコード
            alField.Clear()
            ' The second record has eleven fields in this fixed order; ToString turns a null
            ' master cell into an empty field rather than failing.
            alField.Add("0")
            alField.Add(drSettisya(0).Item("TDFK_ID").ToString)
            alField.Add(drSettisya(0).Item("SETTISYA_KBN").ToString)
            alField.Add(drSettisya(0).Item("SETTISYA_ID").ToString)
            alField.Add(drSettisya(0).Item("SETTISYA_NAME").ToString)
            alField.Add(drSettisya(0).Item("DAIHYO_YAKU").ToString)
            alField.Add(drSettisya(0).Item("DAIHYO_NAME").ToString)
            alField.Add(drSettisya(0).Item("POST_NUMBER").ToString)
            alField.Add(drSettisya(0).Item("ADDRESS1").ToString)
            alField.Add(drSettisya(0).Item("ADDRESS2").ToString)
            alField.Add(drSettisya(0).Item("ADDRESS3").ToString)
            alData.Add(alField.ToArray)

            '３件目：学校レコード
            alField.Clear()
            ' The third record has sixteen fields in this fixed order, again starting with a
            ' literal "0" ahead of the master columns.
            alField.Add("0")
            alField.Add(drSchool(0).Item("TDFK_ID").ToString)
            alField.Add(drSchool(0).Item("SCHOOL_SYU").ToString)
            alField.Add(drSchool(0).Item("SCHOOL_ID").ToString)
            alField.Add(drSchool(0).Item("COURSE").ToString)
            alField.Add(drSchool(0).Item("SCHOOL_NAME").ToString)
            alField.Add(drSchool(0).Item("SETTISYA_KBN").ToString)
            alField.Add(drSchool(0).Item("SETTISYA_ID").ToString)
            alField.Add(drSchool(0).Item("YAKUSYOKU").ToString)
            alField.Add(drSchool(0).Item("DAIHYOSYA").ToString)
            alField.Add(drSchool(0).Item("ADDRESS1").ToString)
            alField.Add(drSchool(0).Item("ADDRESS2").ToString)
            alField.Add(drSchool(0).Item("ADDRESS3").ToString)
            alField.Add(drSchool(0).Item("MONTH_FEES").ToString)
            alField.Add(drSchool(0).Item("UNIT_FEES").ToString)
            alField.Add(drSchool(0).Item("SCHOOL_INJI").ToString)
            alData.Add(alField.ToArray)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]getCsvHeaderInfoArray：終了", Nothing)
        End Try

        ' The result always holds three object arrays in the order header, installer, school, each
        ' a row OutputCSV can write directly.
        Return alData
    End Function

    ''' <summary>
    ''' DataTable.Select の条件値（単引用符を重ねる）
    ''' </summary>
    Private Shared Function funcFilterValue(ByVal strValue As String) As String
        ' Appending "" turns Nothing into an empty string, and each single quote is doubled so a
        ' value such as "a'b" becomes "a''b" and stays inside the quoted literal of the Select
        ' filter.
        Return (strValue & "").Replace("'", "''")
    End Function

#End Region

#Region "ファイル操作"

    ''' <summary>
    ''' CSVファイル名（拡張子・帳票種別なし）の作成
    ''' </summary>
    ''' <param name="strFileName">作成したファイル名を返す</param>
    ''' <remarks>
    ''' 都道府県コード(3)・学校種(2)・学校コード(4)・課程(2)・処理年度(4) の15桁に作成日時 yyyyMMddHHmmss(14) を付けた29桁。
    ''' 先頭15桁は学校と年度を表すので、呼出し元は Substring(0, 15) &amp; "*_A-10.csv" のように同じ学校・年度のファイルを探す。
    ''' </remarks>
    Public Shared Sub funcMakeCSVFileName(ByRef strFileName As String)
        Try
            ' PadLeft only adds leading zeros to shorter values and never shortens longer ones, so
            ' the fixed widths hold only when each code fits. Example: a prefecture code "1"
            ' becomes "001", and Nothing becomes "000". The timestamp has second precision, so
            ' names made in the same second are equal.
            strFileName = (clsDefine._strTDFKCode & "").PadLeft(3, "0"c) _
                        & (clsDefine._strSchoolShu & "").PadLeft(2, "0"c) _
                        & (clsDefine._strSchoolCode & "").PadLeft(4, "0"c) _
                        & (clsDefine._strSchoolCource & "").PadLeft(2, "0"c) _
                        & clsDefine._intShoriNendo.ToString.PadLeft(4, "0"c) _
                        & DateTime.Now.ToString("yyyyMMddHHmmss")

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[clsCsvCommon]CSVファイル名：" & strFileName, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 処理区分・単位制フラグに対応するCSVファイル名の末尾（帳票種別と拡張子）の取得
    ''' </summary>
    ''' <param name="strSyoriKbn">処理区分（T_STATE_MANAGE.SYORI_KBN）</param>
    ''' <param name="strCreditFlag">単位制フラグ（"1":単位制）</param>
    ''' <returns>例："_B-11.csv"。対応がない処理区分は空文字</returns>
    Public Shared Function getCsvFileName(ByVal strSyoriKbn As String, ByVal strCreditFlag As String) As String
        Dim strRet As String = ""

        Try
            ' Trimming and appending "" let Nothing and space-padded codes match; " 01 " matches
            ' "01", while "1" matches nothing and yields an empty string.
            Select Case Trim(strSyoriKbn & "")
                Case "01"   '資格認定申請
                    ' Only code "01" looks at the credit flag: a trimmed value of "1" selects the
                    ' "-2" variant, and any other value, including empty or Nothing, selects the
                    ' plain one.
                    If Trim(strCreditFlag & "") = "1" Then
                        strRet = "_A-1-2.csv"
                    Else
                        strRet = "_A-1.csv"
                    End If
                Case "02"
                    strRet = "_A-17.csv"
                Case "03"
                    strRet = "_A-19.csv"
                Case "04"   '収入状況届出
                    strRet = "_A-15.csv"
                ' Codes "05" and "07" share one suffix, so their files cannot be told apart by
                ' name alone.
                Case "05", "07"   '変更届・授業料変更（県は frmPRMD040001 で読む）
                    strRet = "_A-14.csv"
                Case "06"
                    strRet = "_A-10.csv"
                Case "08"   '交付申請
                    strRet = "_B-11.csv"
                Case "09"   '変更交付申請
                    strRet = "_B-17.csv"
                Case "10"   '実績報告
                    strRet = "_X-21.csv"
                Case "11"
                    strRet = "_A-13.csv"
            End Select

        Catch ex As Exception
            Throw ex
        End Try

        ' Callers get an empty string for any code not listed above, so a file name built from it
        ' has no type or extension.
        Return strRet
    End Function

    ''' <summary>
    ''' ファイル削除（ファイルがない場合は何もしない）
    ''' </summary>
    ''' <param name="strFileName">削除するファイルのパス</param>
    Public Shared Sub DeleteFile(ByVal strFileName As String)
        Try
            ' File.Exists is False for a missing file and also for Nothing or an invalid path, so
            ' in those cases nothing happens and nothing is logged.
            If File.Exists(strFileName) Then
                File.Delete(strFileName)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[clsCsvCommon]CSVファイル削除：" & strFileName, Nothing)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 取込済みCSVファイルを同じフォルダの「99_取込済みCSV」へ移動
    ''' </summary>
    ''' <param name="strFileName">取り込んだCSVファイルのパス</param>
    ''' <remarks>移動先に同名のファイルがあれば置き換える。ファイルがない場合は何もしない。</remarks>
    Public Shared Sub funcRemoveFolderCSV(ByVal strFileName As String)
        Dim strMoveFolder As String
        Dim strMoveFile As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]funcRemoveFolderCSV：開始", Nothing)

            If File.Exists(strFileName) Then
                ' The target folder sits inside the folder of the file being moved, so each input
                ' folder gets its own archive subfolder; CreateDirectory also creates any missing
                ' parent folders.
                strMoveFolder = Path.Combine(Path.GetDirectoryName(strFileName), clsConfKeyCsvRemove.CONF_KEY_CSV_FINOFREAD_DIR)
                If Not Directory.Exists(strMoveFolder) Then
                    Directory.CreateDirectory(strMoveFolder)
                End If

                strMoveFile = Path.Combine(strMoveFolder, Path.GetFileName(strFileName))
                ' File.Move は移動先があると失敗するので先に消す
                If File.Exists(strMoveFile) Then
                    File.Delete(strMoveFile)
                End If
                ' After the delete above, the move replaces an earlier file of the same name; the
                ' file keeps its name in the new folder.
                File.Move(strFileName, strMoveFile)

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[clsCsvCommon]取込済みCSV移動先：" & strMoveFile, Nothing)
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]funcRemoveFolderCSV：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "CSV項目チェック（フォーマット）"

    ''' <summary>
    ''' チェック設定（system.ini の CsvInputChk が "0" のとき項目内容のチェックを行わない）
    ''' </summary>
    Public Shared Sub setChkSettei()
        Try
            ' Any value other than "0" after trimming, including empty or Nothing, turns checking
            ' on. The flag is shared, so it affects every later chkCsvFmt and funcChkItems call
            ' until this method runs again; before the first call it is True.
            _blnChkCsvData = (Trim(clsDefine._strCsvInputChk & "") <> "0")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 先頭のダブルクォートのチェック
    ''' </summary>
    ''' <param name="strLine">CSVの1行</param>
    ''' <param name="objRowNo">行番号（メッセージ用）</param>
    ''' <param name="strFileName">CSVファイル名（メッセージ用）</param>
    ''' <param name="blnMsg">True:エラーメッセージを表示する</param>
    ''' <returns>True:OK False:行がダブルクォートで始まっている</returns>
    Public Shared Function chkDoubleQuot1stChar(ByVal strLine As String, ByVal objRowNo As Object, _
                                                ByVal strFileName As String, ByVal blnMsg As Boolean) As Boolean
        Try
            ' Appending "" makes a Nothing line count as not starting with a quote, so it passes;
            ' only the first character is examined.
            If (strLine & "").StartsWith("""") Then
                If blnMsg Then
                    ' The message shows only the file name, not its folder, together with the row
                    ' number the caller passed.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_002", Path.GetFileName(strFileName & ""), CStr(objRowNo), ""), _
                                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' CSV内容のチェック（getCsvChkFmt のフォーマットによる）
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目</param>
    ''' <param name="hashHead">区分に使える値（getCsvChkFmt 行タイプ0）</param>
    ''' <param name="hashFormat">行のフォーマット（キー:列番号、値:{項目数, 項目名, 必須区分, データ型, サイズ}）</param>
    ''' <param name="strRowNo">行番号（メッセージ用）</param>
    ''' <param name="strFileName">CSVファイル名（メッセージ用）</param>
    ''' <param name="blnMsg">True:エラーメッセージを表示する</param>
    ''' <returns>True:OK False:エラー</returns>
    Public Shared Function chkCsvFmt(ByVal aryData() As String, ByVal hashHead As Hashtable, ByVal hashFormat As Hashtable, _
                                     ByVal strRowNo As String, ByVal strFileName As String, ByVal blnMsg As Boolean) As Boolean
        Dim strErr As String = ""
        Dim objFmt() As Object
        Dim intColCount As Integer

        Try
            '項目数
            objFmt = CType(hashFormat(0), Object())
            ' The column count is read from the format entry keyed 0, so that entry must exist
            ' even when only the count is checked.
            intColCount = CInt(objFmt(enChkNo.eColCount))

            ' The column count is compared even when content checking is switched off; the setting
            ' only skips the per-field checks below.
            If aryData.Length <> intColCount Then
                strErr = clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_003", intColCount.ToString, aryData.Length.ToString, "")

            ElseIf _blnChkCsvData Then
                ' The loop stops at the first failing column, so the message names only one
                ' problem per row.
                For intCol As Integer = 0 To intColCount - 1
                    objFmt = CType(hashFormat(intCol), Object())

                    '区分は行タイプ0の値のどれか
                    If intCol = 0 AndAlso CStr(objFmt(enChkNo.eColName)) = C_CHK_KBN_NAME _
                       AndAlso Not hashHead.ContainsKey(aryData(0)) Then
                        strErr = clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_010", C_CHK_KBN_NAME, "", "")
                    Else
                        strErr = funcChkItem(aryData(intCol), CStr(objFmt(enChkNo.eColName)), CInt(objFmt(enChkNo.eColChkHissu)), _
                                             CInt(objFmt(enChkNo.eColChkDataType)), CInt(objFmt(enChkNo.eColChkDataSize)))
                    End If

                    If strErr <> "" Then Exit For
                Next
            End If

            If strErr <> "" Then
                If blnMsg Then
                    ' The shown message is the file and row header followed, on a new line, by the
                    ' field-level error text.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_007", Path.GetFileName(strFileName & ""), strRowNo, "") & vbCrLf & strErr, _
                                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 1項目のチェック（必須・データ型・バイト数）
    ''' </summary>
    ''' <returns>エラーメッセージ（OKのときは空文字）</returns>
    Private Shared Function funcChkItem(ByVal strValue As String, ByVal strName As String, ByVal intHissu As Integer, _
                                        ByVal intDataType As Integer, ByVal intSize As Integer) As String
        ' A value that is empty after Trim is judged only by the required flag; an empty optional
        ' field passes without any type or size check.
        If Trim(strValue & "") = "" Then
            If intHissu = enHissuKbn.eHissu Then
                Return clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_004", strName, "", "")
            End If
            Return ""
        End If

        ' Size is enforced only in the Case Else branch, so numeric and date fields are never
        ' length-checked, and a size of 0 or less means no limit for the others.
        Select Case intDataType
            Case enDataType.eNumber
                ' IsNumeric follows the current culture and accepts more than plain digits, for
                ' example a value with a thousands separator.
                If Not IsNumeric(strValue) Then
                    Return clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_005", strName, "", "")
                End If
            Case enDataType.eDate
                ' IsDate is also culture-dependent, so which date texts pass depends on the
                ' machine's regional settings.
                If Not IsDate(strValue) Then
                    Return clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_009", strName, "", "")
                End If
            Case Else
                If intSize > 0 AndAlso Not clsCommon.CheckByteCount(strValue, intSize) Then
                    Return clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_006", strName, intSize.ToString, "")
                End If
        End Select

        Return ""
    End Function

#End Region

#Region "CSV項目チェック（取込用ファイル）"

    ''' <summary>
    ''' 項目の並び（項目名, 必須区分, データ型, サイズ）で1行をチェック
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目</param>
    ''' <param name="intStart">チェックを始める列</param>
    ''' <param name="objItems">項目の並び</param>
    ''' <param name="strRowData">エラーの項目名を返す</param>
    ''' <returns>True:OK False:エラー</returns>
    Private Shared Function funcChkItems(ByVal aryData() As String, ByVal intStart As Integer, _
                                         ByVal objItems()() As Object, ByRef strRowData As String) As Boolean
        ' With checking switched off every row passes and strRowData is left as the caller set it;
        ' the column-count tests in the callers still run.
        If Not _blnChkCsvData Then Return True

        For intIdx As Integer = 0 To objItems.Length - 1
            Dim objItem() As Object = objItems(intIdx)
            ' Field intIdx of the list is read from column intStart + intIdx, so the caller's
            ' length test must cover the last index. Example: nine items at 0 fill columns 0 to 8,
            ' and eight items at 9 fill 9 to 16, which is why the student check needs 17 columns.
            If funcChkItem(aryData(intStart + intIdx), CStr(objItem(0)), CInt(objItem(1)), CInt(objItem(2)), CInt(objItem(3))) <> "" Then
                ' Only the item name is returned, not the message text, so the caller decides how
                ' to report it.
                strRowData = CStr(objItem(0))
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>生徒情報の項目（0～8列）</summary>
    Private Shared ReadOnly C_ITEMS_STUDENT_BASE()() As Object = { _
        New Object() {"番号", 1, 1, 4}, _
        New Object() {"氏名", 1, 1, 60}, _
        New Object() {"ふりがな", 1, 1, 80}, _
        New Object() {"生年月日", 1, 3, 0}, _
        New Object() {"住所", 0, 1, 100}, _
        New Object() {"充当開始年月日", 1, 3, 0}, _
        New Object() {"授業料", 0, 2, 0}, _
        New Object() {"減免額", 0, 2, 0}, _
        New Object() {"支給限度期間", 1, 2, 0}}

    ''' <summary>生徒情報の項目（申請しない人～備考）</summary>
    Private Shared ReadOnly C_ITEMS_STUDENT_SYOTOKU()() As Object = { _
        New Object() {"申請しない人（希望しない人）", 0, 1, 0}, _
        New Object() {"保護者1の所得確認", 0, 1, 1}, _
        New Object() {"保護者1の市町村民税所得割額", 0, 2, 0}, _
        New Object() {"保護者1の道府県民税所得割額", 0, 2, 0}, _
        New Object() {"保護者2の所得確認", 0, 1, 1}, _
        New Object() {"保護者2の市町村民税所得割額", 0, 2, 0}, _
        New Object() {"保護者2の道府県民税所得割額", 0, 2, 0}, _
        New Object() {"備考", 0, 1, 600}}

    ''' <summary>グループ情報の項目（グループ名～メモ）</summary>
    Private Shared ReadOnly C_ITEMS_GROUP()() As Object = { _
        New Object() {"グループ名", 1, 1, 20}, _
        New Object() {"単位数", 1, 2, 0}, _
        New Object() {"開始年月", 1, 3, 0}, _
        New Object() {"履修期間", 1, 2, 0}, _
        New Object() {"備考", 0, 1, 600}}

    ''' <summary>収入状況の項目</summary>
    Private Shared ReadOnly C_ITEMS_SYUNYU()() As Object = { _
        New Object() {"認定ID", 1, 1, 19}, _
        New Object() {"氏名", 0, 1, 60}, _
        New Object() {"認定ステータス", 0, 1, 2}, _
        New Object() {"開始年月", 0, 3, 0}, _
        New Object() {"申請しない人（希望しない人）", 0, 1, 0}, _
        New Object() {"保護者1の所得確認", 0, 1, 1}, _
        New Object() {"保護者1の市町村民税所得割額", 0, 2, 0}, _
        New Object() {"保護者1の道府県民税所得割額", 0, 2, 0}, _
        New Object() {"保護者2の所得確認", 0, 1, 1}, _
        New Object() {"保護者2の市町村民税所得割額", 0, 2, 0}, _
        New Object() {"保護者2の道府県民税所得割額", 0, 2, 0}, _
        New Object() {"備考", 0, 1, 600}}

    ''' <summary>
    ''' CSVファイルデータチェック（生徒情報）
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目（17項目以上）</param>
    ''' <param name="intState">行の状態を返す（正常:DGV_ROWS_STATE_OK）</param>
    ''' <param name="strRowData">エラーの項目名を返す</param>
    ''' <returns>True:OK False:エラー</returns>
    Public Shared Function CheckStudentCsvData(ByVal aryData() As String, ByRef intState As Integer, ByRef strRowData As String) As Boolean
        Try
            ' 17 = 9 base items plus 8 income items; extra columns beyond 17 are allowed and
            ' ignored.
            If aryData.Length < 17 Then
                strRowData = "項目数"
                Return False
            End If
            If Not funcChkItems(aryData, 0, C_ITEMS_STUDENT_BASE, strRowData) Then Return False
            If Not funcChkItems(aryData, 9, C_ITEMS_STUDENT_SYOTOKU, strRowData) Then Return False

            ' intState is set only on success; on any False return it keeps the caller's value.
            intState = clsCommon.DGV_ROWS_STATE_OK

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' CSVファイルデータチェック（生徒情報・単位制）
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目（18項目以上、グループありは23項目）</param>
    ''' <param name="intState">行の状態を返す（正常:DGV_ROWS_STATE_OK）</param>
    ''' <param name="strGroupName">前の行の番号（同じ番号の行が続く間は同じ生徒のグループ）</param>
    ''' <param name="strRowData">エラーの項目名を返す</param>
    ''' <param name="hashGroupName">同じ生徒のグループ名（生徒が替わるとクリアする）</param>
    ''' <returns>True:OK False:エラー</returns>
    Public Shared Function CheckStudentTanniCsvData(ByVal aryData() As String, ByRef intState As Integer, ByVal strGroupName As String, _
                                                    ByRef strRowData As String, ByVal hashGroupName As Hashtable) As Boolean
        Try
            ' 18 = 9 base items, the unit-limit item in column 9, and 8 income items in columns 10
            ' to 17.
            If aryData.Length < 18 Then
                strRowData = "項目数"
                Return False
            End If
            If Not funcChkItems(aryData, 0, C_ITEMS_STUDENT_BASE, strRowData) Then Return False
            If Not funcChkItems(aryData, 9, New Object()() {New Object() {"支給限度単位", 0, 2, 0}}, strRowData) Then Return False
            If Not funcChkItems(aryData, 10, C_ITEMS_STUDENT_SYOTOKU, strRowData) Then Return False

            '生徒が替わったらグループ名をクリア
            If aryData(0) <> strGroupName Then
                hashGroupName.Clear()
            End If

            'グループ
            If aryData.Length >= 23 AndAlso Trim(aryData(18)) <> "" Then
                If Not funcChkItems(aryData, 18, C_ITEMS_GROUP, strRowData) Then Return False

                '同じ生徒に同じグループ名は不可
                If hashGroupName.ContainsKey(Trim(aryData(18))) Then
                    strRowData = CStr(C_ITEMS_GROUP(0)(0))
                    Return False
                End If
                ' Added only after all group checks pass; the ContainsKey test above means Add
                ' never meets an existing key here.
                hashGroupName.Add(Trim(aryData(18)), aryData(0))
            End If

            intState = clsCommon.DGV_ROWS_STATE_OK

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' CSVファイルデータチェック（グループ情報）
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目（6項目以上）</param>
    ''' <param name="intState">行の状態を返す（正常:DGV_ROWS_STATE_OK）</param>
    ''' <param name="strRowData">エラーの項目名を返す</param>
    ''' <returns>True:OK False:エラー</returns>
    Public Shared Function CheckGroupCsvData(ByVal aryData() As String, ByRef intState As Integer, ByRef strRowData As String) As Boolean
        Try
            ' 6 = the ID in column 0 plus the five group items in columns 1 to 5.
            If aryData.Length < 6 Then
                strRowData = "項目数"
                Return False
            End If
            If Not funcChkItems(aryData, 0, New Object()() {New Object() {"認定ID", 1, 1, 19}}, strRowData) Then Return False
            If Not funcChkItems(aryData, 1, C_ITEMS_GROUP, strRowData) Then Return False

            intState = clsCommon.DGV_ROWS_STATE_OK

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' CSVファイルデータチェック（収入状況届出）
    ''' </summary>
    ''' <param name="aryData">タブで分けた1行の項目（12項目以上）</param>
    ''' <param name="strState">行の状態を返す（正常:DGV_ROWS_STATE_OK）</param>
    ''' <param name="strRowData">エラーの項目名を返す</param>
    ''' <returns>True:OK False:エラー</returns>
    Public Shared Function CheckSyunyuCsvData(ByVal aryData() As String, ByRef strState As String, ByRef strRowData As String) As Boolean
        Try
            ' 12 matches the twelve items checked from column 0, so columns 0 to 11 must exist.
            If aryData.Length < 12 Then
                strRowData = "項目数"
                Return False
            End If
            If Not funcChkItems(aryData, 0, C_ITEMS_SYUNYU, strRowData) Then Return False

            ' This variant returns the OK state as its string form, unlike the other checks, which
            ' return the integer.
            strState = clsCommon.DGV_ROWS_STATE_OK.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

#End Region

#Region "シリアルNo・修正回数チェック"

    ''' <summary>
    ''' シリアルNoのチェック（県）
    ''' </summary>
    ''' <param name="strSchoolFile">学校DBファイル</param>
    ''' <param name="intSchoolSerialNo">CSVの申請回数（学校シリアルNo）</param>
    ''' <param name="htSerialNo">CSVの認定ID（キー）と申請シリアルNo（値）</param>
    ''' <param name="blnChkShinsei">True:認定ID毎の申請シリアルNoをチェックする</param>
    ''' <param name="blnChkState">True:学校シリアルNoを状態管理でチェックする</param>
    ''' <returns>True:取込可 False:取込不可（メッセージ表示済み）</returns>
    ''' <remarks>
    ''' 学校シリアルNo：登録済みの最大値がCSVより大きい（CSVが古い）場合は不可。
    ''' 申請シリアルNo：認定IDに削除されていない申請がCSVより大きいシリアルNoで登録済みの場合は不可。
    ''' </remarks>
    Public Shared Function CheckSerialNoForPR(ByVal strSchoolFile As String, ByVal intSchoolSerialNo As Integer, _
                                              ByVal htSerialNo As Hashtable, _
                                              ByVal blnChkShinsei As Boolean, ByVal blnChkState As Boolean) As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckSerialNoForPR：開始", Nothing)

            If blnChkState Then
                Dim dt As DataTable = funcSelectWithParam(strSchoolFile, _
                        "SELECT IFNULL(MAX(CAST(SERIAL_NUMBER AS INTEGER)), 0) AS SERIAL_MAX FROM T_STATE_MANAGE " & _
                        "WHERE TDFK_ID = @TDFK_ID AND SCHOOL_SYU = @SCHOOL_SYU AND SCHOOL_ID = @SCHOOL_ID AND COURSE = @COURSE", _
                        funcSchoolParams())
                ' The aggregate query always returns one row; IFNULL turns "no rows for this
                ' school" into 0, and the cast compares numbers, so "10" ranks above "9".
                Dim intMax As Integer = CInt(dt.Rows(0)("SERIAL_MAX"))

                ' Only a strictly larger stored serial rejects the file. Example: stored maximum 5
                ' rejects a CSV serial of 4, while 5 or 6 passes.
                If intMax > intSchoolSerialNo Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_011", intSchoolSerialNo.ToString, intMax.ToString, ""), _
                                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            ' The per-ID check runs only after the school check passes, and it shows its own
            ' message, so every False from this method follows a displayed warning.
            If blnChkShinsei Then
                If Not funcChkShinseiSerialNo(strSchoolFile, htSerialNo) Then Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckSerialNoForPR：終了", Nothing)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' シリアルNoのチェック（学校）
    ''' </summary>
    ''' <param name="strSchoolFile">学校DBファイル</param>
    ''' <param name="intSchoolSerialNo">CSVの申請回数（学校シリアルNo）</param>
    ''' <param name="htSerialNo">CSVの認定ID（キー）と申請シリアルNo（値）</param>
    ''' <param name="blnChkShinsei">True:認定ID毎の申請シリアルNoをチェックする</param>
    ''' <param name="blnChkState">True:学校シリアルNoを状態管理でチェックする</param>
    ''' <returns>True:取込可 False:取込不可（メッセージ表示済み）</returns>
    ''' <remarks>
    ''' 学校シリアルNo：学校が出力した申請の状態管理がない場合は不可。
    ''' 申請シリアルNo：認定IDに削除されていない申請がCSVより大きいシリアルNoで登録済みの場合は不可。
    ''' </remarks>
    Public Shared Function CheckSerialNoForSC(ByVal strSchoolFile As String, ByVal intSchoolSerialNo As Integer, _
                                              ByVal htSerialNo As Hashtable, _
                                              ByVal blnChkShinsei As Boolean, ByVal blnChkState As Boolean) As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckSerialNoForSC：開始", Nothing)

            If blnChkState Then
                Dim dicParam As Dictionary(Of String, Object) = funcSchoolParams()
                ' A fresh dictionary comes from funcSchoolParams, so adding this parameter changes
                ' no other query's parameters.
                dicParam.Add("@SERIAL_NUMBER", intSchoolSerialNo)

                Dim dt As DataTable = funcSelectWithParam(strSchoolFile, _
                        "SELECT COUNT(*) AS CNT FROM T_STATE_MANAGE " & _
                        "WHERE TDFK_ID = @TDFK_ID AND SCHOOL_SYU = @SCHOOL_SYU AND SCHOOL_ID = @SCHOOL_ID AND COURSE = @COURSE " & _
                        "AND CAST(SERIAL_NUMBER AS INTEGER) = @SERIAL_NUMBER", _
                        dicParam)

                ' The school file must already hold a state row with exactly this serial number;
                ' the modify count is not considered here.
                If CInt(dt.Rows(0)("CNT")) = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_012", intSchoolSerialNo.ToString, "", ""), _
                                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            If blnChkShinsei Then
                If Not funcChkShinseiSerialNo(strSchoolFile, htSerialNo) Then Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckSerialNoForSC：終了", Nothing)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 修正回数のチェック（県）
    ''' </summary>
    ''' <param name="strSchoolFile">学校DBファイル</param>
    ''' <param name="intSchoolSerialNo">CSVの申請回数（学校シリアルNo）</param>
    ''' <param name="intModifyNo">CSVの修正回数</param>
    ''' <returns>True:取込可 False:同じ申請回数・修正回数が登録済み（メッセージ表示済み）</returns>
    Public Shared Function CheckModifyTimesForPR(ByVal strSchoolFile As String, ByVal intSchoolSerialNo As Integer, _
                                                 ByVal intModifyNo As Integer) As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckModifyTimesForPR：開始", Nothing)

            Dim dicParam As Dictionary(Of String, Object) = funcSchoolParams()
            dicParam.Add("@SERIAL_NUMBER", intSchoolSerialNo)
            dicParam.Add("@MODIFY_TIMES", intModifyNo)

            Dim dt As DataTable = funcSelectWithParam(strSchoolFile, _
                    "SELECT COUNT(*) AS CNT FROM T_STATE_MANAGE " & _
                    "WHERE TDFK_ID = @TDFK_ID AND SCHOOL_SYU = @SCHOOL_SYU AND SCHOOL_ID = @SCHOOL_ID AND COURSE = @COURSE " & _
                    "AND CAST(SERIAL_NUMBER AS INTEGER) = @SERIAL_NUMBER AND CAST(MODIFY_TIMES AS INTEGER) = @MODIFY_TIMES", _
                    dicParam)

            ' Rejects only when a row with both the same serial and the same modify count exists.
            ' Example: a stored serial 3 with modify 1 rejects a CSV of 3/1, while 3/2 passes.
            If CInt(dt.Rows(0)("CNT")) > 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_014", intSchoolSerialNo.ToString, intModifyNo.ToString, ""), _
                                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckModifyTimesForPR：終了", Nothing)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 修正回数のチェック（学校）
    ''' </summary>
    ''' <param name="strSchoolFile">学校DBファイル</param>
    ''' <param name="intSchoolSerialNo">CSVの申請回数（学校シリアルNo）</param>
    ''' <param name="intModifyNo">CSVの修正回数</param>
    ''' <returns>True:取込可 False:学校が出力した申請の修正回数と違う（メッセージ表示済み）</returns>
    Public Shared Function CheckModifyTimesForSC(ByVal strSchoolFile As String, ByVal intSchoolSerialNo As Integer, _
                                                 ByVal intModifyNo As Integer) As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckModifyTimesForSC：開始", Nothing)

            Dim dicParam As Dictionary(Of String, Object) = funcSchoolParams()
            dicParam.Add("@SERIAL_NUMBER", intSchoolSerialNo)

            Dim dt As DataTable = funcSelectWithParam(strSchoolFile, _
                    "SELECT IFNULL(MAX(CAST(MODIFY_TIMES AS INTEGER)), -1) AS MDFY_MAX FROM T_STATE_MANAGE " & _
                    "WHERE TDFK_ID = @TDFK_ID AND SCHOOL_SYU = @SCHOOL_SYU AND SCHOOL_ID = @SCHOOL_ID AND COURSE = @COURSE " & _
                    "AND CAST(SERIAL_NUMBER AS INTEGER) = @SERIAL_NUMBER", _
                    dicParam)

            ' The CSV modify count must equal the largest stored one for that serial. Example:
            ' stored counts 0 and 1 give 1, so a CSV count of 1 passes and 0 or 2 is rejected;
            ' with no rows the value is -1, so any count of 0 or more is rejected.
            If CInt(dt.Rows(0)("MDFY_MAX")) <> intModifyNo Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_015", intSchoolSerialNo.ToString, intModifyNo.ToString, ""), _
                                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsCsvCommon]CheckModifyTimesForSC：終了", Nothing)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 認定ID毎の申請シリアルNoのチェック（より新しい申請が登録済みなら不可）
    ''' </summary>
    Private Shared Function funcChkShinseiSerialNo(ByVal strSchoolFile As String, ByVal htSerialNo As Hashtable) As Boolean
        ' With no IDs to compare the method returns True without opening the database.
        If htSerialNo Is Nothing OrElse htSerialNo.Count = 0 Then Return True

        ' One query returns the largest serial for every certificate in the file, not only those
        ' in the CSV; rows whose DELETE_FLG is null count as not deleted.
        Dim dt As DataTable = funcSelectWithParam(strSchoolFile, _
                "SELECT CERTIFICATION_ID, MAX(CAST(SERIAL_NUMBER AS INTEGER)) AS SERIAL_MAX FROM T_SHINSEIINFO " & _
                "WHERE IFNULL(DELETE_FLG, 0) = 0 GROUP BY CERTIFICATION_ID", Nothing)
        Dim htMax As New Hashtable
        For Each dr As DataRow In dt.Rows
            ' Keys are stored in their string form, and the loop below looks up htSerialNo by the
            ' same string form.
            htMax(dr("CERTIFICATION_ID").ToString) = CInt(dr("SERIAL_MAX"))
        Next

        '認定ID順にチェック（メッセージの認定IDを一定にする）
        Dim lstId As New List(Of String)
        For Each objKey As Object In htSerialNo.Keys
            lstId.Add(objKey.ToString)
        Next
        lstId.Sort()

        For Each strId As String In lstId
            ' An ID with no stored request passes, and so does an equal serial; only a strictly
            ' larger stored value rejects. Example: stored 4 rejects a CSV value of 3 and accepts
            ' 4.
            If htMax.ContainsKey(strId) AndAlso CInt(htMax(strId)) > CInt(htSerialNo(strId)) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(C_MSG_SECTION, "MSG_013", strId, CStr(htSerialNo(strId)), ""), _
                                                MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 学校キー（都道府県・学校種・学校・課程）のパラメータ
    ''' </summary>
    Private Shared Function funcSchoolParams() As Dictionary(Of String, Object)
        ' The values are read from the shared settings on every call and a new dictionary is
        ' returned, so callers may add parameters to it freely.
        Return New Dictionary(Of String, Object) From { _
            {"@TDFK_ID", clsDefine._strTDFKCode}, _
            {"@SCHOOL_SYU", clsDefine._strSchoolShu}, _
            {"@SCHOOL_ID", clsDefine._strSchoolCode}, _
            {"@COURSE", clsDefine._strSchoolCource}}
    End Function

    ''' <summary>
    ''' パラメータ付きSELECTの実行
    ''' </summary>
    ''' <param name="strDbFile">DBファイル</param>
    ''' <param name="strSQL">SQL文</param>
    ''' <param name="dicParam">パラメータ（名前, 値）</param>
    Private Shared Function funcSelectWithParam(ByVal strDbFile As String, ByVal strSQL As String, _
                                                ByVal dicParam As Dictionary(Of String, Object)) As DataTable
        Dim dt As New DataTable

        ' Each query opens its own connection to the given file; Close in Finally runs even when
        ' Open or the fill fails, and Using then disposes the accessor.
        Using dbAcr As New clsDBCommon
            Try
                dbAcr.Open(strDbFile)
                dbAcr.FillParam(strSQL, dt, dicParam)
            Catch ex As Exception
                Throw ex
            Finally
                dbAcr.Close()
            End Try
        End Using

        ' The table is filled by FillParam; the callers above read Rows(0) of their aggregate
        ' queries directly.
        Return dt
    End Function

#End Region

End Class
