' Appends timestamped lines to dated log files and deletes files past their retention, using the
' log settings held in clsDefine's Shared fields. WriteLog picks target files from the log type
' and each kind's on/off mode. It then appends the message, plus exception text when given, in
' Shift-JIS to one file per enabled kind. DeleteLog scans the same folder and removes each enabled
' kind's files dated on or before its cutoff. Both methods read the settings on every call and
' swallow all exceptions, so failures never reach the caller.
Imports System.IO

''' <summary>
''' All members are Shared and keep no state of their own. Each file is opened and closed for every
''' line, with no locking around it.
''' </summary>
Public Class clsLogCommon

    ''' <summary>
    ''' ログの書込
    ''' </summary>
    ''' <param name="LogType">トレースログ はTrace ,　エラーログはError ,　アクセスログはAccess</param>
    ''' <param name="LogMsg">ログメッセージ</param>
    Public Shared Sub WriteLog(ByVal LogType As clsDefine.enmLogType, ByVal LogMsg As String, Optional ByVal exp As System.Exception = Nothing)

        ' One call can set two flags. A LOG_TRACE call marks the trace file and, when debug mode
        ' is on, the debug file too, so the same line lands in both trace-yyyy-MM-dd.log and
        ' debug-yyyy-MM-dd.log.
        Dim logFlagDebug As Boolean
        Dim logFlagTrace As Boolean
        Dim logFlagError As Boolean
        Dim logFlagAccess As Boolean

        Try
            logFlagDebug = False
            logFlagTrace = False
            logFlagError = False
            logFlagAccess = False

            ' LOG_ST and LOG_END share LOG_TRACE's value and enter this branch. A type value
            ' matching none of the four branches leaves all flags False, so nothing is written.
            If LogType = clsDefine.enmLogType.LOG_TRACE Then
                If clsDefine._intConfLogMode = clsDefine.enmOutputLog.LOG_YES Then
                    logFlagTrace = True
                End If
                If clsDefine._intConfDebugLogMode = clsDefine.enmOutputLog.LOG_YES Then
                    logFlagDebug = True
                End If
            ElseIf LogType = clsDefine.enmLogType.LOG_ERROR Then
                If clsDefine._intConfErrorLogMode = clsDefine.enmOutputLog.LOG_YES Then
                    logFlagError = True
                End If
            ElseIf LogType = clsDefine.enmLogType.LOG_ACCESS Then
                If clsDefine._intConfAccessLogMode = clsDefine.enmOutputLog.LOG_YES Then
                    logFlagAccess = True
                End If
            ElseIf LogType = clsDefine.enmLogType.LOG_DEBUG Then
                If clsDefine._intConfDebugLogMode = clsDefine.enmOutputLog.LOG_YES Then
                    logFlagDebug = True
                End If
            End If

            'いずれかのLOG出力区分が"出力する"の場合処理を行う
            If logFlagTrace Or logFlagError Or logFlagAccess Or logFlagDebug Then
                Dim strMsg As String
                Dim objStreamWriter As System.IO.StreamWriter = Nothing

                '出力先フォルダが存在しない場合、終了
                If System.IO.Directory.Exists(clsDefine._strConfLogSaveFolder) = False Then
                    ' Exit Try skips the rest of the outer Try. The folder is never created here,
                    ' so while it is missing or unset, every call writes nothing.
                    Exit Try
                End If

                'ログファイルパス格納用のListを生成
                Dim arrayLogFilePath As ArrayList
                arrayLogFilePath = New ArrayList
                Dim currentTime As Date
                ' The time is taken once, so every file written in this call, and the timestamp
                ' inside each line, use the same instant. A call at the last moment of a day
                ' therefore cannot split its line across two dated files.
                currentTime = Now

                If logFlagTrace Then
                    ' Names are prefix, date and extension, as in folder\trace-yyyy-MM-dd.log.
                    ' DeleteLog relies on this exact shape to read the date back out of the name.
                    arrayLogFilePath.Add(Path.Combine(clsDefine._strConfLogSaveFolder, clsDefine.clsLogFileName.LOG_FILE_NAME_TRACE & currentTime.ToString("yyyy-MM-dd") & clsDefine.clsLogFileName.LOG_FILE_EXTENSION))
                End If
                If logFlagError Then
                    arrayLogFilePath.Add(Path.Combine(clsDefine._strConfLogSaveFolder, clsDefine.clsLogFileName.LOG_FILE_NAME_ERROR & currentTime.ToString("yyyy-MM-dd") & clsDefine.clsLogFileName.LOG_FILE_EXTENSION))
                End If
                If logFlagAccess Then
                    arrayLogFilePath.Add(Path.Combine(clsDefine._strConfLogSaveFolder, clsDefine.clsLogFileName.LOG_FILE_NAME_ACCESS & currentTime.ToString("yyyy-MM-dd") & clsDefine.clsLogFileName.LOG_FILE_EXTENSION))
                End If
                If logFlagDebug Then
                    arrayLogFilePath.Add(Path.Combine(clsDefine._strConfLogSaveFolder, clsDefine.clsLogFileName.LOG_FILE_NAME_DEBUG & currentTime.ToString("yyyy-MM-dd") & clsDefine.clsLogFileName.LOG_FILE_EXTENSION))
                End If

                ' The message is the same for every path; it is rebuilt once per file only because
                ' it is assembled inside the loop.
                For i As Integer = 0 To arrayLogFilePath.Count - 1
                    'ログメッセージの作成
                    strMsg = String.Empty

                    ' The separator is the full-width bar "｜", not the ASCII "|", so anything that
                    ' splits these lines must use that character.
                    strMsg = currentTime.ToString("yyyy-MM-dd HH:mm:ss") & "｜" & LogMsg

                    If IsNothing(exp) = False Then
                        ' Exception.ToString adds the type, message and stack trace starting on
                        ' the next line, so one entry can span several lines.
                        strMsg = strMsg & vbCrLf & exp.ToString
                    End If

                    'ログファイルへのアクセス
                    objStreamWriter = Nothing

                    Try
                        ' Opening with append set to True creates the file if it is missing and
                        ' adds to it otherwise. A failure opening or writing one file is swallowed
                        ' by the Catch below, and the loop goes on to the next file.
                        objStreamWriter = New System.IO.StreamWriter(CType(arrayLogFilePath(i), String), True, System.Text.Encoding.GetEncoding("Shift-JIS"))
                        objStreamWriter.WriteLine(strMsg)

                    Catch ex As Exception
                    Finally

                        ' Close runs in Finally, so the file handle is released even when
                        ' WriteLine throws, and the next call does not find the file still held.
                        If IsNothing(objStreamWriter) = False Then
                            objStreamWriter.Close()
                            objStreamWriter = Nothing
                        End If

                    End Try
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ログの削除
    ''' </summary>
    Public Shared Sub DeleteLog()
        Try
            '出力先フォルダが存在しない場合、終了
            If System.IO.Directory.Exists(clsDefine._strConfLogSaveFolder) = False Then
                ' As in WriteLog, a missing folder ends the method with nothing deleted.
                Exit Try
            End If

            ' Each of the four sections runs only while its kind's output mode is on, so turning a
            ' mode off also stops cleanup of that kind's existing files. Trace files use the
            ' general _intConfLogMode and _intConfLogSaveDay.
            If clsDefine._intConfLogMode = clsDefine.enmOutputLog.LOG_YES Then
                ' IsNumeric of an Integer is always True, so only the non-negative check filters
                ' anything. A negative retention skips deletion for this kind.
                If IsNumeric(clsDefine._intConfLogSaveDay) _
                    AndAlso (0 <= clsDefine._intConfLogSaveDay) Then
                    Dim today As String
                    ' The cutoff is retention plus one day back from today. With a retention of 7
                    ' on day D, the cutoff is D−8, so files dated D−8 or earlier are deleted and
                    ' D−7 through D stay, eight days in all. A retention of 0 keeps only today.
                    today = (DateAdd(DateInterval.Day, -(clsDefine._intConfLogSaveDay + 1), Now())).ToString("yyyy-MM-dd")

                    Dim file As String
                    Dim filename As String
                    ' "*.log" returns every kind of log file. After removing "trace-" and ".log",
                    ' only trace names leave a bare date; a name like "error-yyyy-MM-dd" fails
                    ' IsDate and is skipped.
                    For Each file In System.IO.Directory.GetFiles(clsDefine._strConfLogSaveFolder, "*.log")
                        filename = String.Empty
                        filename = Path.GetFileName(file)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_NAME_TRACE, String.Empty)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_EXTENSION, String.Empty)

                        If IsDate(filename) Then
                            ' DateDiff is at least 0 when the file's date is on or before the
                            ' cutoff, so the cutoff day itself is deleted.
                            If DateDiff(DateInterval.Day, CDate(filename), CDate(today)) >= 0 Then
                                ' A delete that throws, for example on a file still held open,
                                ' jumps to the outer Catch and ends the whole method, leaving
                                ' later files and later kinds unchecked.
                                System.IO.File.Delete(file)
                            End If
                        End If
                    Next
                End If
            End If

            ' Same steps for access logs, keyed by the access mode and its own retention.
            If clsDefine._intConfAccessLogMode = clsDefine.enmOutputLog.LOG_YES Then
                If IsNumeric(clsDefine._intConfAccessLogSaveDay) _
                    AndAlso (0 <= clsDefine._intConfAccessLogSaveDay) Then
                    Dim today As String
                    today = (DateAdd(DateInterval.Day, -(clsDefine._intConfAccessLogSaveDay + 1), Now())).ToString("yyyy-MM-dd")

                    Dim file As String
                    Dim filename As String
                    For Each file In System.IO.Directory.GetFiles(clsDefine._strConfLogSaveFolder, "*.log")
                        filename = String.Empty
                        filename = Path.GetFileName(file)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_NAME_ACCESS, String.Empty)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_EXTENSION, String.Empty)

                        If IsDate(filename) Then
                            If DateDiff(DateInterval.Day, CDate(filename), CDate(today)) >= 0 Then
                                System.IO.File.Delete(file)
                            End If
                        End If
                    Next
                End If
            End If

            ' Same steps for error logs, keyed by the error mode and its own retention.
            If clsDefine._intConfErrorLogMode = clsDefine.enmOutputLog.LOG_YES Then
                If IsNumeric(clsDefine._intConfErrorLogSaveDay) _
                    AndAlso (0 <= clsDefine._intConfErrorLogSaveDay) Then
                    Dim today As String
                    today = (DateAdd(DateInterval.Day, -(clsDefine._intConfErrorLogSaveDay + 1), Now())).ToString("yyyy-MM-dd")

                    Dim file As String
                    Dim filename As String
                    For Each file In System.IO.Directory.GetFiles(clsDefine._strConfLogSaveFolder, "*.log")
                        filename = String.Empty
                        filename = Path.GetFileName(file)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_NAME_ERROR, String.Empty)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_EXTENSION, String.Empty)

                        If IsDate(filename) Then
                            If DateDiff(DateInterval.Day, CDate(filename), CDate(today)) >= 0 Then
                                System.IO.File.Delete(file)
                            End If
                        End If
                    Next
                End If
            End If

            ' Same steps for debug logs. These files also hold the trace-type lines copied by
            ' WriteLog, which are removed on the debug retention rather than the trace one.
            If clsDefine._intConfDebugLogMode = clsDefine.enmOutputLog.LOG_YES Then
                If IsNumeric(clsDefine._intConfDebugLogSaveDay) _
                    AndAlso (0 <= clsDefine._intConfDebugLogSaveDay) Then
                    Dim today As String
                    today = (DateAdd(DateInterval.Day, -(clsDefine._intConfDebugLogSaveDay + 1), Now())).ToString("yyyy-MM-dd")

                    Dim file As String
                    Dim filename As String
                    For Each file In System.IO.Directory.GetFiles(clsDefine._strConfLogSaveFolder, "*.log")
                        filename = String.Empty
                        filename = Path.GetFileName(file)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_NAME_DEBUG, String.Empty)
                        filename = Replace(filename, clsDefine.clsLogFileName.LOG_FILE_EXTENSION, String.Empty)

                        If IsDate(filename) Then
                            If DateDiff(DateInterval.Day, CDate(filename), CDate(today)) >= 0 Then
                                System.IO.File.Delete(file)
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
