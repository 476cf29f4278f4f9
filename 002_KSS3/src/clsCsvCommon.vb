' Reads a tab-separated text file in code page 932 and turns each accepted row into a record
' object appended to the caller's ArrayList, with the numeric type choosing the record class and
' the column layout. The flat layouts (types 0, 1, 6 and 8) validate each row through a per-type
' Check function and report the failing row number and message through ByRef outputs. The layered
' layouts first call setChkSettei and load one format table per record kind through getCsvChkFmt,
' then classify each row by its first field and row position and validate it with
' chkDoubleQuot1stChar and chkCsvFmt. The Boolean result reports success, and exceptions propagate
' to the caller.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Partial Public Class clsCsvCommon

    ''' <summary>
    ''' CSV読込
    ''' </summary>
    ''' <returns>True:読み込み成功、False：読み込み失敗</returns>
    Public Shared Function InputCSV(ByVal iType As Integer, ByVal strFileName As String, ByRef alData As ArrayList _
                                  , Optional ByRef nErrRowNo As Integer = 0 _
                                  , Optional ByRef strErrMsg As String = "") As Boolean
        ' The result variable starts at True. It is lowered to False only by a rejected row, a
        ' failed quote or format check, or the Case Else branch, while the missing-file and
        ' format-table failures return False directly. A run that reaches End Function without any
        ' of these reports success, and this includes the empty type 13 branch.
        InputCSV = True

        ' The whole body, including every early Return False, sits inside this Try, so the Finally
        ' block writes the end log entry however the function leaves: normal completion, a Return,
        ' or an exception.
        Try
            ' The start and end log texts are built by reflection on the running method, so they
            ' carry the declaring class name and InputCSV without hard-coded strings and stay
            ' accurate if either is renamed.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ST, "[" & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & Reflection.MethodBase.GetCurrentMethod().Name & "：開始", Nothing)
            ' The path is written to the debug log before the existence test, so even a file that
            ' turns out to be missing leaves its attempted path in the log.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]CSV入力ファイルパス：" & strFileName, Nothing)

            ''' ファイルチェック 
            If (File.Exists(strFileName) = False) Then
                ' A missing file is reported to the user in a warning dialog whose text is message
                ' MSG_001 under the clsCsvCommon key. The function then returns False before any
                ' type is examined, and alData, nErrRowNo and strErrMsg keep whatever the caller
                ' passed in.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_001", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' Only the type 0, 1 and 6 branches assign a label to strTITLE; every other branch
            ' leaves it as the empty string it starts with.
            Dim strTITLE As String = ""                 ' (Log用)処理タイトル

            ' iType picks both the record class and the row layout. Types 0, 1, 6 and 8 are flat
            ' files checked by dedicated Check functions, and types 2, 3, 4, 5, 7, 9, 11, 12, 14
            ' and 18 are layered files checked against format tables. Type 13 does nothing, and
            ' any other value, such as 10 or 15, lands in Case Else and returns False with no
            ' message and no row number.
            Select Case iType
                ' Type 0 is a flat student file: every row is one student, with no header and no
                ' record-kind column, and fields are read from indexes 0 to 16.
                Case 0            ' 生徒情報
                    strTITLE = "生徒情報"

                    ' Locals are declared inside each Case block, which scopes them to that block
                    ' in VB. That is why every branch can declare its own fileReader, buf, nRowNo
                    ' and csvData without clashing.
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim strRowData As String = ""

                    Dim csvData As csvInStudent

                    Dim aryData() As String

                    ' The parser opens the file with code page 932 and is used here only as a line
                    ' reader. Its delimiter settings are never configured, and fields are split
                    ' afterwards with Split on tab characters.
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))
                    ' データ読込
                    buf = fileReader.ReadLine
                    ' The loop ends when ReadLine returns an empty row or runs out of data. At end
                    ' of data ReadLine returns Nothing, and VB string equality treats Nothing as
                    ' equal to "", so one test covers both cases. A blank row in the middle
                    ' therefore ends the import, and rows after it are never read.
                    Do
                        If buf = "" Then Exit Do

                        ' nRowNo counts the rows actually processed, so the first row is 1. This
                        ' is the value handed back through nErrRowNo when a row is rejected.
                        nRowNo = nRowNo + 1

                        ' A new record is created for every row before the check runs, so the
                        ' check is given this row's own intState rather than one left over from
                        ' the previous row.
                        csvData = New csvInStudent()

                        ' Split on tab keeps empty fields and does not remove double quotes. For
                        ' example, A<tab><tab>B yields three fields with an empty middle one, and
                        ' a quoted value keeps its quote marks.
                        aryData = Split(buf, ControlChars.Tab)

                        ' CheckStudentCsvData alone decides whether the row is accepted. It
                        ' receives the split fields, the new record's intState and strRowData, and
                        ' when it returns False, whatever it left in strRowData is passed back as
                        ' strErrMsg. The copy below reads indexes up to 16, so an accepted row
                        ' needs at least 17 fields; a shorter one raises an index exception, which
                        ' the Catch rethrows.
                        If CheckStudentCsvData(aryData, csvData.intState, strRowData) = True Then

                            ' 番号
                            csvData.strNo = aryData(0)
                            ' 氏名
                            csvData.strName = aryData(1)
                            ' ｶﾅ
                            csvData.strKana = aryData(2)
                            ' 生年月日
                            csvData.strBirthDay = aryData(3)
                            ' 住所
                            csvData.strAddress = aryData(4)
                            ' 充当開始年月日
                            csvData.strStartDay = aryData(5)
                            ' 授業時数
                            csvData.strJugyou = aryData(6)
                            ' 減免額
                            csvData.strGenmengaku = aryData(7)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(8)
                            ' 申請除外者
                            csvData.strShinseiShinaiHito = aryData(9)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(10)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(11)
                            ' 前年所得(２）（第1子）
                            csvData.strShotokuP1_2 = aryData(12)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(13)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(14)
                            ' 前年所得(２）（第2子以降）
                            csvData.strShotokuP2_2 = aryData(15)
                            ' メモ
                            csvData.strBikou = aryData(16)

                            ' Only accepted rows are stored. Rows appended before a later
                            ' rejection stay in alData, so a caller that receives False can still
                            ' find the rows that came before the bad one.
                            alData.Add(csvData)

                            ' The next row is read only on the success path. The rejection path
                            ' leaves the loop without reading further, so processing stops at the
                            ' first bad row.
                            buf = fileReader.ReadLine
                            cnt = cnt + 1
                        Else
                            ' On rejection, the row number and message go back through the ByRef
                            ' outputs and the result becomes False. Example: if rows 1 and 2 pass
                            ' and row 3 fails, alData holds two records, nErrRowNo is 3 and
                            ' strErrMsg holds the check's text for row 3.
                            nErrRowNo = nRowNo
                            strErrMsg = strRowData
                            InputCSV = False
                            Exit Do
                        End If

                    Loop
                    ' Both the end-of-data or blank-row exit and the rejection exit leave through
                    ' Exit Do and arrive here, so the reader is closed on either path.
                    fileReader.Close()

                ' Type 1 is the credit-system student file. Every row has 18 fixed columns at
                ' indexes 0 to 17, optionally followed by a five-column group block at indexes 18
                ' to 22.
                Case 1    '生徒情報（単位制）
                    strTITLE = "生徒情報（単位制）"

                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim strRowData As String = ""
                    Dim csvData As csvInStudentTanni

                    ' Both values live for the whole file and are passed to every call of
                    ' CheckStudentTanniCsvData, so that check can see state carried over from
                    ' earlier rows. On the first row, strGroupName is empty and the hashtable is
                    ' new and empty.
                    Dim strGroupName As String = ""
                    Dim hashGroupName As New Hashtable

                    Dim aryData() As String

                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))
                    ' データ読込
                    buf = fileReader.ReadLine
                    Do
                        If buf = "" Then Exit Do

                        nRowNo = nRowNo + 1

                        csvData = New csvInStudentTanni()

                        aryData = Split(buf, ControlChars.Tab)

                        ' Besides the fields, intState and strRowData, this check also receives
                        ' field 0 of the previous accepted row and the shared hashtable. Rejection
                        ' is reported exactly as for type 0.
                        If CheckStudentTanniCsvData(aryData, csvData.intState, strGroupName, strRowData, hashGroupName) = True Then

                            ' 番号
                            csvData.strNo = aryData(0)
                            ' 氏名
                            csvData.strName = aryData(1)
                            ' ｶﾅ
                            csvData.strKana = aryData(2)
                            ' 生年月日
                            csvData.strBirthDay = aryData(3)
                            ' 住所
                            csvData.strAddress = aryData(4)
                            ' 充当開始年月日
                            csvData.strStartDay = aryData(5)
                            ' 授業時数
                            csvData.strJugyou = aryData(6)
                            ' 減免額
                            csvData.strGenmengaku = aryData(7)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(8)
                            ' 支給限度単位制
                            csvData.strSikyuuGendoTanni = aryData(9)
                            ' 申請除外者
                            csvData.strShinseiShinaiHito = aryData(10)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(11)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(12)
                            ' 前年所得(２）（第1子）
                            csvData.strShotokuP1_2 = aryData(13)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(14)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(15)
                            ' 前年所得(２）（第2子以降）
                            csvData.strShotokuP2_2 = aryData(16)
                            ' メモ
                            csvData.strBikou = aryData(17)
                            ' The group block is copied only if the row has at least 23 fields and
                            ' field 18 is not blank after trimming; AndAlso stops field 18 from
                            ' being read when the row is shorter. Example: an 18-field row, or a
                            ' 23-field row whose field 18 is spaces, leaves all five group members
                            ' unset, while a 23-field row with field 18 = "A" fills them from
                            ' indexes 18 to 22.
                            If aryData.Length >= 23 AndAlso Trim(aryData(18)) <> "" Then
                                ' グループ名
                                csvData.strGroupName = aryData(18)
                                ' 単位数
                                csvData.strTanni = aryData(19)
                                ' 履修開始年月
                                csvData.strStartYears = aryData(20)
                                ' 履修期間
                                csvData.strRishuuKikan = aryData(21)
                                ' メモ(グループ)
                                csvData.strGroupBikou = aryData(22)
                            End If

                            ' The record is stored before strGroupName is updated, so the check
                            ' for the next row sees this row's value, not its own.
                            alData.Add(csvData)

                            ' The value carried forward is field 0, the 番号 column, not the group
                            ' name in field 18.
                            strGroupName = aryData(0)

                            buf = fileReader.ReadLine
                            cnt = cnt + 1
                        Else
                            ' Rejection here is reported exactly as in type 0: row number, the
                            ' check's message, False, and no further rows.
                            nErrRowNo = nRowNo
                            strErrMsg = strRowData
                            InputCSV = False
                            Exit Do
                        End If

                    Loop
                    fileReader.Close()

                ' Type 2 (支給審査) is a layered file with a header row, a setter row that must be row
                ' 2, a school row that must be row 3, and applicant rows marked "1" in field 0.
                ' Each accepted row becomes its own csvInSikyuuSinsa with only the members for its
                ' kind filled, and rows are appended in file order.
                Case 2        ' 支給審査
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInSikyuuSinsa
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    ' hashFormatHead is passed as the first table to every chkCsvFmt call in this
                    ' branch, while the second table is chosen by record kind. getCsvChkFmt fills
                    ' the tables from layout 2, sub-indexes 0 to 4. setChkSettei runs before any
                    ' table is loaded, as it does in every layered branch.
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNintei As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(2, 0, hashFormatHead) = False Then
                        ' If any table cannot be loaded, the branch returns False before the file
                        ' is opened, so alData is untouched and no row number is reported. This
                        ' code shows no message of its own for that case.
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(2, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(2, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(2, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 認定者情報フォーマット取得
                    If getCsvChkFmt(2, 4, hashFormatNintei) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' As in the flat layouts, a blank row or end of data ends the file. The
                        ' csvData object for a row is created before the row is classified, so a
                        ' row that matches no branch leaves an object that is never stored.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInSikyuuSinsa()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            ' FAILED
                            InputCSV = False
                            ' chkDoubleQuot1stChar inspects the raw row before splitting and is
                            ' passed the row number as text and the file name. When it fails, the
                            ' loop stops and the result is False, but nErrRowNo and strErrMsg are
                            ' left unchanged, unlike in the flat types. Every chkCsvFmt failure
                            ' below behaves the same way.
                            Exit Do
                        End If

                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If (aryData(0) <> "0" AndAlso aryData(0) <> "1") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                ' FAILED
                                InputCSV = False
                                ' chkCsvFmt always receives the shared head table plus the table
                                ' for the detected kind. A failure stops reading and leaves the
                                ' records already appended in alData.
                                Exit Do
                            End If

                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' The header is recognised by exclusion, not by position: any row
                            ' whose field 0 is neither "0" nor "1" is taken as a header and
                            ' validated with hashFormatHeadData. Example: a row starting "2" is a
                            ' header in this layout, whereas types 4, 5, 7 and 9 read it as a
                            ' group row.
                            alData.Add(csvData)

                        End If

                        ' 先頭が0 & 行数が2 時、設定者情報レコード
                        If (aryData(0) = "0" AndAlso nRowNo = 2) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                ' A setter row that fails the setter table stops reading here.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)
                            ' A setter row is recognised only when field 0 is "0" and it is row 2.
                            ' A "0" row at any other position matches none of the branches, so it
                            ' is not format-checked and is skipped without error. Example: "0" at
                            ' row 2 gives a setter, at row 3 a school, and at row 5 nothing. The
                            ' copy reads indexes 1 to 10, so at least 11 fields are needed.
                            alData.Add(csvData)

                        End If
                        ' 先頭が0 & 行数が3 時、学校情報レコード
                        If (aryData(0) = "0" AndAlso nRowNo = 3) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                ' School rows follow the same position rule, using row 3.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 学校・設定者識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校id
                            csvData.strSchoolId = aryData(3)
                            ' 学校・課程・コースコード
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校・課程・コースコード名
                            csvData.strSchoolName = aryData(5)
                            ' 設定者区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 設定者id
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者名
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 人事コード
                            csvData.strSchoolInji = aryData(15)
                            ' The school copy reads indexes 1 to 15, so at least 16 fields are
                            ' needed. The kind tests are separate If blocks, but they cannot
                            ' overlap because each requires a different field 0 value or row
                            ' number, so one row adds at most one record.
                            alData.Add(csvData)

                        End If

                        ' 先頭が1 時、認定者レコード（生徒情報レコード）
                        If (aryData(0) = "1") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' Applicant rows are recognised by "1" alone, at any row number,
                                ' even rows 2 or 3. Field 1 is format-checked but not stored; the
                                ' copy starts at index 2 and ends at 23, so at least 24 fields are
                                ' needed.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(2)
                            ' 登市No
                            csvData.strToosiNo = aryData(3)
                            ' 氏名
                            csvData.strName = aryData(4)
                            ' 氏名かな
                            csvData.strKana = aryData(5)
                            ' 生年月日
                            csvData.strBirthDay = aryData(6)
                            ' 住所
                            csvData.strAddress = aryData(7)
                            ' 家庭区分
                            csvData.strKatei = aryData(8)
                            ' 充当開始日
                            csvData.strStartDay = aryData(9)
                            ' 授業時数
                            csvData.strJugyou = aryData(10)
                            ' 減免額
                            csvData.strGenmengaku = aryData(11)
                            ' 限度額
                            csvData.strGendogaku = aryData(12)
                            ' 支給額
                            csvData.strSikyuugaku = aryData(13)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(14)
                            ' 申請除外
                            csvData.strShinseiShinaiHito = aryData(15)
                            ' 前年所得確認（第1子)
                            csvData.strShotokuKakuninP1 = aryData(16)
                            ' 前年所得区分（第1子)
                            csvData.strShotokuP1 = aryData(17)
                            ' 前年所得(2)（第1子)
                            csvData.strShotokuP1_2 = aryData(18)
                            ' 前年所得確認（第2子以降)
                            csvData.strShotokuKakuninP2 = aryData(19)
                            ' 前年所得区分（第2子以降)
                            csvData.strShotokuP2 = aryData(20)
                            ' 前年所得(2)（第2子以降)
                            csvData.strShotokuP2_2 = aryData(21)
                            ' 加算区分
                            csvData.strKasanKubun = aryData(22)
                            ' メモ
                            csvData.strBikou = aryData(23)
                            ' Because each accepted row appends one object, alData mirrors the
                            ' file order; for a well-formed file that is the header, the setter,
                            ' the school and then the applicants.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' ファイル終了
                    fileReader.Close()

                ' Type 3 (認定確認) has only two kinds of row. Any row whose field 0 is not "1" is a
                ' header, including rows starting "0", and "1" rows are applicants read from
                ' indexes 2 to 26.
                Case 3     ' 認定確認
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInNinteiKakunin
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    ' Three tables come from layout 3: head at sub-index 0, header data at 1 and
                    ' applicant at 2. Sub-indexes are per layout, so index 2 is the applicant
                    ' table here but the setter table in layout 2.
                    Dim hashFormatNintei As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(3, 0, hashFormatHead) = False Then
                        ' A table that fails to load ends the branch with False before the file is
                        ' opened, as in every layered type.
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(3, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 認定者情報フォーマット取得
                    If getCsvChkFmt(3, 2, hashFormatNintei) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' Row handling follows type 2: the blank test, a new record, the row
                        ' counter and the leading-quote check run in that order before the split.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInNinteiKakunin()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            ' A failed leading-quote check ends reading with False, and nErrRowNo
                            ' and strErrMsg stay unchanged.
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If (aryData(0) <> "1") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' Because the header test is simply "not 1", a row starting "0" at row
                            ' 2 is read here as a header rather than a setter row. This layout has
                            ' no setter or school records, and every non-"1" row is checked
                            ' against hashFormatHeadData.
                            alData.Add(csvData)
                        End If

                        ' 認定者情報レコード
                        If (aryData(0) = "1") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' An applicant row that fails layout 3's applicant table stops
                                ' reading here, before any field is copied, so it adds nothing.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(2)
                            ' 氏名
                            csvData.strName = aryData(3)
                            ' 氏名かな
                            csvData.strKana = aryData(4)
                            ' 「認定不要区分」(認定不要者の認定IDクリア）
                            csvData.strKahi = aryData(5)
                            ' 「認定不要者の理由」
                            csvData.strKahiRiyuu = aryData(6)
                            ' 文書番号
                            csvData.strBunshoBangou = aryData(7)
                            ' 認定日
                            csvData.strNinteibi = aryData(8)
                            ' 生年月日
                            csvData.strBirthDay = aryData(9)
                            ' 住所
                            csvData.strAddress = aryData(10)
                            ' 家庭区分
                            csvData.strKatei = aryData(11)
                            ' 充当開始日
                            csvData.strStartDay = aryData(12)
                            ' 授業時数
                            csvData.strJugyou = aryData(13)
                            ' 減免額
                            csvData.strGenmengaku = aryData(14)
                            ' 限度額
                            csvData.strGendogaku = aryData(15)
                            ' 支給額
                            csvData.strSikyuugaku = aryData(16)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(17)
                            ' 申請除外
                            csvData.strShinseiShinaiHito = aryData(18)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(19)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(20)
                            ' 前年所得(2)（第1子）
                            csvData.strShotokuP1_2 = aryData(21)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(22)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(23)
                            ' 前年所得(2)（第2子以降）
                            csvData.strShotokuP2_2 = aryData(24)
                            ' 加算区分
                            csvData.strKasanKubun = aryData(25)
                            ' メモ
                            csvData.strBikou = aryData(26)

                            ' The applicant copy reads indexes 2 to 26, so at least 27 fields are
                            ' needed, and field 1 is checked but not stored. Compared with type 2,
                            ' the approval columns at indexes 5 to 8 push 生年月日 from index 6 to
                            ' index 9.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' 閉じる
                    fileReader.Close()

                ' Type 4 (支給審査, credit system) extends type 2 with group rows marked "2", so the
                ' header test excludes "0", "1" and "2".
                Case 4     ' 支給審査（単位制）
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInSikyuuSinsaTanni
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNintei As New Hashtable
                    ' Six tables come from layout 4: head, header data, setter, school, applicant
                    ' and group at sub-indexes 0 to 5. They are loaded in that order, and the
                    ' first failure returns False.
                    Dim hashFormatGroup As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(4, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(4, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(4, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(4, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 認定者情報フォーマット取得
                    If getCsvChkFmt(4, 4, hashFormatNintei) = False Then
                        Return False
                    End If
                    ' グループ情報フォーマット取得
                    If getCsvChkFmt(4, 5, hashFormatGroup) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' The per-row sequence is the same as in type 2: blank test, new record,
                        ' row count, leading-quote check, split, then classification by field 0
                        ' and row number.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInSikyuuSinsaTanni()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            ' A leading-quote failure stops reading and returns False, with no row
                            ' number reported.
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If aryData(0) <> "0" AndAlso aryData(0) <> "1" AndAlso aryData(0) <> "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' Any row whose field 0 is not "0", "1" or "2" is a header wherever it
                            ' appears, and it is stored as another header record.
                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が2 時、設定者情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 2 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            ' The setter row at row 2 and the school row at row 3 follow the type
                            ' 2 rules, including the silent skip of a "0" row at any other
                            ' position.
                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が3 時、学校情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 3 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定者区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            ' School records need at least 16 fields, as in type 2. The setter and
                            ' school columns are read from the same indexes in every layered type
                            ' that has them.
                            alData.Add(csvData)
                        End If

                        ' 認定者情報レコード
                        If aryData(0) = "1" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' Applicant rows here have three extra credit columns compared
                                ' with type 2: 登録単位 at index 13 and the two 限度単位 at 16 and 17.
                                ' Later fields shift as a result: メモ moves from index 23 to 26,
                                ' and the row needs at least 27 fields.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(2)
                            ' 登市No
                            csvData.strToosiNo = aryData(3)
                            ' 氏名
                            csvData.strName = aryData(4)
                            ' 氏名かな
                            csvData.strKana = aryData(5)
                            ' 生年月日
                            csvData.strBirthDay = aryData(6)
                            ' 住所
                            csvData.strAddress = aryData(7)
                            ' 家庭区分
                            csvData.strKatei = aryData(8)
                            ' 充当開始日
                            csvData.strStartDay = aryData(9)
                            ' 授業時数
                            csvData.strJugyou = aryData(10)
                            ' 減免額
                            csvData.strGenmengaku = aryData(11)
                            ' 限度額
                            csvData.strGendogaku = aryData(12)
                            ' 登録単位
                            csvData.strTourokutani = aryData(13)
                            ' 支給額
                            csvData.strSikyuugaku = aryData(14)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(15)
                            ' 限度単位（年間）
                            csvData.strGendoTaniNen = aryData(16)
                            ' 限度単位（全体）
                            csvData.strGendoTaniAll = aryData(17)
                            ' 申請除外
                            csvData.strShinseiShinaiHito = aryData(18)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(19)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(20)
                            ' 前年所得(2)（第1子）
                            csvData.strShotokuP1_2 = aryData(21)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(22)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(23)
                            ' 前年所得(2)（第2子以降）
                            csvData.strShotokuP2_2 = aryData(24)
                            ' 加算区分
                            csvData.strKasanKubun = aryData(25)
                            ' メモ
                            csvData.strBikou = aryData(26)

                            ' Applicant and group rows are separate list entries. The only link
                            ' between them in the data is the 認定ＩＤ each carries, at index 2 on
                            ' applicant rows and index 1 on group rows.
                            alData.Add(csvData)
                        End If

                        ' グループレコード
                        If aryData(0) = "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGroup, CStr(nRowNo), strFileName, True) = False Then
                                ' A group row that fails the group table stops reading here.
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(1)
                            ' グループ名
                            csvData.strGroupName = aryData(2)
                            ' 単位数
                            csvData.strTanni = aryData(3)
                            ' 履修開始年月
                            csvData.strGroupStartYears = aryData(4)
                            ' 履修期間
                            csvData.strRishuuKikan = aryData(5)
                            ' メモ
                            csvData.strGroupBikou = aryData(6)

                            ' Group rows are recognised by "2" at any row number and read indexes
                            ' 1 to 6, so at least 7 fields are needed; the start month goes to
                            ' strGroupStartYears.
                            alData.Add(csvData)
                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' 閉じる
                    fileReader.Close()

                ' Type 5 (認定結果, credit system) has header, applicant ("1") and group ("2") rows
                ' only. With no setter or school branch, a row starting "0" is excluded by the
                ' header test and matches nothing else, so it is skipped without a format check.
                Case 5     ' 認定結果（単位制）
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInNinteiKekkaTanni
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatNintei As New Hashtable
                    ' Four tables come from layout 5: head, header data, applicant at sub-index 2
                    ' and group at sub-index 3.
                    Dim hashFormatGroup As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(5, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(5, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 認定者情報,受給者情報フォーマット取得
                    If getCsvChkFmt(5, 2, hashFormatNintei) = False Then
                        Return False
                    End If
                    ' グループ情報フォーマット取得
                    If getCsvChkFmt(5, 3, hashFormatGroup) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' Rows are processed as in type 4; only the classification below differs.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInNinteiKekkaTanni()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If ((aryData(0) <> "0") AndAlso _
                            (aryData(0) <> "1") AndAlso _
                            (aryData(0) <> "2")) Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' Header rows are stored as header records, one record per matching
                            ' row, as in the other layered types.
                            alData.Add(csvData)
                        End If

                        ' 認定者情報レコード
                        If (aryData(0) = "1") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' Applicant rows combine type 3's approval columns (indexes 5 to
                                ' 8) with type 4's credit columns and end with メモ at index 29, so
                                ' at least 30 fields are needed. Example of the shift: 減免額 is at
                                ' index 11 in type 4 but at index 14 here.
                                InputCSV = False
                                Exit Do
                            End If

                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(2)
                            ' 氏名
                            csvData.strName = aryData(3)
                            ' 氏名かな
                            csvData.strKana = aryData(4)
                            ' 「認定不要区分」(認定不要者の認定IDクリア）
                            csvData.strKahi = aryData(5)
                            ' 「認定不要者の理由」
                            csvData.strKahiRiyuu = aryData(6)
                            ' 文書番号
                            csvData.strBunshoBangou = aryData(7)
                            ' 認定日
                            csvData.strNinteibi = aryData(8)
                            ' 生年月日
                            csvData.strBirthDay = aryData(9)
                            ' 住所
                            csvData.strAddress = aryData(10)
                            ' 家庭区分
                            csvData.strKatei = aryData(11)
                            ' 充当開始日
                            csvData.strStartDay = aryData(12)
                            ' 授業時数
                            csvData.strJugyou = aryData(13)
                            ' 減免額
                            csvData.strGenmengaku = aryData(14)
                            ' 限度額
                            csvData.strGendogaku = aryData(15)
                            ' 登録単位
                            csvData.strTourokuTanni = aryData(16)
                            ' 支給額
                            csvData.strSikyuugaku = aryData(17)
                            ' 支給限度
                            csvData.strSikyuuGendo = aryData(18)
                            ' 支給限度（年間）
                            csvData.strSikyuuGendoNendo = aryData(19)
                            ' 支給限度（全体）
                            csvData.strSikyuuGendoZentai = aryData(20)
                            ' 申請除外
                            csvData.strShinseiShinaiHito = aryData(21)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(22)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(23)
                            ' 前年所得(2)（第1子）
                            csvData.strShotokuP1_2 = aryData(24)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(25)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(26)
                            ' 前年所得(2)（第2子以降）
                            csvData.strShotokuP2_2 = aryData(27)
                            ' 加算区分
                            csvData.strKasanKubun = aryData(28)
                            ' メモ
                            csvData.strBikou = aryData(29)

                            ' Each applicant record is appended as soon as it is copied; any group
                            ' rows that follow become separate records.
                            alData.Add(csvData)
                        End If

                        ' グループレコード
                        If (aryData(0) = "2") Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGroup, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(1)
                            ' グループ名
                            csvData.strGroupName = aryData(2)
                            ' 単位数
                            csvData.strTanni = aryData(3)
                            ' 履修開始年月
                            csvData.strGroupStartYears = aryData(4)
                            ' 履修期間
                            csvData.strRishuuKikan = aryData(5)
                            ' メモ
                            csvData.strGroupBikou = aryData(6)

                            ' Group rows use the same seven-field layout as type 4.
                            alData.Add(csvData)
                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' 閉じる
                    fileReader.Close()

                ' Type 6 imports group rows on their own: a flat file with six fields per row and
                ' no header, validated by CheckGroupCsvData and reported like type 0.
                Case 6    'グループ情報（単位制）
                    strTITLE = "グループ情報（単位制）"

                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim strRowData As String = ""
                    Dim csvData As csvInGroup

                    Dim aryData() As String

                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))
                    ' データ読込
                    buf = fileReader.ReadLine
                    Do
                        If buf = "" Then Exit Do

                        nRowNo = nRowNo + 1

                        csvData = New csvInGroup()

                        aryData = Split(buf, ControlChars.Tab)

                        ' Field 0 is the certification ID here because the flat layout has no kind
                        ' marker. In the layered group rows, the marker "2" takes index 0 and the
                        ' ID moves to index 1.
                        If CheckGroupCsvData(aryData, csvData.intState, strRowData) = True Then

                            ' 番号
                            csvData.strCertificationId = aryData(0)
                            ' グループ名
                            csvData.strGroupName = aryData(1)
                            ' 単位数
                            csvData.strUnits = aryData(2)
                            ' 開始年月
                            csvData.strGroupStartYm = aryData(3)
                            ' 期間
                            csvData.strRegisterKikan = aryData(4)
                            ' メモ
                            csvData.strGroupBikou = aryData(5)

                            ' The record is stored only after the check passes. The copy reads
                            ' indexes 0 to 5, so an accepted row needs at least 6 fields.
                            alData.Add(csvData)

                            buf = fileReader.ReadLine
                            cnt = cnt + 1
                        Else
                            ' On rejection, the row number and the check's message go back to the
                            ' caller, and reading stops.
                            nErrRowNo = nRowNo
                            strErrMsg = strRowData
                            InputCSV = False
                            Exit Do
                        End If

                    Loop
                    fileReader.Close()

                ' Type 9 (変更申請) has the same row kinds as type 4, but with a much wider applicant
                ' row and a group row that has an extra group ID column.
                Case 9     ' 変更申請
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInHenkouShinsei
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNintei As New Hashtable
                    ' Six tables come from layout 9, in the same order as layout 4: head, header
                    ' data, setter, school, applicant and group.
                    Dim hashFormatGroup As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(9, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(9, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(9, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(9, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 認定者情報フォーマット取得
                    If getCsvChkFmt(9, 4, hashFormatNintei) = False Then
                        Return False
                    End If
                    ' グループ情報フォーマット取得
                    If getCsvChkFmt(9, 5, hashFormatGroup) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' Per-row processing matches type 4.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInHenkouShinsei()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If aryData(0) <> "0" AndAlso aryData(0) <> "1" AndAlso aryData(0) <> "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' The header test excludes "0", "1" and "2", the same as in type 4.
                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が2 時、設定者情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 2 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が3 時、学校情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 3 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定者区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            alData.Add(csvData)
                        End If

                        ' 認定者情報レコード
                        If aryData(0) = "1" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' An applicant row that fails layout 9's applicant table stops
                                ' reading before any field is copied.
                                InputCSV = False
                                Exit Do
                            End If
                            ' Unlike the applicant rows of types 2 to 5, field 1 (the 単位制フラグ) is
                            ' stored here. The copy runs to index 53, so an applicant row needs at
                            ' least 54 fields.
                            csvData.strCreditFlag = aryData(1)                ' 単位制フラグ
                            csvData.strCertificationId = aryData(2)           ' 認定ＩＤ
                            csvData.strRegisterId = aryData(3)                ' 登録ＩＤ
                            csvData.strName = aryData(4)                      ' 氏名
                            csvData.strNameKana = aryData(5)                  ' 氏名かな
                            csvData.strBirthDay = aryData(6)                  ' 生年月日
                            csvData.strAddress = aryData(7)                   ' 住所
                            csvData.strCourse = aryData(8)                    ' 課程
                            csvData.strApplyDay = aryData(9)                  ' 申請日
                            csvData.strCertificateDay = aryData(10)           ' 認定日
                            csvData.strCBunsyoNoOk = aryData(11)              ' 認定文書番号
                            csvData.strCertificateStatus = aryData(12)        ' 認定ステータス
                            csvData.strReason = aryData(13)                   ' 理由
                            csvData.strCreditUnitFees = aryData(14)           ' 単位料金
                            csvData.strCreditReduceFees = aryData(15)         ' 単位減免額
                            csvData.strMonthGendo = aryData(16)               ' 月額限度
                            csvData.strCreditRegisterKikan = aryData(17)      ' 履修期間
                            csvData.strCreditRegisterUnits = aryData(18)      ' 履修単位数
                            csvData.strFees = aryData(19)                     ' 授業料
                            csvData.strReduceAmount = aryData(20)             ' 減免額
                            csvData.strPlanBaseAmount = aryData(21)           ' 基本額
                            csvData.strPlanAddAmount = aryData(22)            ' 加算額
                            csvData.strPlanPayAmount = aryData(23)            ' 支給額
                            csvData.strStartDt = aryData(24)                  ' 開始日
                            csvData.strZankikan = aryData(25)                 ' 残期間
                            csvData.strYearGendoUnits = aryData(26)           ' 年間限度単位
                            csvData.strAllUnits = aryData(27)                 ' 全体単位
                            csvData.strYearUnitsKikanStart = aryData(28)      ' 年間単位期間開始
                            csvData.strYearUnitsKikanEnd = aryData(29)        ' 年間単位期間終了
                            csvData.strRuisekiUnits = aryData(30)             ' 累積単位
                            csvData.strBikou = aryData(31)                    ' メモ
                            csvData.strCertificationIdFlg = aryData(32)       ' 認定ＩＤフラグ
                            csvData.strDate1 = aryData(33)
                            csvData.strDate2 = aryData(34)
                            csvData.strShinseiSerialNumber = aryData(35)      ' 申請シリアルナンバー
                            csvData.strShinseiApplyDay = aryData(36)          ' 申請日
                            csvData.strShinseiApplyKubun = aryData(37)        ' 申請区分
                            csvData.strShinseiStartYm = aryData(38)           ' 申請開始年月
                            csvData.strShinseiStatus = aryData(39)            ' 申請ステータス
                            csvData.strShinseiDecideDay = aryData(40)         ' 決定日
                            ' Indexes 41 to 50 map one to one onto strShinseiSetValue through
                            ' strShinseiSetValue10. The labelled 9 and 10 match the 学校設定者集約ＩＤ and
                            ' 人事コード columns that types 12, 14 and 18 also read.
                            csvData.strShinseiSetValue = aryData(41)
                            csvData.strShinseiSetValue2 = aryData(42)
                            csvData.strShinseiSetValue3 = aryData(43)
                            csvData.strShinseiSetValue4 = aryData(44)
                            csvData.strShinseiSetValue5 = aryData(45)
                            csvData.strShinseiSetValue6 = aryData(46)
                            csvData.strShinseiSetValue7 = aryData(47)
                            csvData.strShinseiSetValue8 = aryData(48)
                            csvData.strShinseiSetValue9 = aryData(49)         ' 学校設定者集約ＩＤ
                            csvData.strShinseiSetValue10 = aryData(50)        ' 人事コード
                            csvData.strShinseiReason = aryData(51)            ' 申請理由
                            csvData.strShinseiSchoolSerialNumber = aryData(52) ' 学校シリアルナンバー
                            csvData.strShinseiBikou = aryData(53)             ' 申請メモ

                            ' Each applicant row produces one csvInHenkouShinsei record, and its
                            ' group rows follow as separate records.
                            alData.Add(csvData)
                        End If

                        ' グループレコード
                        If aryData(0) = "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGroup, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strCertificationId = aryData(1)
                            ' グループＩＤ
                            csvData.strGroupId = aryData(2)
                            ' グループ名
                            csvData.strGroupName = aryData(3)
                            ' 単位数
                            csvData.strUnits = aryData(4)
                            ' 開始年月
                            csvData.strGroupStartYm = aryData(5)
                            ' 期間
                            csvData.strRegisterKikan = aryData(6)
                            ' メモ
                            csvData.strGroupBikou = aryData(7)

                            ' This group row has eight fields: the group ID at index 2 pushes the
                            ' name to index 3 and the メモ to index 7, one later than the group rows
                            ' of types 4, 5 and 7. The values also go to differently named members
                            ' (strCertificationId, strUnits, strGroupStartYm).
                            alData.Add(csvData)
                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' 閉じる
                    fileReader.Close()

                ' Type 7 (収入状況) uses the row kinds of type 4, with its own applicant layout of 37
                ' fields at indexes 0 to 36.
                Case 7     ' 収入状況
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInSyunyuJoukyou
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNintei As New Hashtable
                    ' Six tables come from layout 7: head, header data, setter, school, applicant
                    ' and group at sub-indexes 0 to 5.
                    Dim hashFormatGroup As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(7, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(7, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(7, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(7, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 認定者情報フォーマット取得
                    If getCsvChkFmt(7, 4, hashFormatNintei) = False Then
                        Return False
                    End If
                    ' グループ情報フォーマット取得
                    If getCsvChkFmt(7, 5, hashFormatGroup) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' Rows are handled in the same sequence as type 4.
                        If buf = "" Then Exit Do

                        ' クラス作成
                        csvData = New csvInSyunyuJoukyou()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコード
                        If aryData(0) <> "0" AndAlso aryData(0) <> "1" AndAlso aryData(0) <> "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' CSVファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' Header rows, identified by a field 0 other than "0", "1" or "2", are
                            ' stored as header records.
                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が2 時、設定者情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 2 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            alData.Add(csvData)
                        End If

                        ' 先頭が0 & 行数が3 時、学校情報レコード
                        If aryData(0) = "0" AndAlso nRowNo = 3 Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定者区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            alData.Add(csvData)
                        End If

                        ' 認定者情報レコード
                        If aryData(0) = "1" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                ' An applicant row must pass layout 7's applicant table before
                                ' anything is copied from it.
                                InputCSV = False
                                Exit Do
                            End If
                            ' Compared with type 4, the 認定ＩＤ stays at index 2, but a serial number
                            ' and a credit flag follow it, so the name moves from index 4 to 6.
                            ' The row ends with メモ at index 36.
                            csvData.strNinteiNo = aryData(2)                  ' 認定ＩＤ
                            csvData.strSerialNumber = aryData(3)              ' シリアルナンバー
                            csvData.strCreditFlg = aryData(4)                 ' 単位制フラグ
                            csvData.strToosiNo = aryData(5)                   ' 登市No
                            csvData.strName = aryData(6)                      ' 氏名
                            csvData.strKana = aryData(7)                      ' 氏名かな
                            csvData.strCertificationStatus = aryData(8)       ' 認定ステータス
                            csvData.strReason = aryData(9)                    ' 理由
                            csvData.strCBunsyoNo = aryData(10)                ' 認定文書番号
                            csvData.strCertificateDay = aryData(11)           ' 認定日
                            csvData.strBirthDay = aryData(12)                 ' 生年月日
                            csvData.strAddress = aryData(13)                  ' 住所
                            csvData.strKatei = aryData(14)                    ' 家庭区分
                            csvData.strApplyDay = aryData(15)                 ' 申請日
                            csvData.strStartYm = aryData(16)                  ' 開始年月
                            csvData.strCreditUnitFees = aryData(17)           ' 単位料金
                            csvData.strCreditReduceFees = aryData(18)         ' 単位減免額
                            csvData.strUnitGendogaku = aryData(19)            ' 単位限度額
                            csvData.strTourokutani = aryData(20)              ' 登録単位
                            csvData.strFees = aryData(21)                     ' 授業料
                            csvData.strReduceAmount = aryData(22)             ' 減免額
                            csvData.strMonthGendogaku = aryData(23)           ' 月額限度額
                            csvData.strSikyuugaku = aryData(24)               ' 支給額
                            csvData.strSikyuuGendo = aryData(25)              ' 支給限度
                            csvData.strGendoTaniNen = aryData(26)             ' 限度単位（年間）
                            csvData.strGendoTaniAll = aryData(27)             ' 限度単位（全体）
                            csvData.strShinseiShinaiHito = aryData(28)        ' 申請除外
                            csvData.strShotokuKakuninP1 = aryData(29)         ' 前年所得確認（第1子）
                            csvData.strShotokuP1 = aryData(30)                ' 前年所得区分（第1子）
                            csvData.strShotokuP1_2 = aryData(31)              ' 前年所得(2)（第1子）
                            csvData.strShotokuKakuninP2 = aryData(32)         ' 前年所得確認（第2子以降）
                            csvData.strShotokuP2 = aryData(33)                ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2_2 = aryData(34)              ' 前年所得(2)（第2子以降）
                            csvData.strKasanKubun = aryData(35)               ' 加算区分
                            csvData.strBikou = aryData(36)                    ' メモ

                            alData.Add(csvData)
                        End If

                        ' グループレコード
                        If aryData(0) = "2" Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGroup, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(1)
                            ' グループ名
                            csvData.strGroupName = aryData(2)
                            ' 単位数
                            csvData.strTanni = aryData(3)
                            ' 履修開始年月
                            csvData.strGroupStartYears = aryData(4)
                            ' 履修期間
                            csvData.strRishuuKikan = aryData(5)
                            ' メモ
                            csvData.strGroupBikou = aryData(6)

                            ' Group rows here match type 4: indexes 1 to 6, with the start month
                            ' in strGroupStartYears.
                            alData.Add(csvData)
                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' 閉じる
                    fileReader.Close()

                ' Type 8 is the import form of income status: a flat file of 12 fields per row
                ' (indexes 0 to 11), validated by CheckSyunyuCsvData, with no kind marker and no
                ' format tables.
                Case 8     ' 収入状況（取込用）
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim strRowData As String = ""
                    Dim csvData As csvInSyunyuCsv

                    Dim aryData() As String

                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))
                    ' データ読込
                    buf = fileReader.ReadLine
                    Do
                        If buf = "" Then Exit Do

                        ' Here the record is created before the row counter advances, the reverse
                        ' of types 0, 1 and 6. Neither step depends on the other, so the order has
                        ' no effect.
                        csvData = New csvInSyunyuCsv()

                        nRowNo = nRowNo + 1

                        aryData = Split(buf, ControlChars.Tab)

                        ' The check receives the fields, the new record's intState and strRowData;
                        ' on False, strRowData becomes strErrMsg.
                        If CheckSyunyuCsvData(aryData, csvData.intState, strRowData) = True Then

                            ' 認定ＩＤ
                            csvData.strNinteiNo = aryData(0)
                            ' 氏名
                            csvData.strName = aryData(1)
                            ' 認定ステータス
                            csvData.strCertificationStatus = aryData(2)
                            ' 開始年月
                            csvData.strStartYm = aryData(3)
                            ' 申請除外
                            csvData.strShinseiShinaiHito = aryData(4)
                            ' 前年所得確認（第1子）
                            csvData.strShotokuKakuninP1 = aryData(5)
                            ' 前年所得区分（第1子）
                            csvData.strShotokuP1 = aryData(6)
                            ' 前年所得(2)（第1子）
                            csvData.strShotokuP1_2 = aryData(7)
                            ' 前年所得確認（第2子以降）
                            csvData.strShotokuKakuninP2 = aryData(8)
                            ' 前年所得区分（第2子以降）
                            csvData.strShotokuP2 = aryData(9)
                            ' 前年所得(2)（第2子以降）
                            csvData.strShotokuP2_2 = aryData(10)
                            ' メモ
                            csvData.strBikou = aryData(11)

                            ' Only accepted rows are stored, and the next row is read only after a
                            ' success.
                            alData.Add(csvData)

                            buf = fileReader.ReadLine
                            cnt = cnt + 1
                        Else
                            ' Rejection reports the row number and message and stops at the first
                            ' bad row, as in the other flat types.
                            nErrRowNo = nRowNo
                            strErrMsg = strRowData
                            InputCSV = False
                            Exit Do
                        End If

                    Loop
                    fileReader.Close()

                ' Type 11 (交付申請書) classifies rows with an ElseIf chain keyed on both field 0 and
                ' row number. The order is header, setter at row 2, school at row 3, an
                ' application summary at row 4, then per-student application rows from row 5 on.
                Case 11   ' 交付申請書情報の入力
                    ' ファイルの読み込みを行う
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInKoufuShinsei
                    ' 取り込んだCSVファイルを格納
                    Dim aryData() As String
                    ' 申請の時の月毎データを作成
                    Dim lstMonth As List(Of String)
                    ' nDiviCount is the moving column cursor across the twelve monthly groups of a
                    ' detail row, and lstMonth is rebuilt for each month.
                    Dim nDiviCount As Integer
                    ' チェック設定
                    setChkSettei()
                    ' フォーマット
                    ' ヘッダー
                    Dim hashFormatHead As New Hashtable
                    ' ヘッダーレコード
                    Dim hashFormatHeadData As New Hashtable
                    ' 設定者情報
                    Dim hashFormatSetteisha As New Hashtable
                    ' 学校情報
                    Dim hashFormatGakkou As New Hashtable
                    ' 総括表
                    Dim hashFormatTotal As New Hashtable
                    ' 交付申請書
                    Dim hashFormatKoufuShinsei As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(11, 0, hashFormatHead) = False Then
                        ' The six tables come from layout 11: head, header data, setter, school,
                        ' summary and application detail at sub-indexes 0 to 5.
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(11, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(11, 2, hashFormatSetteisha) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(11, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 総括表フォーマット取得
                    If getCsvChkFmt(11, 4, hashFormatTotal) = False Then
                        Return False
                    End If
                    ' 交付申請書フォーマット取得
                    If getCsvChkFmt(11, 5, hashFormatKoufuShinsei) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' After the blank test, every occurrence of the literal text CrLf in the
                        ' row is replaced by a carriage return and line feed. This gives a field
                        ' stored with that placeholder its line break back before checking and
                        ' splitting. The blank test runs on the text before the replacement.
                        If buf = "" Then Exit Do

                        ' 改行コードの復元
                        buf = buf.Replace("CrLf", Chr(13) + Chr(10))
                        ' インスタンス化
                        csvData = New csvInKoufuShinsei()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            ' The leading-quote check sees the row after the CrLf replacement.
                            InputCSV = False
                            Exit Do
                        End If

                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコードの場合
                        If aryData(0) <> "0" _
                        AndAlso aryData(0) <> "1" _
                        AndAlso aryData(0) <> "2" Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                ' A format failure stops reading with False, and records already
                                ' appended stay in alData.
                                InputCSV = False
                                Exit Do
                            End If

                            ' CSVのファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' The ElseIf chain tests kinds in order and stops at the first match.
                            ' Since the conditions do not overlap, the effect equals separate If
                            ' blocks, but a new branch inserted above an existing one could shadow
                            ' it.
                            alData.Add(csvData)

                            ' 2行目（設定者の場合）成功の場合のみ
                        ElseIf (aryData(0) = "0" AndAlso nRowNo = 2) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSetteisha, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            ' The setter row must be row 2 and start with "0"; its fields are read
                            ' from the same indexes as in every other layered type.
                            alData.Add(csvData)

                            ' 3行目（学校の場合）成功の場合のみ
                        ElseIf aryData(0) = "0" _
                            AndAlso nRowNo = 3 Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            ' The school row must be row 3 and start with "0".
                            alData.Add(csvData)

                            ' 行数が4で受給者明細情報(申請情報)の場合
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 4) Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatTotal, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 申請回数
                            csvData.strApplyTimes = aryData(1)
                            ' 申請書文書番号
                            csvData.strApplyBunsyoNo = aryData(2)
                            ' 申請年月日
                            csvData.strApplyDay = aryData(3)
                            ' 支給対象者数
                            csvData.strStudentNum = aryData(4)
                            ' 計給付金額（申請額）
                            csvData.strApplyAmount = aryData(5)
                            ' 計給付金額（申請額合計）
                            csvData.strApplyAmountSum = aryData(6)
                            ' メモ
                            csvData.strBikou = aryData(7)

                            ' A "1" row is the application summary only at row 4, and it reads
                            ' indexes 1 to 7, so it needs at least 8 fields. A "1" at rows 1 to 3
                            ' matches no branch and is skipped, while a "1" after row 4 is read as
                            ' a detail row. Example: a summary placed on row 5 would be checked
                            ' against the detail table instead.
                            alData.Add(csvData)
                            ' 行数が5以降で受給者明細情報(授業時数・給付金額等)の先頭が１の場合
                        ElseIf (aryData(0) = "1" AndAlso nRowNo > 4) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatKoufuShinsei, CStr(nRowNo), strFileName, True) = False Then
                                ' A detail row that fails the application table stops reading
                                ' before any month is copied.
                                InputCSV = False
                                Exit Do
                            End If

                            ' 認定ＩＤ
                            csvData.strCertificationId = aryData(1)
                            ' 申請シリアルNo
                            csvData.strShinseiSerialNumber = aryData(2)
                            ' 開始年月
                            csvData.strStartYm = aryData(3)
                            ' （個人単位）申請書文書番号
                            csvData.strKojinApplyBunsyoNo = aryData(4)
                            ' （個人単位）決定通知書文書番号
                            csvData.strKojinDecideBunsyoNo = aryData(5)
                            ' 計給付金額（申請額）
                            csvData.strApplyAmount = aryData(6)

                            ' 毎月データをセットする
                            csvData.aryMonth = New ArrayList()
                            ' 申請毎月の情報の開始位置
                            nDiviCount = 7
                            ' 繰り返し１２回(入力申請データは年度単位で入力されているため)
                            For i As Integer = 1 To 12
                                ' 初期化
                                lstMonth = New List(Of String)
                                ' 毎月の申請データをセットする
                                lstMonth.Add(aryData(nDiviCount))
                                ' 毎月の額１を加算
                                lstMonth.Add(aryData(nDiviCount + 1))
                                ' 毎月の額２を加算
                                lstMonth.Add(aryData(nDiviCount + 2))
                                ' 毎月の額３を加算
                                lstMonth.Add(aryData(nDiviCount + 3))
                                ' 毎月データにデータを追加する
                                csvData.aryMonth.Add(lstMonth)
                                ' 次の申請毎月位置に変更
                                nDiviCount = nDiviCount + 4
                            Next
                            ' 確定通知書明細金額(基本額)合計
                            csvData.strDecideBaseSum = aryData(nDiviCount)
                            ' 確定通知書明細金額(加算a)合計
                            csvData.strDecideAddaSum = aryData(nDiviCount + 1)
                            ' 確定通知書明細金額(加算b)合計
                            csvData.strDecideAddbSum = aryData(nDiviCount + 2)
                            ' 確定通知書明細金額(加算c)合計
                            csvData.strDecideAddcSum = aryData(nDiviCount + 3)
                            ' 確定通知書明細金額(合計)
                            csvData.strDecideSum = aryData(nDiviCount + 4)
                            ' メモ
                            csvData.strBikou = aryData(nDiviCount + 5)

                            ' Worked layout of a detail row: fixed fields at indexes 1 to 6, then
                            ' twelve months of four values each, with month 1 at 7–10 and month 12
                            ' at 51–54. The cursor ends at 7 + 12 × 4 = 55, so the five totals sit
                            ' at 55 to 59 and メモ at 60, and a detail row needs at least 61 fields.
                            ' aryMonth holds twelve List(Of String), each with that month's four
                            ' strings in file order.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        ' Rows starting "2", and "0" rows at any position other than 2 or 3, fall
                        ' through every branch and are skipped. They still count toward nRowNo and
                        ' still pass through the leading-quote check.
                        cnt = cnt + 1

                    Loop
                    ' ファイルを閉じる
                    fileReader.Close()

                ' Type 12 (交付決定) fixes a position for every kind: the header by exclusion, the
                ' setter at row 2, the school at row 3, then three different "1" rows at rows 4, 5
                ' and 6.
                Case 12    ' 交付決定
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInKoufuKettei
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNintei As New Hashtable
                    Dim hashFormatNinteiSub As New Hashtable
                    ' Seven tables come from layout 12: head, header data, setter, school,
                    ' recipient summary, totals and recipient detail at sub-indexes 0 to 6.
                    Dim hashFormatNinteiMeisai As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(12, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(12, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(12, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(12, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 受給者情報フォーマット取得
                    If getCsvChkFmt(12, 4, hashFormatNintei) = False Then
                        Return False
                    End If
                    ' 確定通知書合計フォーマット取得
                    If getCsvChkFmt(12, 5, hashFormatNinteiSub) = False Then
                        Return False
                    End If
                    ' 受給者明細フォーマット取得
                    If getCsvChkFmt(12, 6, hashFormatNinteiMeisai) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' As in type 11, the literal text CrLf is turned back into a line break
                        ' once the blank test has passed.
                        If buf = "" Then Exit Do

                        ' 改行コードの復元
                        buf = buf.Replace("CrLf", Chr(13) + Chr(10))
                        ' クラス作成
                        csvData = New csvInKoufuKettei()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1
                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコードの場合
                        If aryData(0) <> "0" _
                        AndAlso aryData(0) <> "1" _
                        AndAlso aryData(0) <> "2" Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' CSVのファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            ' A header is any row whose field 0 is not "0", "1" or "2".
                            alData.Add(csvData)

                            ' 2行目（設定者の場合）成功の場合のみ
                        ElseIf (aryData(0) = "0" AndAlso nRowNo = 2) Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            alData.Add(csvData)

                            ' 3行目（学校の場合）成功の場合のみ
                        ElseIf (aryData(0) = "0" AndAlso nRowNo = 3) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If
                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定者区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            alData.Add(csvData)

                            ' 行数が4の受給者明細情報(授業時数・給付金額等)
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 4) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNintei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 申請回数
                            csvData.strApplyTimes = aryData(1)
                            ' 申請書文書番号
                            csvData.strApplyBunsyoNo = aryData(2)
                            ' 決定通知書文書番号
                            csvData.strDecideBunsyoNo = aryData(3)
                            ' 申請年月日
                            csvData.strApplyDay = aryData(4)
                            ' 決定日
                            csvData.strDecideDay = aryData(5)
                            ' 支給対象者数
                            csvData.strStudentNum = aryData(6)
                            ' 計給付金額（申請額）
                            csvData.strApplyAmount = aryData(7)
                            ' 計給付金額（決定額）
                            csvData.strDecideAmount = aryData(8)

                            ' The fourth row, starting "1", is the decision summary. It adds the
                            ' decision document number, the decision day and the decided amount to
                            ' the type 11 summary fields and reads indexes 1 to 8, so it needs at
                            ' least 9 fields.
                            alData.Add(csvData)
                            ' 行数が5の受給者明細情報(確定通知書計)
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 5) Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNinteiSub, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            cnt = 1
                            ' 計給付金額（申請額計）
                            csvData.strApplyAmountSum = aryData(1)
                            ' 計給付金額（決定額計）
                            csvData.strDecideAmountSum = aryData(2)
                            ' メモ
                            csvData.strBikou = aryData(3)

                            ' The fifth row holds the totals at indexes 1 to 3, so it needs at
                            ' least 4 fields.
                            alData.Add(csvData)
                            ' 行数が6の受給者明細情報
                        ElseIf aryData(0) = "1" AndAlso nRowNo = 6 Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNinteiMeisai, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 学校設定者集約ＩＤ
                            csvData.strSetValue9 = aryData(1)
                            ' 人事コード
                            csvData.strSetValue10 = aryData(2)

                            ' The sixth row carries only the two set values at indexes 1 and 2.
                            ' Any "1" row after the sixth matches no branch and is skipped without
                            ' a format check, so this layout has no per-student detail rows.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' ファイル終了
                    fileReader.Close()

                ' Type 13 has an empty branch: once the file exists, no file is read, alData is
                ' unchanged and the function returns True.
                Case 13

                ' Type 14 (変更交付決定) reads the same six-row structure and column positions as type
                ' 12 into csvInHenkouKoufuKettei, using layout 14's format tables.
                Case 14    ' 変更交付決定
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInHenkouKoufuKettei
                    Dim aryData() As String

                    ' ﾁｪｯｸ設定
                    setChkSettei()
                    ' ﾌｫｰﾏｯﾄ
                    Dim hashFormatHead As New Hashtable
                    Dim hashFormatHeadData As New Hashtable
                    Dim hashFormatSettei As New Hashtable
                    Dim hashFormatGakkou As New Hashtable
                    Dim hashFormatNinteiMain As New Hashtable
                    Dim hashFormatNinteiSub As New Hashtable
                    ' The seven tables use sub-indexes 0 to 6 of layout 14, in the same roles as
                    ' in layout 12.
                    Dim hashFormatNinteiMainSub As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(14, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(14, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(14, 2, hashFormatSettei) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(14, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 受給者明細（本体）フォーマット取得
                    If getCsvChkFmt(14, 4, hashFormatNinteiMain) = False Then
                        Return False
                    End If
                    ' 確定通知書合計フォーマット取得
                    If getCsvChkFmt(14, 5, hashFormatNinteiSub) = False Then
                        Return False
                    End If
                    ' 受給者明細フォーマット取得
                    If getCsvChkFmt(14, 6, hashFormatNinteiMainSub) = False Then
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' CrLf placeholders are restored after the blank test, as in types 11 and
                        ' 12.
                        If buf = "" Then Exit Do

                        ' 改行コードの復元
                        buf = buf.Replace("CrLf", Chr(13) + Chr(10))
                        ' クラス作成
                        csvData = New csvInHenkouKoufuKettei()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1
                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If
                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコードの場合
                        If aryData(0) <> "0" _
                        AndAlso aryData(0) <> "1" _
                        AndAlso aryData(0) <> "2" Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' CSVのファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            alData.Add(csvData)

                            ' 2行目（設定者の場合）成功の場合のみ
                        ElseIf (aryData(0) = "0" AndAlso nRowNo = 2) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSettei, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            alData.Add(csvData)

                            ' 3行目（学校の場合）成功の場合のみ
                        ElseIf aryData(0) = "0" _
                            AndAlso nRowNo = 3 Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者ＩＤ
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            '学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            '学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            '人事コード
                            csvData.strSchoolInji = aryData(15)

                            alData.Add(csvData)

                            ' 行数が4の受給者明細情報
                        ElseIf aryData(0) = "1" AndAlso nRowNo = 4 Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNinteiMain, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 申請回数
                            csvData.strApplyTimes = aryData(1)
                            ' 申請書文書番号
                            csvData.strApplyBunsyoNo = aryData(2)
                            ' 決定通知書文書番号
                            csvData.strDecideBunsyoNo = aryData(3)
                            ' 申請年月日
                            csvData.strApplyDay = aryData(4)
                            ' 決定日
                            csvData.strDecideDay = aryData(5)
                            ' 支給対象者数
                            csvData.strStudentNum = aryData(6)
                            ' 計給付金額（申請額）
                            csvData.strApplyAmount = aryData(7)
                            ' 計給付金額（決定額）
                            csvData.strDecideAmount = aryData(8)

                            ' The fourth, fifth and sixth rows must all start with "1"; the row
                            ' number alone decides which table and which members apply.
                            alData.Add(csvData)

                            ' 行数が5の受給者明細情報(確定通知書計)
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 5) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNinteiSub, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 計給付金額（申請額計）
                            csvData.strApplyAmountSum = aryData(1)
                            ' 計給付金額（決定額計）
                            csvData.strDecideAmountSum = aryData(2)
                            ' メモ
                            csvData.strBikou = aryData(3)

                            alData.Add(csvData)

                            ' 行数が6の受給者明細情報
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 6) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatNinteiMainSub, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 学校設定者集約ＩＤ
                            csvData.strSetValue9 = aryData(1)
                            ' 人事コード
                            csvData.strSetValue10 = aryData(2)

                            ' Stored rows end at the sixth. Later "1" rows and any "2" rows are
                            ' skipped without being checked.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        cnt = cnt + 1

                    Loop
                    ' ファイル終了
                    fileReader.Close()

                ' Type 18 (実績報告) has a header, a setter at row 2, a school at row 3, a results
                ' summary at row 4, a yearly application row at row 5, and then per-student rows
                ' from row 6 on.
                Case 18    ' 実績報告
                    ' ファイルの読み込みを行う
                    Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser
                    Dim buf As String = ""
                    Dim cnt As Integer = 0
                    Dim nRowNo As Integer = 0
                    Dim csvData As csvInJissekiHoukoku
                    ' 取り込んだCSVファイルを格納
                    Dim aryData() As String
                    ' 申請の時の月毎データを作成
                    Dim lstMonth As List(Of String)
                    ' As in type 11, nDiviCount is the column cursor over the twelve monthly
                    ' groups.
                    Dim nDiviCount As Integer
                    ' チェック設定
                    setChkSettei()
                    ' フォーマット
                    ' ヘッダー
                    Dim hashFormatHead As New Hashtable
                    ' ヘッダーレコード
                    Dim hashFormatHeadData As New Hashtable
                    ' 設定者情報
                    Dim hashFormatSetteisha As New Hashtable
                    ' 学校情報
                    Dim hashFormatGakkou As New Hashtable
                    ' 実績状況
                    Dim hashFormatTotalJisseki As New Hashtable
                    ' 年間申請
                    Dim hashFormatKanendo As New Hashtable
                    ' 受給者情報毎月の分
                    Dim hashFormatKoufuShinsei As New Hashtable

                    ' ヘッダーフォーマット取得
                    If getCsvChkFmt(18, 0, hashFormatHead) = False Then
                        Return False
                    End If
                    ' ヘッダーレコードフォーマット取得
                    If getCsvChkFmt(18, 1, hashFormatHeadData) = False Then
                        Return False
                    End If
                    ' 設定者情報フォーマット取得
                    If getCsvChkFmt(18, 2, hashFormatSetteisha) = False Then
                        Return False
                    End If
                    ' 学校情報フォーマット取得
                    If getCsvChkFmt(18, 3, hashFormatGakkou) = False Then
                        Return False
                    End If
                    ' 実績状況フォーマット取得
                    If getCsvChkFmt(18, 4, hashFormatTotalJisseki) = False Then
                        Return False
                    End If
                    ' 年間申請フォーマット取得
                    If getCsvChkFmt(18, 5, hashFormatKanendo) = False Then
                        Return False
                    End If
                    ' 受給者情報フォーマット取得
                    If getCsvChkFmt(18, 6, hashFormatKoufuShinsei) = False Then
                        ' Seven tables come from layout 18: head, header data, setter, school,
                        ' results summary, yearly application and per-student detail at
                        ' sub-indexes 0 to 6.
                        Return False
                    End If

                    ' オブジェクト生成
                    fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(932))

                    ' ファイル内容一行読み込む
                    buf = fileReader.ReadLine

                    ' ファイル最終行まで繰り返し
                    Do
                        ' CrLf placeholders are restored after the blank test, before the quote
                        ' check and the split.
                        If buf = "" Then Exit Do

                        ' 改行コードの復元
                        buf = buf.Replace("CrLf", Chr(13) + Chr(10))
                        ' インスタンス化
                        csvData = New csvInJissekiHoukoku()
                        ' CSVファイル行カウント取得
                        nRowNo = nRowNo + 1

                        ' 先頭のダブルクォートのチェック
                        If chkDoubleQuot1stChar(buf, CStr(nRowNo), strFileName, True) = False Then
                            InputCSV = False
                            Exit Do
                        End If

                        ' ファイル内容一行分タブ区切りで分け
                        aryData = Split(buf, ControlChars.Tab)

                        ' ヘッダーレコードの場合
                        If aryData(0) <> "0" _
                        AndAlso aryData(0) <> "1" _
                        AndAlso aryData(0) <> "2" Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatHeadData, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' CSVのファイル名
                            csvData.strCSVFileName = aryData(0)
                            ' 作成年月日
                            csvData.strCerDay = aryData(1)
                            ' 対象年次
                            csvData.strTargetYear = aryData(2)
                            ' 新生活開始月
                            csvData.strSinSeiKai = aryData(3)
                            ' 修正開始月
                            csvData.strSyuuseiKai = aryData(4)

                            alData.Add(csvData)

                            ' 2行目（設定者の場合）成功の場合のみ
                        ElseIf (aryData(0) = "0" AndAlso nRowNo = 2) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatSetteisha, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 設定者識別
                            csvData.strSettisyaTdkfId = aryData(1)
                            ' 設定者区分
                            csvData.strSettisyaKbn = aryData(2)
                            ' 設定者id
                            csvData.strSettisyaId = aryData(3)
                            ' 設定者名称
                            csvData.strSettisyaName = aryData(4)
                            ' 設定者代表役
                            csvData.strSettisyaDaihyoYaku = aryData(5)
                            ' 設定者代表者名
                            csvData.strSettisyaDaihyoName = aryData(6)
                            ' 設定者郵便番号
                            csvData.strSettisyaPostNumber = aryData(7)
                            ' 設定者住所1
                            csvData.strSettisyaAddress1 = aryData(8)
                            ' 設定者住所2
                            csvData.strSettisyaAddress2 = aryData(9)
                            ' 設定者住所3
                            csvData.strSettisyaAddress3 = aryData(10)

                            alData.Add(csvData)

                            ' 3行目（学校の場合）成功の場合のみ
                        ElseIf aryData(0) = "0" _
                            AndAlso nRowNo = 3 Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatGakkou, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 学校設定識別
                            csvData.strSchoolTdkfId = aryData(1)
                            ' 学校種
                            csvData.strSchoolSyu = aryData(2)
                            ' 学校ＩＤ
                            csvData.strSchoolId = aryData(3)
                            ' 学校課程コース
                            csvData.strSchoolCourse = aryData(4)
                            ' 学校名称
                            csvData.strSchoolName = aryData(5)
                            ' 学校設定区分
                            csvData.strSchoolSettisyaKbn = aryData(6)
                            ' 学校設定者id
                            csvData.strSchoolSettisyaId = aryData(7)
                            ' 学校運営法人代表役
                            csvData.strSchoolDaihyoYaku = aryData(8)
                            ' 学校運営法人代表者
                            csvData.strSchoolDaihyoName = aryData(9)
                            ' 学校住所1
                            csvData.strSchoolAddress1 = aryData(10)
                            ' 学校住所2
                            csvData.strSchoolAddress2 = aryData(11)
                            ' 学校住所3
                            csvData.strSchoolAddress3 = aryData(12)
                            ' 学校月謝
                            csvData.strSchoolMonthFees = aryData(13)
                            ' 学校単位料金
                            csvData.strSchoolUnitFees = aryData(14)
                            ' 学校人事コード
                            csvData.strSchoolInji = aryData(15)

                            alData.Add(csvData)

                            ' 行数が4の実績状況の場合
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 4) Then
                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatTotalJisseki, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            '実績文書番号
                            csvData.strJissekiBunsyoNo = aryData(1)
                            '確定日
                            csvData.strJissekiDecideDay = aryData(2)
                            'ステータス
                            csvData.strJissekiStatus = aryData(3)
                            '人数
                            csvData.strJissekiStudentCnt = aryData(4)
                            '確定通知書記録額の合計
                            csvData.strJissekiAmount = aryData(5)

                            ' The results summary is taken only from the fourth row and reads
                            ' indexes 1 to 5, so it needs at least 6 fields.
                            alData.Add(csvData)
                            ' 行数が5の年間申請情報の場合
                        ElseIf (aryData(0) = "1" AndAlso nRowNo = 5) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatKanendo, CStr(nRowNo), strFileName, True) = False Then
                                InputCSV = False
                                Exit Do
                            End If

                            ' 年間申請回数
                            csvData.strKanendoApplyTimes = aryData(1)
                            ' 年間申請額
                            csvData.strKanendoApplyKingaku = aryData(2)
                            ' 年間確定額
                            csvData.strKanendoDecideKingaku = aryData(3)
                            ' メモ
                            csvData.strKanendoBikou = aryData(4)

                            ' The yearly application row must be the fifth row; it reads indexes 1
                            ' to 4, so it needs at least 5 fields.
                            alData.Add(csvData)

                            ' 行数が6以降で受給者明細情報(授業時数・給付金額等)の先頭が１の場合
                        ElseIf (aryData(0) = "1" AndAlso nRowNo > 5) Then

                            ' CSV内容のチェック
                            If chkCsvFmt(aryData, hashFormatHead, hashFormatKoufuShinsei, CStr(nRowNo), strFileName, True) = False Then
                                ' Detail rows are every "1" row from the sixth on, and a failure
                                ' against the detail table stops reading here. A "1" at rows 1 to
                                ' 3 matches nothing and is skipped.
                                InputCSV = False
                                Exit Do
                            End If

                            ' Eleven fixed fields at indexes 1 to 11 come before the months, so
                            ' the monthly cursor starts at 12 instead of 7 as in type 11.
                            csvData.strCertificationId = aryData(1)           ' 認定ＩＤ
                            csvData.strShinseiSerialNumber = aryData(2)       ' 申請シリアルナンバー
                            csvData.strShinseiApplyDay = aryData(3)           ' 申請日
                            csvData.strShinseiApplyKubun = aryData(4)         ' 申請区分
                            csvData.strShinseiStartYm = aryData(5)            ' 申請開始年月
                            csvData.strShinseiStatus = aryData(6)             ' 申請ステータス
                            csvData.strShinseiSetValue9 = aryData(7)          ' 学校設定者集約ＩＤ
                            csvData.strShinseiSetValue10 = aryData(8)         ' 人事コード
                            csvData.strApplyBunsyoNo = aryData(9)             ' 申請書番号
                            csvData.strDecideBunsyoNo = aryData(10)           ' 決定書番号
                            csvData.strApplyKingaku = aryData(11)             ' 計（申請額）

                            ' 毎月データをセットする
                            csvData.aryMonth = New ArrayList()
                            ' 申請毎月の情報の開始位置
                            nDiviCount = 12
                            ' 繰り返し１２回(入力申請データは年度単位で入力されているため)
                            For i As Integer = 1 To 12
                                ' 初期化
                                lstMonth = New List(Of String)
                                ' 月
                                lstMonth.Add(aryData(nDiviCount))
                                ' 基本額
                                lstMonth.Add(aryData(nDiviCount + 1))
                                ' 加算a額
                                lstMonth.Add(aryData(nDiviCount + 2))
                                ' 加算b額
                                lstMonth.Add(aryData(nDiviCount + 3))
                                ' 毎月データにデータを追加する
                                csvData.aryMonth.Add(lstMonth)
                                ' 次の申請毎月位置に変更
                                nDiviCount = nDiviCount + 4
                            Next

                            ' 確定通知書明細金額(基本額)合計
                            csvData.strDecideBaseSum = aryData(nDiviCount)
                            ' 確定通知書明細金額(加算a額)合計
                            csvData.strDecideAddaSum = aryData(nDiviCount + 1)
                            ' 確定通知書明細金額(加算b額)合計
                            csvData.strDecideAddbSum = aryData(nDiviCount + 2)
                            ' 確定通知書明細金額(加算c額)合計
                            csvData.strDecideAddcSum = aryData(nDiviCount + 3)
                            ' 確定通知書明細金額(合計)
                            csvData.strDecideSum = aryData(nDiviCount + 4)

                            ' メモ
                            csvData.strBikou = aryData(nDiviCount + 5)

                            ' Worked layout: months sit at 12 to 59 (month 1 at 12–15, month 12 at
                            ' 56–59), and the cursor ends at 12 + 48 = 60. The five totals sit at
                            ' 60 to 64 and メモ at 65, so a detail row needs at least 66 fields.
                            ' Each month's list holds the 月 value followed by 基本額, 加算a and 加算b,
                            ' and the totals include a 加算c sum that has no monthly slot in this
                            ' layout.
                            alData.Add(csvData)

                        End If

                        '次の行へ
                        buf = fileReader.ReadLine
                        ' Rows starting "2", and "0" rows at any position other than 2 or 3, fall
                        ' through every branch and are skipped.
                        cnt = cnt + 1

                    Loop
                    ' ファイルを閉じる
                    fileReader.Close()

                ' Unsupported types return False without a message, a row number, or any file
                ' access beyond the existence check.
                Case Else           ' 未対応
                    InputCSV = False

            End Select

        Catch ex As Exception
            ' Any exception, for example an index past the end of a short row or a read error,
            ' goes to the caller, and the Finally block still writes the end log entry.
            Throw ex

        Finally
            ' This runs on every exit from the Try, including the early returns, so each start
            ' entry written above is matched by an end entry.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_END, "[" & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]" & Reflection.MethodBase.GetCurrentMethod().Name & "：終了", Nothing)
        End Try

    End Function

End Class
