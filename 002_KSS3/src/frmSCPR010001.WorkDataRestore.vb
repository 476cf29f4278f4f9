' Loads the performance-report data shown on this form from the school database file and overlays
' values saved in work tables. WorkDataSearch first runs a key query. Only when that query finds a
' row does it fill the dataset through DataSearch in search mode. It then copies the work-table
' amount and remarks onto the loaded rows. The connection is always closed, and trace log lines
' mark the start and end.
Imports ExtMethods.CSVExtensionMethods
Imports KSS3.clsDefine
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    '============================================================================
    '* 機能：定数宣言
    '============================================================================
    '表示モード
    Private Enum enDispMode
        eDefault = 0    '初期表示モード
        eSearch         '検索モード
        eDecide         '確定完了モード
        eDisp           '表示のみモード
        eRestore        '確定取消モード
        eCancel         '取消完了モード
    End Enum

    '終了コード
    Private Enum enEndCode
        eNormal = 0     '正常終了
        eAbnormal       '異常終了
        eCancel         'キャンセル
        eDataNone       'データなし
        eApplyNone      '申請なし
        eNotDecide      '未確定
        eOtherApply     '該当データあり(0001)
    End Enum

#Region "実績報告データ取得"

    ''' <summary>
    ''' 実績報告データ取得
    ''' </summary>
    ''' <param name="pDstData">取得データセット</param>
    ''' <returns> 0：正常 </returns>
    ''' <remarks></remarks>
    Private Function WorkDataSearch(ByRef pDstData As DataSet) As Integer
        Try
            Using cDBCmn As New clsDBCommon
                Try
                    clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataSearch：開始")
                    cDBCmn.Open(g_strSchoolFile)

                    Dim dtTemp As New DataTable
                    cDBCmn.Fill(CreateSQL_SearchWorkDataKey(), dtTemp)
                    ' When the key query returns no rows, pDstData is left untouched and the
                    ' function still returns 0.
                    If dtTemp.Rows.Count > 0 Then

                        ' DataSearch must run first, because the overlay below writes into rows
                        ' that it has already placed in pDstData.
                        DataSearch(cDBCmn, pDstData, enDispMode.eSearch)

                        Dim dtWorkKanendoSikyuInfo As New DataTable
                        ' APPLY_TIMES from the first key row selects the work record, and only the
                        ' first returned row is copied.
                        cDBCmn.Fill(CreateSQL_SelectWorkKanendoSikyuInfo(dtTemp(0)("APPLY_TIMES")), dtWorkKanendoSikyuInfo)
                        If dtWorkKanendoSikyuInfo.Rows.Count > 0 Then
                            ' This assumes DataSearch left at least one row in
                            ' T_KANENDO_SIKYU_INFO.
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("APPLY_KINGAKU") = dtWorkKanendoSikyuInfo(0)("APPLY_KINGAKU")
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("BIKOU") = dtWorkKanendoSikyuInfo(0)("BIKOU")
                        End If

                        Dim dtWorkKojinKoufuInfo As New DataTable
                        cDBCmn.Fill(CreateSQL_SelectWorkKojinKoufuInfo(dtTemp(0)("SCHOOL_SERIAL_NUMBER")), dtWorkKojinKoufuInfo)
                        For Each drKeyItem As DataRow In dtWorkKojinKoufuInfo.Rows
                            ' Rows are matched on CERTIFICATION_ID. A work row with no match is
                            ' skipped, and only the first match takes its BIKOU.
                            Dim drList() As DataRow = pDstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" & drKeyItem("CERTIFICATION_ID") & "'")
                            If drList.Count > 0 Then
                                drList(0)("BIKOU") = drKeyItem("BIKOU")
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' The rollback runs before the exception is rethrown, and the Finally block
                    ' closes the connection in both cases.
                    cDBCmn.Rollback()
                    Throw ex

                Finally
                    cDBCmn.Close()

                End Try
            End Using
        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataSearch：終了")

        End Try

        ' Success returns 0 whether or not data was found, so failures reach the caller only as
        ' exceptions.
        Return 0
    End Function

#End Region

End Class
