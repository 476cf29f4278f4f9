' Implements the screen events of a payment record inquiry form: loading, closing and searching.
' Load runs the shared initialisation, reads the monthly limit into the shared field
' g_strGendogaku and prepares the tables. Search clears all seven grids and the shared dataset
' g_dstData, refills it through DataSearch, then uses the certification ID from getCertificationId
' to build the fiscal-year combo and fill the grids. Each handler logs a start and end trace in
' Finally and sends any exception to clsCommon.subException, so errors never escape the event.
Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

    ' ============================================================================
    ' イベント定義
    ' ============================================================================
#Region "イベント定義"

    '------------------------------------------------------------------------------
    '　機能：フォーム起動処理
    '　引数：sender  : コントロールのインスタンスが入る
    '    　e       : イベントオブジェクトが入る
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub frmPRSS010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]frmPRSS010001_Load：開始", Nothing)


            ' Form-specific setup runs before the shared initialisation, and both run before the
            ' limit lookup and table setup below.
            Call subInit()


            Call clsCommon.sysInitialize(Me)
            'タイトル列数固定
            dgvList6.Columns(0).Frozen = True
            '限度額をグローバル変数へ編集月額(Column16)に表示向け
            '限度額のグローバル変数
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first returned row is read, and its MONTH_GENDO value is kept as a string.
            ' If this line throws, control goes to the Catch and InitMakeTable is not run.
            g_strGendogaku = g_drGendoMaster(0).Item("MONTH_GENDO").ToString()

            '使用する変数を宣言
            Call InitMakeTable()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]frmPRSS010001_Load：終了", Nothing)
        End Try
    End Sub


    ' ----------------------------------------------------------------
    ' 機能   : 閉じるボタン押下処理
    ' 引数   : sender : コントロールのインスタンスが入る
    '        : e : イベントオブジェクトが入る
    ' 戻り値 : なし
    ' ----------------------------------------------------------------
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnClose_Click：開始", Nothing)

            ' 終了確認ダイアログ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' Cancel is the default button, so the form closes only when OK is chosen
                ' explicitly.
                Me.Close()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnClose_Click：終了", Nothing)
        End Try
    End Sub


    ' ----------------------------------------------------------------
    ' 機能   : 検索ボタン押下処理
    ' 引数   : sender : コントロールのインスタンスが入る
    '        : e : イベントオブジェクトが入る
    ' 戻り値 : なし
    ' ----------------------------------------------------------------
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnSearch_Click：開始", Nothing)

            '''''''''''''''''''''''''''''''''''''''' プログレスバーを表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            '検索確認ダイアログ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' All seven grids are emptied before the search, so no rows from the previous
                ' result stay on screen when the new search finds nothing.
                dgvList1.Rows.Clear()
                dgvList2.Rows.Clear()
                dgvList3.Rows.Clear()
                dgvList4.Rows.Clear()
                dgvList5.Rows.Clear()
                dgvList6.Rows.Clear()
                dgvList7.Rows.Clear()


                '開始
                g_dstData.Clear()
                ' Committing right after Clear leaves the dataset with no rows and no pending
                ' changes before DataSearch refills it.
                g_dstData.AcceptChanges()


                '検索実行
                DataSearch(g_dstData)

                '検索結果が0件の場合は終了
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                Else
                    '該当データなし
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Exit Sub still runs the Finally block, so the progress bar is hidden and the
                    ' end log is written.
                    Exit Sub
                End If


                Dim strCertificationId As String = getCertificationId()

                ' With an empty ID, the combo and grids are not rebuilt and the grids stay empty
                ' from the clear above.
                If strCertificationId <> "" Then
                    ' The combo is built before the grid, and both use the same certification ID.
                    MakeComboShoriNendoFromJksDaityoState(strCertificationId)
                    setDataGridView(strCertificationId)
                End If
            End If
        Catch ex As Exception
            ' A cancelled dialog or an exception still reaches Finally, which hides the progress
            ' bar shown before the dialog.
            Call clsCommon.subException(Me, ex)

        Finally
            '''''''''''''''''''''''''''''''''''''''' プログレスバーを非表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnSearch_Click：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
