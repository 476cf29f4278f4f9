' Builds the print SQL for a report by choosing a per-report builder class from the report ID and
' returning that builder's text. getPrintSQL takes the last three characters of the ID and matches
' them against the REPORT_ID_ constants. Each matching case calls that report class's getPrintSQL
' with param1 and param2, which come from outside this method, and with strKey where the report
' accepts it.
Imports System.Text

Partial Public Class clsReportcommon

    '予算関連帳票

    ''' <summary>
    ''' 印刷SQL取得
    ''' </summary>
    ''' <param name="strREPORT_ID">帳票シリアルNO</param>
    Public Shared Function getPrintSQL(ByVal strREPORT_ID As String, Optional ByVal strKey As String = "") As String

        ' ret starts as an empty builder, so an ID whose suffix matches no case returns an empty
        ' string rather than Nothing.
        Dim ret As StringBuilder = New StringBuilder()

        Try

            ' Only the last three characters choose the report, so any leading part of the ID is
            ' ignored; Right returns the whole string when it is shorter than three characters.
            Select Case Right(strREPORT_ID, 3)
                Case REPORT_ID_08
                    '給付費公表帳票
                    ret = clsRpt080.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_11
                    ret = clsRpt110.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_14
                    '給付費集計表
                    ret = clsRpt140.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_161
                    ' This builder and the next two take a fourth argument, which is always passed
                    ' as an empty string here.
                    ret = clsRpt161.getPrintSQL(param1, param2, strKey, "")
                    Exit Select
                Case REPORT_ID_162
                    ret = clsRpt162.getPrintSQL(param1, param2, strKey, "")
                    Exit Select
                Case REPORT_ID_17
                    ret = clsRpt170.getPrintSQL(param1, param2, strKey, "")
                    Exit Select
                Case REPORT_ID_19
                    '利用者負担割合区分決定集計表
                    ret = clsRpt190.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_22
                    '介護報酬算定状況表
                    ret = clsRpt220.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_23
                    '認定調査状況に係る特記事項
                    ret = clsRpt230.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_261
                    '居宅介護支援の内訳サービス名別集計表
                    ret = clsRpt261.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_262
                    '介護予防支援の内訳サービス名別集計表
                    ret = clsRpt262.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_27
                    ret = clsRpt270.getPrintSQL(param1, param2, strKey)
                    Exit Select
                Case REPORT_ID_381
                    '地域支援給付費請求書内訳提出用紙
                    ret = clsRpt381.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_382
                    '地域支援給付費請求書内訳提出用紙
                    ret = clsRpt382.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_401
                    '訪問系給付費明細
                    ret = clsRpt401.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_402
                    ret = clsRpt402.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_431
                    '施設系給付
                    ret = clsRpt431.getPrintSQL(param1, param2)
                    Exit Select
                Case REPORT_ID_432
                    '施設系給付
                    ret = clsRpt432.getPrintSQL(param1, param2)
                    Exit Select
            End Select

        Catch ex As Exception

            ' Any error raised by a report builder reaches the caller, so no partial SQL is
            ' returned.
            Throw ex

        End Try

        Return ret.ToString()

    End Function


End Class
