' Restores a change-of-grant application's saved work data into a DataSet supplied by the caller.
' workDataSearch opens the school database file and reads the work application key. Only when a
' key row exists does it load the application through dataSearch in search mode. It then overlays
' the claim amount and remarks, per-person remarks and document number and date, read from work
' tables keyed by that first row's APPLY_TIMES or SCHOOL_SERIAL_NUMBER. On an error it rolls back
' and rethrows, and Close runs in a Finally block.
Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region " メンバー定数宣言 "
#End Region

#Region " メンバー変数宣言 "

#End Region

#Region " 列挙体定義 "

    '----------------------------------------------------------------------'
    '   処理内容　列挙体定義                                               '
    '----------------------------------------------------------------------'

    '処理モード
    Private Enum enDispMode

        eDefault = 0    '初期表示

        eSearch = 1     '検索ボタン押下
        eDecide = 2     '決定ボタン押下
        eDisp = 3       '帳票出力選択
        eCancel = 4     'キャンセルボタン押下

    End Enum

    '修了コード
    Private Enum enEndCode

        eNormal = 0
        eAbnormal = 1
        eCancel = 2                 'キャンセル

        ''' <summary>
        ''' eDataNone through eOtherApply take implicit values 3 to 6, continuing from eCancel = 2.
        ''' </summary>
        eDataNone                   '学校データ：該当データなし
        eApplyNone                  '学校データ：対象データなし
        eNotDecide                  '学校データ：未決定申請あり 
        eOtherApply                 '学校データ：他に申請中の同一種類の申請

    End Enum

#End Region

#Region " データの取得・検索処理 "

    '' <summary>
    ''　変更交付申請データを検索する処理
    '' <summary>
    '' <param name="pDstData">データセット</param>
    '' <returns>0:データ検索に成功, 1:データ検索に失敗</returns>
    '' <remarks></remarks>
    Private Function workDataSearch(ByRef pDstData As DataSet) As Integer
        Try
            '変更交付申請テーブルの検索
            Using clsDB As New clsDBCommon
                Try
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataSearch：開始")

                    clsDB.Open(g_strSchoolFile)

                    Dim dtT_WORK_APPLY As New DataTable
                    clsDB.Fill(CreateSQL_SearchWorkDataKey, dtT_WORK_APPLY)
                    ' With zero key rows nothing is overlaid, the method still returns 0, and
                    ' pDstData is left as passed.
                    If dtT_WORK_APPLY.Rows.Count > 0 Then

                        '変更交付申請情報を取得
                        dataSearch(clsDB, pDstData, enDispMode.eSearch)

                        '共済年度申請情報の取得
                        Dim dtT_KANENDO_SIKYU_INFO As New DataTable
                        ' Only row 0 of the key table is read, so extra key rows are ignored; the
                        ' writes below go to row 0 of pDstData tables that dataSearch is expected
                        ' to have filled.
                        clsDB.Fill(createSQL_SelectWorkKanendoSikyuInfo(dtT_WORK_APPLY(0)("APPLY_TIMES")), dtT_KANENDO_SIKYU_INFO)

                        '検索結果が存在すれば、取得データを作業テーブルに設定
                        If dtT_KANENDO_SIKYU_INFO.Rows.Count > 0 Then
                            'データテーブルの設定:請求額
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("APPLY_KINGAKU") = dtT_KANENDO_SIKYU_INFO(0)("APPLY_KINGAKU")
                            'データテーブルの設定:備考
                            pDstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("BIKOU") = dtT_KANENDO_SIKYU_INFO(0)("BIKOU")
                        End If

                        '個人向け交付情報の取得
                        Dim dtT_KOUFU_INFO As New DataTable
                        clsDB.Fill(createSQL_SelectWorkKojinKoufuInfo(dtT_WORK_APPLY(0)("SCHOOL_SERIAL_NUMBER")), dtT_KOUFU_INFO)

                        '検索結果が存在すれば、取得データを作業テーブルに設定
                        For Each drT_KOUFU_INFO As DataRow In dtT_KOUFU_INFO.Rows

                            ' The certification ID is placed between single quotes in the filter,
                            ' and only the first matching row's BIKOU is set; work rows with no
                            ' match are skipped.
                            Dim adrResult As DataRow() = pDstData.Tables("T_KOJINKOUFUINFO").Select( _
                                                            "CERTIFICATION_ID = '" & drT_KOUFU_INFO("CERTIFICATION_ID") & "'")

                            If adrResult.Count > 0 Then
                                '備考
                                adrResult(0)("BIKOU") = drT_KOUFU_INFO("BIKOU")
                            End If

                        Next


                        '交付情報の取得
                        Dim dtT_KOUFU_BUNSYO As New DataTable
                        clsDB.Fill(createSQL_SelectWorkKoufuInfo(dtT_WORK_APPLY(0)("APPLY_TIMES")), dtT_KOUFU_BUNSYO)

                        '検索結果が存在すれば、取得データを作業テーブルに設定
                        If dtT_KOUFU_BUNSYO.Rows.Count > 0 Then
                            'データテーブルの設定
                            pDstData.Tables("T_KOUFUINFO").Rows(0)("APPLY_BUNSYO_NO") = dtT_KOUFU_BUNSYO(0)("APPLY_BUNSYO_NO")
                            ' Both values land in row 0 of T_KOUFUINFO, and only when a work row
                            ' exists.
                            pDstData.Tables("T_KOUFUINFO").Rows(0)("APPLY_DAY") = dtT_KOUFU_BUNSYO(0)("APPLY_DAY")

                        End If

                    End If

                Catch exp As Exception
                    ' After the rollback the exception is rethrown, and the Finally block still
                    ' closes the connection before Using disposes it.
                    clsDB.Rollback()
                    Throw exp
                Finally
                    clsDB.Close()
                End Try
            End Using

            ' Failures reach the caller as exceptions, not as a return value.
            Return 0

        Catch exp As Exception
            Throw exp
        Finally
            ' The end trace is written even when an exception propagates.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataSearch：終了")
        End Try
    End Function

#End Region

#Region " 印刷 "

#End Region

End Class
