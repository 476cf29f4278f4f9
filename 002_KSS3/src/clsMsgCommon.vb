' Shows modal message boxes with fixed titles, icons and buttons, and writes a trace log entry
' before each box appears and after the user answers. It also loads an ini-style Message.ini into
' the shared clsDefine._dtMessage DataSet, with one table per bracketed section. GetMessage reads
' that DataSet back by section and code and fills in placeholders, so setMessageDataTable must run
' before any lookup. getOtherApplyMessage builds a bulleted, de-duplicated list of application
' entries for showing in one of these boxes.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text

''' <summary>
''' Every member is Shared, so the class has no instance state; the only state it relies on is
''' clsDefine's message DataSet and configuration strings.
''' </summary>
Public Class clsMsgCommon

    ''' <summary>
    ''' Iniファイル書き込み
    ''' </summary>
    ''' <remarks></remarks>
    <DllImport("KERNEL32.DLL")> _
    Public Shared Function WritePrivateProfileString(ByVal lpAppName As String, _
                                                     ByVal lpKeyName As String, _
                                                     ByVal lpString As String, _
                                                     ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Iniファイル検索
    ''' </summary>
    ''' <remarks></remarks>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Public Shared Function GetPrivateProfileString(ByVal lpAppName As String, _
                                                   ByVal lpKeyName As String, _
                                                   ByVal lpDefault As String, _
                                                   ByVal lpReturnedString As System.Text.StringBuilder, _
                                                   ByVal nSize As Integer, _
                                                   ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Iniファイル検索(値)
    ''' </summary>
    ''' <remarks></remarks>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Public Shared Function GetPrivateProfileInt(ByVal lpAppName As String, _
                                                   ByVal lpKeyName As String, _
                                                   ByVal nDefault As Integer, _
                                                   ByVal lpFileName As String) As Integer
    End Function

    ' /* ===================================================================================== */
    ' /*                             定数定義(ﾒｯｾｰｼﾞ)                                         */
    ' /* ===================================================================================== */
    Private Const FMT_LOG_MSG As String = "[{0}:{1}][{2}]：表示"                    ''//[引数1:引数2][引数3]：表示
    ''' <summary>
    ''' Filled after a box closes, with the label from funcCnvInputBotton in {3}; for example
    ''' "[F01:1][F01]：OK押下".
    ''' </summary>
    Private Const FMT_LOG_MSG_RET As String = "[{0}:{1}][{2}]：{3}押下"             ''//[引数1:引数2][引数3]：引数4押下
    ''' <summary>
    ''' Caps how many distinct serial numbers getOtherApplyMessage writes out; any entries past this
    ''' count are still tracked but not shown.
    ''' </summary>
    Private Const MSG_LINE_LIMIT As Integer = 20

    ''' <summary>
    ''' メッセージ表示処理_MsgBoxをWrapする関数
    ''' </summary>
    ''' <param name="strFrmId">[in] 画面ID</param>
    ''' <param name="iMsgNo">[in] メッセージNo</param>
    ''' <returns>ボタン情報</returns>
    ''' <remarks></remarks>
    Public Shared Function funcShowMsg(ByVal strFrmId As String, _
                                       ByVal iMsgNo As Integer, _
                                       Optional ByVal aryMsgParam() As Object = Nothing) As System.Windows.Forms.DialogResult
        ' Starts as None, so None is the value until MessageBox.Show assigns the user's choice.
        Dim returnbtn As DialogResult = DialogResult.None
        Dim MsgBoxButton As MessageBoxButtons
        Dim MsgBoxDefaultButton As MessageBoxDefaultButton
        Dim MsgBoxIcon As MessageBoxIcon
        Dim MsgProName As String

        Try
            ' The dialog title is always the configured system name, whatever the screen or
            ' message number.
            MsgProName = clsDefine._strConfSystemName

            ' Defaults give a warning box with only an OK button, with the first button focused.
            MsgBoxButton = MessageBoxButtons.OK
            MsgBoxIcon = MessageBoxIcon.Warning
            MsgBoxDefaultButton = MessageBoxDefaultButton.Button1

            'メッセージの内容をチェック()
            If iMsgNo = 1 Then
                ' Only message number 1 gets a Cancel button; for every other number the box
                ' offers OK alone.
                MsgBoxButton = MessageBoxButtons.OKCancel
            End If

            '//ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strFrmId, iMsgNo, strFrmId), Nothing)

            ' The text shown is the strFrmId argument itself; iMsgNo only picks the buttons and
            ' appears in the log. The call blocks until the user closes the box.
            returnbtn = MessageBox.Show(strFrmId, MsgProName, MsgBoxButton, MsgBoxIcon, MsgBoxDefaultButton)

            '//ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strFrmId, iMsgNo, strFrmId, funcCnvInputBotton(returnbtn)), Nothing)

            ' The caller receives the raw DialogResult, which the second log line has already
            ' written out in Japanese.
            funcShowMsg = returnbtn

        Catch ex As Exception
            ' Rethrowing with Throw ex passes the same exception up, but its stack trace restarts
            ' at this line.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' メッセージ表示処理（ボタン選択）
    ''' </summary>
    ''' <param name="strMsg">表示メッセージ(メッセージファイルに記載されている文字列)</param>
    ''' <param name="mbiIcn">表示アイコン</param>
    ''' <param name="mbbBtn">表示ボタン</param>
    ''' <param name="mbdbDefBtn">デフォルト表示ボタン()</param>
    ''' <returns>押された値</returns>
    ''' <remarks>システム内の全てのエラーで出力するメッセージ</remarks>
    Public Shared Function funcShowMsgInformation(ByVal strMsg As String, _
                                        Optional ByVal mbiIcn As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Information, _
                                        Optional ByVal mbbBtn As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK, _
                                        Optional ByVal mbdbDefBtn As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button1 _
                                      ) As System.Windows.Forms.DialogResult

        ' None stays the result only if an exception prevents MessageBox.Show from returning.
        Dim returnbtn As DialogResult = DialogResult.None
        Dim strTitle As String
        Dim shina As String
        ' This fixed Japanese title is the only thing, besides the default icon, that separates
        ' this method from its warning, error and question siblings.
        shina = "インフォメーション"
        Try
            strTitle = shina

            ' The message text fills both the screen and text fields of the log format, and 0
            ' fills the number field; for example "保存しました" logs "[保存しました:0][保存しました]：表示".
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strMsg, 0, strMsg), Nothing)

            ' Icon, buttons and default button all come from the optional parameters, so a caller
            ' can override the information defaults.
            returnbtn = MessageBox.Show(strMsg _
                                      , strTitle _
                                      , mbbBtn _
                                      , mbiIcn _
                                      , mbdbDefBtn _
                                      )

            ' A result with no label in funcCnvInputBotton (such as None) writes an empty label,
            ' giving "…：押下".
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strMsg, 0, strMsg, funcCnvInputBotton(returnbtn)), Nothing)

            funcShowMsgInformation = returnbtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' メッセージ表示処理（ボタン選択）
    ''' </summary>
    ''' <param name="strMsg">表示メッセージ(メッセージファイルに記載されている文字列)</param>
    ''' <param name="mbiIcn">表示アイコン</param>
    ''' <param name="mbbBtn">表示ボタン</param>
    ''' <param name="mbdbDefBtn">デフォルト表示ボタン()</param>
    ''' <returns>押された値</returns>
    ''' <remarks>システム内の全てのエラーで出力するメッセージ</remarks>
    Public Shared Function funcShowMsgWarning(ByVal strMsg As String, _
                                        Optional ByVal mbiIcn As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Warning, _
                                        Optional ByVal mbbBtn As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK, _
                                        Optional ByVal mbdbDefBtn As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button1 _
                                      ) As System.Windows.Forms.DialogResult

        Dim returnbtn As DialogResult = DialogResult.None
        Dim strTitle As String
        Dim shina As String
        ' The title is fixed; only the icon and buttons can be changed by the caller.
        shina = "警告"
        Try
            strTitle = shina

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strMsg, 0, strMsg), Nothing)

            ' With the default OK-only buttons, the only choice the user can make here is OK.
            returnbtn = MessageBox.Show(strMsg _
                                      , strTitle _
                                      , mbbBtn _
                                      , mbiIcn _
                                      , mbdbDefBtn _
                                      )

            ' The log line records the button pressed, in the same format as the other message
            ' methods use.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strMsg, 0, strMsg, funcCnvInputBotton(returnbtn)), Nothing)

            funcShowMsgWarning = returnbtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' メッセージ表示処理（ボタン選択）
    ''' </summary>
    ''' <param name="strMsg">表示メッセージ(メッセージファイルに記載されている文字列)</param>
    ''' <param name="mbiIcn">表示アイコン</param>
    ''' <param name="mbbBtn">表示ボタン</param>
    ''' <param name="mbdbDefBtn">デフォルト表示ボタン()</param>
    ''' <returns>押された値</returns>
    ''' <remarks>システム内の全てのエラーで出力するメッセージ</remarks>
    Public Shared Function funcShowMsgErr(ByVal strMsg As String, _
                                        Optional ByVal mbiIcn As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Error, _
                                        Optional ByVal mbbBtn As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK, _
                                        Optional ByVal mbdbDefBtn As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button1 _
                                      ) As System.Windows.Forms.DialogResult

        Dim returnbtn As DialogResult = DialogResult.None
        Dim strTitle As String
        Dim shina As String
        ' This title is used for every call, even when a caller passes a non-error icon.
        shina = "システムエラー"
        Try
            strTitle = shina

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strMsg, 0, strMsg), Nothing)

            ' The error icon is the default, but the caller can pass any icon, button set or
            ' default button.
            returnbtn = MessageBox.Show(strMsg _
                                      , strTitle _
                                      , mbbBtn _
                                      , mbiIcn _
                                      , mbdbDefBtn _
                                      )

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strMsg, 0, strMsg, funcCnvInputBotton(returnbtn)), Nothing)

            funcShowMsgErr = returnbtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' メッセージ表示処理（ボタン選択）
    ''' </summary>
    ''' <param name="strMsg">表示メッセージ(メッセージファイルに記載されている文字列)</param>
    ''' <param name="mbiIcn">表示アイコン</param>
    ''' <param name="mbbBtn">表示ボタン</param>
    ''' <param name="mbdbDefBtn">デフォルト表示ボタン()</param>
    ''' <returns>押された値</returns>
    ''' <remarks>システム内の全てのエラーで出力するメッセージ</remarks>
    Public Shared Function funcShowMsgQuestion(ByVal strMsg As String, _
                                          Optional ByVal mbiIcn As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Question, _
                                          Optional ByVal mbbBtn As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OKCancel, _
                                          Optional ByVal mbdbDefBtn As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button2 _
                                        ) As System.Windows.Forms.DialogResult

        Dim returnbtn As DialogResult = DialogResult.None
        Dim strTitle As String
        Dim shina As String
        ' The same title is used by the Yes/No/Cancel variant below.
        shina = "確認"
        Try
            strTitle = shina

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strMsg, 0, strMsg), Nothing)

            ' With the defaults (OK/Cancel and Button2), Cancel has the focus, so pressing Enter
            ' cancels unless the user picks OK.
            returnbtn = MessageBox.Show(strMsg _
                                      , strTitle _
                                      , mbbBtn _
                                      , mbiIcn _
                                      , mbdbDefBtn _
                                      )

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strMsg, 0, strMsg, funcCnvInputBotton(returnbtn)), Nothing)

            ' Callers should test for DialogResult.OK; Cancel or closing the box gives a different
            ' value.
            funcShowMsgQuestion = returnbtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' メッセージ表示処理（ボタンyesnocancel）
    ''' </summary>
    ''' <param name="strMsg">表示メッセージ(メッセージファイルに記載されている文字列)</param>
    ''' <param name="mbiIcn">表示アイコン</param>
    ''' <param name="mbbBtn">表示ボタン</param>
    ''' <param name="mbdbDefBtn">デフォルト表示ボタン()</param>
    ''' <returns>押された値</returns>
    ''' <remarks>システム内の全てのエラーで出力するメッセージ</remarks>
    Public Shared Function funcShowMsgQuestionYesNoCancel(ByVal strMsg As String, _
                                          Optional ByVal mbiIcn As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Question, _
                                          Optional ByVal mbbBtn As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.YesNoCancel, _
                                          Optional ByVal mbdbDefBtn As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button3 _
                                        ) As System.Windows.Forms.DialogResult

        ' This variant differs from funcShowMsgQuestion only in its default buttons and default
        ' focus.
        Dim returnbtn As DialogResult = DialogResult.None
        Dim strTitle As String
        Dim shina As String
        shina = "確認"
        Try
            strTitle = shina

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG, strMsg, 0, strMsg), Nothing)

            ' The defaults are Yes/No/Cancel with Button3, so the third button, Cancel, has the
            ' focus.
            returnbtn = MessageBox.Show(strMsg _
                                      , strTitle _
                                      , mbbBtn _
                                      , mbiIcn _
                                      , mbdbDefBtn _
                                      )

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format(FMT_LOG_MSG_RET, strMsg, 0, strMsg, funcCnvInputBotton(returnbtn)), Nothing)

            ' The caller has to handle all three results: Yes, No and Cancel.
            funcShowMsgQuestionYesNoCancel = returnbtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' ボタン選択値を文字列にする
    ''' </summary>
    ''' <param name="ret">ボタン名称</param>
    ''' <returns>string型ボタン名称</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCnvInputBotton(ByVal ret As System.Windows.Forms.DialogResult) As String
        ' Turns a DialogResult into the Japanese button label used in the log lines.
        Try
            ' Each listed value maps to the caption that the standard Japanese message box shows
            ' for that button.
            Select Case ret
                Case DialogResult.OK
                    Return "OK"
                Case DialogResult.Cancel
                    Return "キャンセル"
                Case DialogResult.Abort
                    Return "中止"
                Case DialogResult.Retry
                    Return "再試行"
                Case DialogResult.Ignore
                    Return "無視"
                Case DialogResult.Yes
                    Return "はい"
                Case DialogResult.No
                    Return "いいえ"
                Case Else
                    ' None and any other value not listed give an empty label rather than an
                    ' error.
                    Return String.Empty
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' メッセージファイルをデータセットに格納
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setMessageDataTable()
        ' Declared outside the Try so that the Finally block can close the reader whatever exits
        ' the loop.
        Dim sr As StreamReader = Nothing       ' ***** ストリームリーダー
        Try

            Dim dataMessageRow As DataRow
            Dim i As Integer            ' ***** カウント用
            Dim midasi As String
            Dim PathSt As String     ' ***** ファイルパス
            Dim MessageFileStr() As String
            Dim intMax As Integer

            ' ***** メッセージファイルのフルパス取得
            PathSt = ""
            ' The message file always has this fixed name, inside the configured ini folder.
            PathSt = clsDefine._strConfIniFileFolder + "\Message.ini"

            ' A missing file only shows an error box and does not stop the method. The
            ' StreamReader in GetFileRow then throws FileNotFoundException, which goes up to the
            ' caller.
            If Not System.IO.File.Exists(PathSt) Then
                Call funcShowMsgErr("メッセージファイルが存在しません。")
            End If

            ' Each call builds a fresh DataSet, dropping all sections loaded before. The first
            ' table is a placeholder outside the DataSet, so MSG_ lines before the first section
            ' header land in it and GetMessage never sees them.
            clsDefine._dtMessage = New DataSet
            clsDefine._dtMessageTable = New DataTable

            intMax = 0
            ' The file is read once just to count lines, so the array can hold every line of the
            ' second pass.
            intMax = CInt(GetFileRow(PathSt))

            ' ReDim to intMax allocates indices 0 to intMax, which is one more slot than there are
            ' lines. For example, a 10-line file gives 11 slots.
            ReDim MessageFileStr(intMax)

            i = 0   ' ***** カウント初期化


            ' ***** ファイルオープン
            sr = New StreamReader(PathSt, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Dim MsgCDstr As String = Nothing
            Dim Messagestr As String = Nothing

            ' ***** ファイルEOFまで１行ずつ処理する
            Do Until sr.EndOfStream      ' ***** ファイル終端までループ

                ' Each line is stored at the current counter, which goes up once per line whether
                ' or not the line is used.
                MessageFileStr(i) = sr.ReadLine

                '***** 画面ごとにデータセットに新規テーブルを追加
                If (Left(MessageFileStr(i), 1) = "[") Then
                    ' The table is named with the whole header line, brackets included (for
                    ' example "[FRM01]"), to match the name that GetMessage builds. A repeated
                    ' section name makes Tables.Add throw DuplicateNameException.
                    clsDefine._dtMessageTable = clsDefine._dtMessage.Tables.Add(MessageFileStr(i))
                    clsDefine._dtMessageTable.Columns.Add("MSG_CD", Type.GetType("System.String"))
                    clsDefine._dtMessageTable.Columns.Add("MESSAGE", Type.GetType("System.String"))

                    midasi = Right(MessageFileStr(i), MessageFileStr(i).Length - 1)
                    midasi = midasi.Replace("]", "")
                End If

                ' ***** MSG_がある行をデータセットに取り込む
                If 0 <= MessageFileStr(i).IndexOf("MSG_") Then

                    ' The code is taken to be exactly the first 7 characters and the text to start
                    ' at index 8, with index 7 as the separator. For example, "MSG_001=保存しました"
                    ' gives code "MSG_001" and text "保存しました". A matching line shorter than 8
                    ' characters makes Substring throw.
                    MsgCDstr = Left(MessageFileStr(i), 7)
                    Messagestr = MessageFileStr(i).Substring(8)

                    ' ***** NULL値の場合、データセットに格納しない
                    If (Messagestr <> Nothing) Then
                        dataMessageRow = clsDefine._dtMessageTable.NewRow
                        dataMessageRow("MSG_CD") = MsgCDstr
                        dataMessageRow("MESSAGE") = Messagestr

                        ' Rows go into the table of the most recent section header, so each code
                        ' belongs to the section above it.
                        clsDefine._dtMessageTable.Rows.Add(dataMessageRow)
                    End If
                End If

                i += 1

            Loop
            ' This closes the file after a normal read; the Close in Finally then does nothing
            ' more.
            sr.Close()

        Catch ex As Exception
            Throw ex

        Finally
            ' This covers early exits, such as a short MSG_ line or a duplicate section, where the
            ' Close after the loop is never reached.
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Sub

    ''' <summary>ファイルの行数取得</summary>
    ''' <param name="strPath">ファイルのフルパス</param>
    ''' <returns>行数</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileRow(ByVal strPath As String) As Long

        ' Counts lines by reading until Peek reports end of stream. An empty file gives 0, and a
        ' final line break adds no extra count.
        Dim strRow As Long = 0

        ' Opened with the reader's default encoding, unlike the Shift-JIS read that follows; only
        ' line breaks matter for the count.
        Using str As New System.IO.StreamReader(strPath)
            While str.Peek() >= 0
                str.ReadLine()
                strRow = strRow + 1

            End While
        End Using

        Return strRow

    End Function

    ''' <summary>メッセージ作成関数</summary>
    ''' <param name="strFrmID">呼ぶ元の画面ID</param>
    ''' <param name="strMessageID">MSGID</param>
    ''' <returns>メッセージ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMessage(ByVal strFrmID As String, _
                                      ByVal strMessageID As String, _
                                      Optional ByVal strCnv1 As String = "", _
                                      Optional ByVal strCnv2 As String = "", _
                                      Optional ByVal strCnv3 As String = "") As String

        Dim strMessage As String = Nothing
        ' The brackets are added so the name matches the table names that setMessageDataTable
        ' takes from the header lines.
        Dim TableName As String = "[" + strFrmID + "]"

        Try

            ' A missing table name returns Nothing rather than throwing. If the DataSet was never
            ' loaded, this line throws instead.
            Dim dtMessage As DataTable = clsDefine._dtMessage.Tables(TableName)

            If Not IsNothing(dtMessage) Then
                ' The filter matches the stored 7-character code exactly. If a code appears twice
                ' in a section, only the first row found is used.
                Dim SelectMessage() As DataRow = dtMessage.Select("MSG_CD = '" & strMessageID & "'")

                If SelectMessage.Count > 0 Then
                    ' MESSAGE is always set when a row is added, so CStr never sees a DBNull here.
                    strMessage = CStr(SelectMessage(0).Item("MESSAGE"))

                    ' Placeholders are replaced in order. For example, "$1を削除します$n$2" with "A" and
                    ' "B" becomes "Aを削除します", a CRLF, then "B". Unused arguments default to "", so
                    ' any placeholder left unfilled simply disappears.
                    strMessage = Replace(strMessage, "$1", strCnv1)
                    strMessage = Replace(strMessage, "$2", strCnv2)
                    strMessage = Replace(strMessage, "$3", strCnv3)
                    strMessage = Replace(strMessage, "$n", vbCrLf)

                Else
                    '対象メッセージが無い場合の文言
                    strMessage = ("メッセージファイルに" + TableName + strMessageID + "がありません。" + vbCrLf + vbCrLf + "メッセージファイルを更新してください。")
                End If
            Else
                '対象画面のメッセージが無い場合の文言
                strMessage = ("メッセージファイルに" + TableName + "がありません。" + vbCrLf + vbCrLf + "メッセージファイルを更新してください。")
            End If

        Catch ex As Exception
            Throw ex
        End Try


        ' The method always returns text: either the message or a note naming the missing section
        ' or code. Callers can therefore show the result without checking for Nothing.
        Return strMessage

    End Function

    ''' <summary>同一社員の他の申請がある場合に表示するメッセージを取得する</summary>
    ''' <param name="p_dtStateManage">申請管理データ</param>
    ''' <param name="p_bolGetCreditFlag">計上基準変更有無を取得するか</param>
    ''' <returns>申請メッセージ</returns>
    ''' <remarks></remarks>
    Public Shared Function getOtherApplyMessage(ByRef p_dtStateManage As DataTable, Optional ByVal p_bolGetCreditFlag As Boolean = True) As String

        ' Builds one line per distinct application. The de-duplication list keeps the order in
        ' which rows are first met.
        Dim sbMessage As New StringBuilder
        Dim alSerialNumber As New ArrayList
        Dim intSerialNumber As Integer
        Dim apply As String                 ' 申請区分
        Dim csv_file_name As String         ' ファイル名
        Dim credit_flag As String           ' 計上基準変更有
        Dim apply_title As String           ' 申請名

        Try
            For i As Integer = 0 To p_dtStateManage.Rows.Count - 1
                ' SERIAL_NUMBER must hold an integer string; an empty or non-numeric value makes
                ' CInt throw, and the exception is rethrown.
                intSerialNumber = CInt(p_dtStateManage.Rows(i)("SERIAL_NUMBER").ToString)
                '既に参照済の申請でない場合（必要な申請が複数ある場合に、一時保存などで複数の処理区分を含む場合、連番が同一であるため重複レコードなることを排除）
                If Not alSerialNumber.Contains(intSerialNumber) Then
                    ' The serial number is recorded before the limit check. After MSG_LINE_LIMIT
                    ' distinct numbers, later ones are counted and skipped without being written
                    ' out.
                    alSerialNumber.Add(intSerialNumber)

                    '最大件数まで格納
                    If alSerialNumber.Count <= MSG_LINE_LIMIT Then

                        ' Only the first row seen for each serial number supplies the kind and
                        ' file name; later duplicate rows are ignored.
                        apply = p_dtStateManage.Rows(i)("SYORI_KBN").ToString
                        '申請区分
                        apply_title = clsCommon.ConvCodeMaster("変更届", apply)

                        '申請ファイル名
                        csv_file_name = p_dtStateManage.Rows(i)("SHINSEI_CSV_FILE_NAME").ToString

                        ' When the caller asks not to read CREDIT_FLAG, "0" is passed, so the
                        ' table does not need that column.
                        credit_flag = "0"
                        If p_bolGetCreditFlag Then
                            credit_flag = p_dtStateManage.Rows(i)("CREDIT_FLAG").ToString
                        End If

                        ' The stored file name is joined with the suffix that
                        ' clsCsvCommon.getCsvFileName returns for this kind and flag.
                        csv_file_name = csv_file_name & clsCsvCommon.getCsvFileName(apply, credit_flag)

                        sbMessage.Append("・@ApplyKubun：@CsvFileName".Replace("@ApplyKubun", apply_title).Replace("@CsvFileName", csv_file_name))
                        sbMessage.Append(vbCrLf)    '改行
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

        ' Every line, including the last, ends with CRLF. An empty table gives an empty string.
        Return sbMessage.ToString

    End Function

End Class
