Imports System.Data.SQLite

''' <summary>
''' パラメータ付きSQL発行（値をSQL文に埋め込まずに渡す）
''' </summary>
''' <remarks>
''' 値は「@名前」で書いたSQL文と、名前と値の組で渡す。日付は datetime('now','localtime') と同じ
''' 「yyyy-MM-dd HH:mm:ss」の文字列で、Nothing と DBNull は NULL で渡す。
''' </remarks>
Partial Public Class clsDBCommon

#Region "パラメータ付きSQL 発行"

    ''' <summary>
    ''' パラメータ付きSELECT（開いているトランザクションがあれば、その中で読む）
    ''' </summary>
    ''' <param name="strSQL">SQL文</param>
    ''' <param name="dt">格納先テーブル</param>
    ''' <param name="dicParam">パラメータ（名前, 値）</param>
    Public Sub FillParam(ByVal strSQL As String, ByRef dt As DataTable, ByVal dicParam As Dictionary(Of String, Object))
        ' Builds its command through CreateParamCommand, so reads run inside any open transaction.
        ' Fill adds rows to the rows already in dt.
        Dim da As SQLiteDataAdapter = Nothing
        Try
            da = New SQLiteDataAdapter(CreateParamCommand(strSQL, dicParam))
            da.Fill(dt)

        Catch ex As Exception
            Throw ex
        Finally
            ' The log write sits in Finally, so the SQL text is logged on success and on failure.
            ' Parameter values are never logged.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ACCESS, strSQL, Nothing)
            If Not IsNothing(da) Then
                ' The adapter's command was created here, so it is disposed here along with the
                ' adapter.
                da.SelectCommand.Dispose()
                da.Dispose()
                da = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' パラメータ付き更新系SQL（開いているトランザクションがあれば、その中で実行する）
    ''' </summary>
    ''' <param name="strSQL">SQL文</param>
    ''' <param name="dicParam">パラメータ（名前, 値）</param>
    ''' <returns>処理件数</returns>
    Public Function ExecuteParam(ByVal strSQL As String, ByVal dicParam As Dictionary(Of String, Object)) As Integer
        Dim objCmd As SQLiteCommand = Nothing
        Try
            objCmd = CreateParamCommand(strSQL, dicParam)
            ' The result is the number of rows changed, as counted by ExecuteNonQuery.
            ExecuteParam = objCmd.ExecuteNonQuery()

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
    ''' コマンド作成（パラメータ設定）
    ''' </summary>
    Private Function CreateParamCommand(ByVal strSQL As String, ByVal dicParam As Dictionary(Of String, Object)) As SQLiteCommand
        Dim objCmd As SQLiteCommand

        ' Binding to the open transaction makes this command's work commit or roll back with it.
        If Not IsNothing(_objTran) Then
            objCmd = New SQLiteCommand(strSQL, _objConn, _objTran)
        Else
            objCmd = New SQLiteCommand(strSQL, _objConn)
        End If

        If Not IsNothing(dicParam) Then
            ' Keys are passed as given, so they must match the @names in the SQL. A Nothing
            ' dictionary adds no parameters.
            For Each kv As KeyValuePair(Of String, Object) In dicParam
                objCmd.Parameters.AddWithValue(kv.Key, ConvParamValue(kv.Value))
            Next
        End If

        Return objCmd
    End Function

    ''' <summary>
    ''' パラメータ値変換
    ''' </summary>
    Private Shared Function ConvParamValue(ByVal objValue As Object) As Object
        ' Nothing and DBNull both go to the database as NULL.
        If IsNothing(objValue) OrElse IsDBNull(objValue) Then
            Return DBNull.Value
        ElseIf TypeOf objValue Is Date Then
            ' The invariant culture fixes the text whatever the machine locale is. HH is the
            ' 24-hour clock, so 2 pm becomes 14.
            Return CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        ElseIf TypeOf objValue Is Decimal Then
            '整数はINTEGER、小数はREALで渡す
            If CDec(objValue) = Decimal.Truncate(CDec(objValue)) Then
                ' For example, 12.00 is passed as the Long 12, and 12.5 as the Double 12.5. A
                ' whole value outside the Long range makes CLng overflow.
                Return CLng(objValue)
            Else
                Return CDbl(objValue)
            End If
        Else
            ' Every other type is passed through unchanged.
            Return objValue
        End If
    End Function

#End Region

End Class
