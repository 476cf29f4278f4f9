' Runs a search and fills seven DataGridViews and a year combo from the shared dataset g_dstData.
' Load runs first and prepares shared state: it initialises the form, freezes the first column of
' dgvList6, caches the MONTH_GENDO value from funcGetGendoMasterData in g_strGendogaku and calls
' InitMakeTable. The search handler first asks for confirmation. It then clears every grid and the
' dataset and calls DataSearch to refill g_dstData. Only when T_JKSDAITYO_BASE has rows does it
' take an ID from getCertificationId and pass it to the combo and grid builders. Each handler logs
' its start and end and routes exceptions to clsCommon.subException.
Partial Public Class frmSCSS020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that Handles clauses can attach to them; in this file
    ''' only btnClose.Click and BtnSearch.Click are handled, besides the form's own Load.
    ''' </summary>
    Friend WithEvents dgvList1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblCertificationId As System.Windows.Forms.Label
    Friend WithEvents txtCertificationId As System.Windows.Forms.TextBox
    Friend WithEvents BtnSearch As System.Windows.Forms.Button
    Friend WithEvents dgvList2 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvList3 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' dgvList6 gets its column 0 frozen at load, so that column stays in view while the others
    ''' scroll sideways; reordering its columns changes which one is pinned.
    ''' </summary>
    Friend WithEvents dgvList6 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvList7 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNameKana As System.Windows.Forms.TextBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents dgvList5 As System.Windows.Forms.DataGridView
    Friend WithEvents btnCsvOut As System.Windows.Forms.Button
    Friend WithEvents lblNendo As System.Windows.Forms.Label
    Friend WithEvents cmbNendo As System.Windows.Forms.ComboBox
    Friend WithEvents dgvList4 As System.Windows.Forms.DataGridView
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStudentInfo As System.Windows.Forms.Label
    Friend WithEvents lblZankikan As System.Windows.Forms.Label
    Friend WithEvents lblGroupInfo As System.Windows.Forms.Label
    Friend WithEvents lblJukyuState As System.Windows.Forms.Label
    Friend WithEvents lblShinseiInfo As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GROUP_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column44 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' コンストラクタ（デザイナーの InitializeComponent を呼ぶ）
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: subInit, then sysInitialize, then the grid and limit setup, then
    ''' InitMakeTable. If any step throws, control jumps to subException and the later steps are
    ''' skipped. For example, a failing limit lookup leaves InitMakeTable uncalled and
    ''' g_strGendogaku not assigned here.
    ''' </summary>
    Private Sub frmSCSS020001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]frmSCSS020001_Load：開始")

            Call subInit()

            Call clsCommon.sysInitialize(Me)

            'dgvList6の先頭カラムを固定
            dgvList6.Columns(0).Frozen = True

            '限度額の取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only row 0 of the lookup is read, keyed by clsDefine._strSchoolShu and
            ' clsDefine._strSchoolCource. MONTH_GENDO is stored through ToString, so a DBNull
            ' value becomes an empty string.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString()

            ' Runs last, after the limit is cached, and is reached only if every earlier step
            ' succeeded.
            InitMakeTable()
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' Runs in Finally, so the end trace is written even after an exception has been
            ' reported.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]frmSCSS020001_Load：終了")
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnClose_Click：開始")

            ' The default button is Button2 (Cancel), so pressing Enter at the prompt does not
            ' close the form; only an explicit OK reaches Me.Close.
            If clsMsgCommon.funcShowMsgQuestion _
                (clsMsgCommon.GetMessage(FRM_ID, "MSG_008"), _
                 MessageBoxIcon.Question, _
                 MessageBoxButtons.OKCancel, _
                 MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnClose_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Confirms, resets all displayed data, searches and then fills the screen. The ID is declared
    ''' outside Try so that it exists across the branches.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click

        Dim strCertificationId As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnSearch_Click：開始")
            ''プログレスバー
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The progress display is already shown while this question is open. On Cancel nothing
            ' is cleared or searched, and Finally still hides the progress display.
            If clsMsgCommon.funcShowMsgQuestion _
             (clsMsgCommon.GetMessage(FRM_ID, "MSG_002"), _
              MessageBoxIcon.Question, _
              MessageBoxButtons.OKCancel, _
              MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ''データグリッドクリア
                dgvList1.Rows.Clear()
                ' All seven grids are emptied before the search, so no rows from an earlier search
                ' stay visible if DataSearch throws or finds nothing.
                dgvList2.Rows.Clear()
                dgvList3.Rows.Clear()
                dgvList4.Rows.Clear()
                dgvList5.Rows.Clear()
                dgvList6.Rows.Clear()
                dgvList7.Rows.Clear()

                ' Clear removes the rows of every table in the dataset, and AcceptChanges commits
                ' that removal. DataSearch therefore starts from empty tables with no pending
                ' changes.
                g_dstData.Clear()
                g_dstData.AcceptChanges()

                ' 一覧表示処理
                DataSearch(g_dstData)

                ' The table is looked up by name, so DataSearch must fill a table called
                ' T_JKSDAITYO_BASE. A count of zero shows MSG_003 instead of filling the grids.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then

                    strCertificationId = getCertificationId()
                    ' An empty ID after a non-empty result skips the combo and grid fill silently,
                    ' without the MSG_003 notice, and leaves the cleared grids empty. Otherwise
                    ' the combo is filled first and the grids second, both from the same ID.
                    If strCertificationId <> "" Then
                        '' コンボセットとDGVセット
                        MakeComboShoriNendoFromJksDaityoState(strCertificationId)
                        setDataGridView(strCertificationId)
                    End If
                Else
                    '０件の場合、メッセージを出力する。
                    Call clsMsgCommon.funcShowMsgInformation( _
                    clsMsgCommon.GetMessage(FRM_ID, "MSG_003"), _
                    MessageBoxIcon.Information, _
                    MessageBoxButtons.OK, _
                    MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ' Exceptions from clearing, searching or filling end up here, and the grids may then
            ' be left partly filled.
            Call clsCommon.subException(Me, ex)
        Finally
            ' Hides the progress display on every exit path, including Cancel and exceptions, to
            ' match the show call at the start.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnSearch_Click：終了")
        End Try

    End Sub
End Class
