' Restores saved work-table entries into the application form's dataset. workDataSearch opens the
' school database and looks for a saved work key. If one exists, dataSearch loads the regular data
' in search mode, and then selected columns are overwritten with values read from the W_ work
' tables. The two SQL builders filter their table by the prefecture, school type, school, course
' and processing year held in clsDefine, plus the application round taken from the key row. The
' destination T_ tables must have rows after dataSearch, because the overwrites index row 0
' directly.
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form


#Region "申請処理の結果表示画面への遷移状態"
    ''' <summary>申請処理の結果表示画面への遷移状態</summary>
    ''' <remarks></remarks>
    Private Enum enDispMode As Integer
        ''' <summary>
        ''' The mode is passed to dataSearch to select how it loads data; within this code only
        ''' eSearch is used.
        ''' </summary>
        eDefault = 0            '通常
        eSearch = 1             '検索結果表示
        eDecide = 2             '新規決定、取消
        eDisp = 3               '全件表示
        eRestore = 4            '復元する
        eCancel = 5             '処理取消
    End Enum
#End Region

#Region "申請処理の終了区分"
    ''' <summary>交付申請処理の終了区分</summary>
    ''' <remarks></remarks>
    Private Enum enEndCode As Integer

        ''' <summary>
        ''' Members after eNormal take consecutive values, so eAbnormal is 1, eCancel is 2 and
        ''' eAfterKakutei is 7.
        ''' </summary>
        eNormal = 0               '通常
        eAbnormal                 '異常終了(予期せぬエラー)
        eCancel                   '処理取消

        eHenkouKoufu              '変更交付決定
        eJisseki                  '実績報告
        eOtherApply               '申請窓口変更申請
        eAfterApply               '事後申請
        eAfterKakutei             '事後交付決定

    End Enum
#End Region

#Region "作業テーブル(交付情報テーブル)の読み取り用SQL作成"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     作業テーブル(交付情報テーブル)の読み取り用SQL文を作成します。</summary>
    ''' 
    ''' <returns>
    '''     作成したSQL分</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private Function createSQL_SelectWorkKoufuInfo(iApplyTimes As Integer) As String
        Try

            Dim pBuilder As New System.Text.StringBuilder()

            ' Returns every column of the matching work rows. TARGET_YEAR is compared as a quoted
            ' literal, while APPLY_TIMES is embedded as a bare number, e.g. iApplyTimes 2 gives
            ' "AND (W_KOUFUINFO.APPLY_TIMES = 2)".
            pBuilder.AppendLine("SELECT ")
            pBuilder.AppendLine("  W_KOUFUINFO.* ")
            pBuilder.AppendLine("FROM ")
            pBuilder.AppendLine("  W_KOUFUINFO AS W_KOUFUINFO ")
            pBuilder.AppendLine("WHERE ")
            pBuilder.AppendLine("( ")
            pBuilder.AppendLine("       (W_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "') ")
            pBuilder.AppendLine("   AND (W_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "')")
            pBuilder.AppendLine("   AND (W_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "')")
            pBuilder.AppendLine("   AND (W_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "')")
            pBuilder.AppendLine("   AND (W_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            pBuilder.AppendLine("   AND (W_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            pBuilder.AppendLine(") ")

            ' Assigning to the function name sets the returned SQL text.
            createSQL_SelectWorkKoufuInfo = pBuilder.ToString


        Catch ex As Exception
            ' Any failure goes back to the caller, which handles it.
            Throw ex
        End Try

    End Function
#End Region

#Region "作業テーブル(過年度請求情報テーブル)の読み取り用SQL作成"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     作業テーブル(過年度請求情報テーブル)の読み取り用SQL文を作成します。</summary>
    ''' 
    ''' <returns>
    '''     作成したSQL分</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private Function createSQL_SelectWorkKanendoSikyuInfo(iApplyTimes As Integer) As String
        Try

            Dim pBuilder As New System.Text.StringBuilder()

            ' Uses the same filter as createSQL_SelectWorkKoufuInfo, but against the past-year
            ' claim work table.
            pBuilder.AppendLine("SELECT ")
            pBuilder.AppendLine("  W_KANENDO_SIKYU_INFO.* ")
            pBuilder.AppendLine("FROM ")
            pBuilder.AppendLine("  W_KANENDO_SIKYU_INFO AS W_KANENDO_SIKYU_INFO ")
            pBuilder.AppendLine("WHERE ")
            pBuilder.AppendLine("( ")
            pBuilder.AppendLine("       (W_KANENDO_SIKYU_INFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "') ")
            pBuilder.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "')")
            pBuilder.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "')")
            pBuilder.AppendLine("   AND (W_KANENDO_SIKYU_INFO.COURSE      = '" & clsDefine._strSchoolCource & "')")
            pBuilder.AppendLine("   AND (W_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            pBuilder.AppendLine("   AND (W_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            pBuilder.AppendLine(") ")

            createSQL_SelectWorkKanendoSikyuInfo = pBuilder.ToString


        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "作業テーブル検索処理"
    ''' <summary>
    ''' 作業テーブルデータ取得処理
    ''' </summary>
    ''' <returns>0:正常終了</returns>
    ''' <remarks></remarks>
    Private Function workDataSearch(ByRef pDstData As DataSet) As Integer
        Try
            ' Finally closes the connection on both paths before Using disposes it.
            Using pDb As New clsDBCommon

                Try
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataSearch：開始")

                    ' -------------------------------------------------------
                    ' ユーザーDBの設定
                    ' -------------------------------------------------------
                    pDb.Open(g_strSchoolFile)

                    '別の処に作成されているメソッドを利用
                    Dim pData As New DataTable
                    ' The key query is built elsewhere. A returned row means saved work data
                    ' exists; with zero rows pDstData is left untouched and 0 is still returned.
                    pDb.Fill(CreateSQL_SearchWorkDataKey, pData)
                    If pData.Rows.Count > 0 Then

                        '概要情報 の振り込み先情報の取得
                        dataSearch(pDb, pDstData, enDispMode.eSearch)


                        '対象者  の過年度請求情報の取得
                        Dim pKanendoSkyuData As New DataTable
                        ' The round number comes from the first key row. Only the first matching
                        ' work row is copied, and if none match the loaded values stay as they
                        ' are.
                        pDb.Fill(createSQL_SelectWorkKanendoSikyuInfo(pData(0).Item("APPLY_TIMES")), pKanendoSkyuData)

                        If pKanendoSkyuData.Rows.Count > 0 Then
                            ' Assumes dataSearch left at least one row in T_KANENDO_SIKYU_INFO;
                            ' otherwise Rows(0) throws and the outer handler rethrows.
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("APPLY_KINGAKU") = pKanendoSkyuData(0).Item("APPLY_KINGAKU")
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("BIKOU") = pKanendoSkyuData(0).Item("BIKOU")
                        End If


                        '従者      の個人交付情報の取得
                        Dim pKojinKoufuInfoData As New DataTable
                        ' Work personal rows are fetched by the key's school serial number and
                        ' matched to loaded rows by CERTIFICATION_ID. Only BIKOU is copied, and
                        ' only into the first match. Work rows with no loaded counterpart are
                        ' skipped.
                        pDb.Fill(createSQL_SelectWorkKojinKoufuInfo(pData(0).Item("SCHOOL_SERIAL_NUMBER")), pKojinKoufuInfoData)
                        For Each r As DataRow In pKojinKoufuInfoData.Rows
                            Dim pKojinKoufuRow As DataRow()
                            pKojinKoufuRow = pDstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" & r.Item("CERTIFICATION_ID") & "'")
                            If pKojinKoufuRow.Count > 0 Then
                                pKojinKoufuRow(0).Item("BIKOU") = r.Item("BIKOU")
                            End If
                        Next


                        '概要情報 の申請文書番号、申請日の取得
                        Dim pDtTmp As New DataTable
                        ' Fetches the application document number and date for the same round,
                        ' overwriting only those two columns in T_KOUFUINFO row 0.
                        pDb.Fill(createSQL_SelectWorkKoufuInfo(pData(0).Item("APPLY_TIMES")), pDtTmp)
                        If pDtTmp.Rows.Count > 0 Then
                            pDstData.Tables("T_KOUFUINFO").Rows(0).Item("APPLY_BUNSYO_NO") = pDtTmp(0).Item("APPLY_BUNSYO_NO")
                            pDstData.Tables("T_KOUFUINFO").Rows(0).Item("APPLY_DAY") = pDtTmp(0).Item("APPLY_DAY")
                        End If

                    End If

                Catch ex As Exception
                    '例外が発生した時の処理
                    pDb.Rollback()
                    ' Rollback runs before the exception is rethrown, and the inner Finally still
                    ' closes the connection.
                    Throw ex
                Finally
                    ' 切断
                    pDb.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw ex
        Finally
            ' The end trace is written on both success and failure, so every start entry has a
            ' matching end entry.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataSearch：終了")
        End Try

        ' Success is always reported as 0; failures surface only as exceptions, never as a return
        ' code.
        Return 0
    End Function
#End Region

End Class
