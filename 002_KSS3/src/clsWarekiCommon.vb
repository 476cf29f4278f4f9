''' <summary>
''' 和暦変換共通クラス
''' 和暦マスター（M_WAREKI：clsCommon.setWarekiMaster で clsDefine._dtWarekiMaster に保持）から元号を求める。
''' </summary>
''' <remarks></remarks>
Public Class clsWarekiCommon

    ''' <summary>日付の書式（Gg:元号 Ry:元号略号 Yy:年 Mm:月 Dd:日）</summary>
    Public Enum enDateType As Integer
        ''' <summary>令和8年12月14日</summary>
        e01GgYyMmDd = 1
        ''' <summary>令和8年12月</summary>
        e02GgYyMm = 2
        ''' <summary>令和8年</summary>
        e03GgYy = 3
        ''' <summary>R8.12.14</summary>
        e11RyGgYyMmDd = 11
        ''' <summary>R8.12</summary>
        e12RyGgYyMm = 12
    End Enum

    ''' <summary>年の書式（Gan:元年表記）</summary>
    Public Enum enYearType As Integer
        ''' <summary>令和8年</summary>
        e02GanYaer = 2
        ''' <summary>令和8年度</summary>
        e03GanYaerDo = 3
    End Enum

    ''' <summary>
    ''' 日付を和暦文字列に変換する
    ''' </summary>
    ''' <param name="objDate">日付（Date または日付文字列）</param>
    ''' <param name="iType">書式</param>
    ''' <param name="bZero">True:月日・年を２桁ゼロ埋め</param>
    ''' <returns>和暦文字列（日付でない場合は空文字）</returns>
    Public Shared Function str2Wareki(ByVal objDate As Object, ByVal iType As enDateType, ByVal bZero As Boolean) As String
        ' Nothing, DBNull and any value IsDate rejects all return an empty string before the
        ' master is read.
        If objDate Is Nothing OrElse IsDBNull(objDate) OrElse Not IsDate(objDate) Then
            Return String.Empty
        End If
        Dim dt As Date = CDate(objDate)
        Dim row As DataRow = getWarekiRow(dt)
        ' A date earlier than every START_DATE in the master, or an empty master, finds no row and
        ' returns an empty string.
        If row Is Nothing Then
            Return String.Empty
        End If
        ' The era year counts calendar years, not elapsed ones. For example, a START_DATE in 2019
        ' and a date in 2026 give 2026 - 2019 + 1 = 8. Year 1 runs from the start date to December
        ' 31.
        Dim iYear As Integer = dt.Year - CDate(row("START_DATE")).Year + 1
        Dim fmt As String = If(bZero, "00", "0")

        ' The abbreviated formats return here. Every other value falls through to the era-name
        ' form below.
        Select Case iType
            Case enDateType.e11RyGgYyMmDd
                Return row("WAREKI_RYAKU").ToString & iYear.ToString(fmt) & "." & dt.Month.ToString(fmt) & "." & dt.Day.ToString(fmt)
            Case enDateType.e12RyGgYyMm
                Return row("WAREKI_RYAKU").ToString & iYear.ToString(fmt) & "." & dt.Month.ToString(fmt)
        End Select

        ' Year 1 prints as "元" only without padding. With bZero it prints as "01".
        Dim strRtn As String = row("WAREKI_NAME").ToString & If(iYear = 1 AndAlso Not bZero, "元", iYear.ToString(fmt)) & "年"
        If iType = enDateType.e01GgYyMmDd OrElse iType = enDateType.e02GgYyMm Then
            strRtn &= dt.Month.ToString(fmt) & "月"
        End If
        If iType = enDateType.e01GgYyMmDd Then
            strRtn &= dt.Day.ToString(fmt) & "日"
        End If
        Return strRtn
    End Function

    ''' <summary>
    ''' 西暦年（年度）を和暦の年（年度）に変換する。年の途中で改元した年は、その年の末日の元号とする。
    ''' </summary>
    ''' <param name="objYear">西暦年</param>
    ''' <param name="iType">書式</param>
    ''' <returns>和暦文字列（年でない場合は空文字）</returns>
    Public Shared Function str2YyWareki(ByVal objYear As Object, ByVal iType As enYearType) As String
        If objYear Is Nothing OrElse Not IsNumeric(objYear) Then
            Return String.Empty
        End If
        ' December 31 selects the era in force at year end. A year outside the Date range makes
        ' New Date throw ArgumentOutOfRangeException.
        Dim strRtn As String = str2Wareki(New Date(CInt(objYear), 12, 31), enDateType.e03GgYy, False)
        ' "度" is added only when the conversion produced text.
        If iType = enYearType.e03GanYaerDo AndAlso strRtn <> String.Empty Then
            strRtn &= "度"
        End If
        Return strRtn
    End Function

    ''' <summary>
    ''' 日付が属する元号の行を和暦マスターから取得する
    ''' </summary>
    Private Shared Function getWarekiRow(ByVal dt As Date) As DataRow
        Dim rowRtn As DataRow = Nothing
        For Each row As DataRow In clsDefine._dtWarekiMaster.Rows
            ' This keeps the latest START_DATE on or before dt, whatever the row order. For equal
            ' start dates, the strict comparison keeps the first row.
            If CDate(row("START_DATE")) <= dt AndAlso (rowRtn Is Nothing OrElse CDate(row("START_DATE")) > CDate(rowRtn("START_DATE"))) Then
                rowRtn = row
            End If
        Next
        Return rowRtn
    End Function

End Class
