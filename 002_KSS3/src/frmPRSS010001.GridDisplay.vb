' Code-behind for the payment-record inquiry form: it builds an in-memory DataSet, fills it from
' the school database, and shows one certification ID's record across several grids. InitMakeTable
' must run first, because it creates the eight empty tables in g_dstData that DataSearch fills and
' that setDataGridView filters by certification ID. The grids and g_dstData are shared state
' between these steps. The clear, CSV and year-combo handlers all work from the record shown in
' the first row of dgvList1, which setDataGridView writes.
#Region "外部参照"
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SQLite
Imports System.IO
#End Region

Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

#Region "定数"

#End Region
#Region "変数"
#End Region

#Region "ボタンイベント"
    ''' <summary>
    ''' クリアボタンの処理
    ''' </summary>
    ''' <param name="sender">呼び出し元の情報を格納したオブジェクト</param>
    ''' <param name="e">イベント時の情報を格納したオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnClear_Click：開始", Nothing)

            ' The progress indicator is hidden in the Finally block, so it goes away whether the
            ' user confirms, cancels or an exception occurs.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージを表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' DataSet.Clear removes the rows of every table but keeps their schemas, so a
                ' later DataSearch can refill g_dstData without calling InitMakeTable again;
                ' AcceptChanges then leaves no pending row changes.
                g_dstData.Clear()
                g_dstData.AcceptChanges()

                ' All seven grids are emptied here, whereas setDataGridView clears only grids 1,
                ' 2, 3 and 7 itself.
                dgvList1.Rows.Clear()
                dgvList2.Rows.Clear()
                dgvList3.Rows.Clear()
                dgvList4.Rows.Clear()
                dgvList5.Rows.Clear()
                dgvList6.Rows.Clear()
                dgvList7.Rows.Clear()

                txtCertificationId.Text = ""    '認定ＩＤをクリアする
                txtName.Text = ""   '氏名をクリアする
                txtNameKana.Text = ""   '氏名カナをクリアする
                ' Index 0 exists because subInit filled cmbStatus and pointed it at its first
                ' remaining entry, so this restores the same starting selection.
                cmbStatus.SelectedIndex = 0 'ステータスをクリアする
                ' The grids are already empty at this point, so if clearing the items raises
                ' SelectedIndexChanged, cmbNendo_SelectedIndexChanged sees no rows in dgvList1 and
                ' does not redraw anything.
                cmbNendo.Items.Clear()  '年度をクリアする
                cmbNendo.Tag = Nothing
            End If
        Catch ex As Exception
            ' Any failure during the confirmation or reset is passed to the shared exception
            ' routine with this form as the owner.
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnClear_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the currently displayed record to CSV, but only when dgvList1 has a row and the user
    ''' confirms with OK; otherwise it shows the no-data message or does nothing.
    ''' </summary>
    Private Sub btnCsvOut_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click
        ' The ID comes from cell 0 of row 0 in dgvList1, which is the certification ID column that
        ' setDataGridView writes first.
        Dim strDispCertificationId As String = ""
        ' strNendo starts as Nothing and is handed to clsCsvCommon.funcMakeCSVFileName before it
        ' is used as the file name prefix.
        Dim strNendo As String = Nothing
        Dim strTmpDirPath As String = Nothing
        Dim strCsvFileName As String = Nothing
        Dim strCsvTmpFilePath As String = Nothing
        Dim ds As New DataSet
        ' The path is built as clsDefine._strConfCsvOutFolder, then the "00_学校情報" folder, then
        ' strNendo followed by "_search-ShikyuJisseki.csv". For example, a prefix P gives
        ' <folder>\00_学校情報\P_search-ShikyuJisseki.csv. That path and the displayed ID are then
        ' passed to CsvFileOut.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnCsvOut_Click：開始", Nothing)
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'データが存在する場合
            If dgvList1.Rows.Count > 0 Then
                ' 「CSV出力しますか？」
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                    'ファイル名を作成する
                    Call clsCsvCommon.funcMakeCSVFileName(strNendo)
                    ''ファイル名称設定
                    strCsvFileName = strNendo & "_search-ShikyuJisseki.csv"
                    'ファイルの格納先パスを作成
                    strTmpDirPath = Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")
                    'CSVファイルのパスを作成
                    strCsvTmpFilePath = Path.Combine(strTmpDirPath, strCsvFileName)
                    '表示部分の認定ID取得
                    strDispCertificationId = dgvList1.Rows(0).Cells(0).Value
                    'CSVファイルの出力処理
                    CsvFileOut(strCsvTmpFilePath, strDispCertificationId)

                    '情報メッセージを表示
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' 「検索条件を満たすデータがありませんでした。」を表示する
                Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ' On any failure, the CSV-failure message is shown first, and then the exception goes
            ' to the shared handler, so the user sees both in that order.
            Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Call clsCommon.subException(Me, ex)
        Finally
            ' This runs after a completed export, a cancel, the no-data message or a failure
            ' alike.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]btnCsvOut_Click：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "一覧選択"
    ''' <summary>
    ''' Redraws the year-dependent part of the display for the record currently shown, whenever the
    ''' year selection changes, whether the user or the code changed it.
    ''' </summary>
    Private Sub cmbNendo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNendo.SelectedIndexChanged
        Dim strCertificationId As String '認定ID
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]cmbNendo_SelectedIndexChanged：開始", Nothing)
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' When no record is displayed there is no certification ID to redraw, so the change is
            ' ignored.
            If dgvList1.Rows.Count > 0 Then
                '一覧の一番上部に表示されている認定IDを取得
                strCertificationId = dgvList1.Rows(0).Cells(0).Value.ToString
                '選択された年度の実績表示
                setDataGridViewDispNendo(strCertificationId)
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
            ' Returning from the Catch block still runs the Finally block, so the progress
            ' indicator is hidden and the end is logged.
            Return
        Finally
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]cmbNendo_SelectedIndexChanged：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "サブルーチン"
    ''' <summary>
    ''' コントロール変数の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Prepares the form before any data is loaded: it maximizes the window, initializes all
        ' seven grids, shows the school name and builds the status combo.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]subInit：開始", Nothing)

            Me.WindowState = FormWindowState.Maximized

            ' Each grid is passed to clsCommon.dgvInitialize with the same argument 1.
            Call clsCommon.dgvInitialize(dgvList1, 1) '支給状態
            Call clsCommon.dgvInitialize(dgvList2, 1) '認定情報
            Call clsCommon.dgvInitialize(dgvList3, 1) '実績
            Call clsCommon.dgvInitialize(dgvList4, 1)
            Call clsCommon.dgvInitialize(dgvList5, 1)
            Call clsCommon.dgvInitialize(dgvList6, 1) '認定情報
            Call clsCommon.dgvInitialize(dgvList7, 1) '更新情報

            '学校名設定
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            'ステータスコンボ作成
            Call clsCommon.MakeComboCodeMaster(cmbStatus, C_CATEGORY_STATUS, True)
            '削除データと給付停止のフラグを除外する
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "0"))
            ' cmbStatus.Tag holds an ArrayList of codes next to the displayed names, so codes "0"
            ' and "70" are removed from both the Items and the Tag list, keeping the two lists the
            ' same length and order.
            DirectCast(cmbStatus.Tag, ArrayList).Remove("0")
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "70"))
            DirectCast(cmbStatus.Tag, ArrayList).Remove("70")
            ' The combo starts on the first entry left after the two removals, and btnClear_Click
            ' later resets it to this same index.
            cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            ' Errors are passed back to the caller, so the form's startup code decides how an
            ' initialization failure is handled.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データテーブル作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        ' Replaces g_dstData with a new DataSet of eight empty tables whose columns are read from
        ' the school database file g_strSchoolFile. Each table gains a Decimal ROW_ID column, and
        ' T_JKSDAITYO_BASE also gains a Decimal STATUS column. Tables are later found by these
        ' database table names.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]InitMakeTable：開始", Nothing)

            ' Any data loaded earlier is dropped here, so this must run before DataSearch and
            ' setDataGridView.
            g_dstData = New DataSet

            '学校DBの実績台帳_基本テーブルをコピー
            Dim dtJissekidaityoBase As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")  '実績台帳_基本
            ' Columns.Add throws DuplicateNameException if the schema already has a column with
            ' the same name, so the database tables must not already contain ROW_ID or STATUS.
            dtJissekidaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID
            dtJissekidaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal")) 'ステータス

            '学校DBから申請情報テーブルを取得
            Dim dtShinseiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")  '申請情報
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            '学校DBからT_JKSDAITYO_DETAILをコピー
            Dim dtJksdaityoDetail As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")  '実績台帳_明細
            dtJksdaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            '学校DBから実績台帳_収入テーブルを取得
            Dim dtJksdaityoSyunyu As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_SYUNYU")  '実績台帳_収入
            dtJksdaityoSyunyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            '学校DBからT_GROUP_INFOをコピー
            Dim dtGroupInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")  'グループ情報
            dtGroupInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            '学校DBからT_JKSDAITYO_STATEをコピー
            Dim dtJksdaityoState As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")  '実績台帳_状態
            dtJksdaityoState.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID


            '学校DBから給付停止テーブルを取得
            Dim dtJksdaityoTeishi As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")  '給付停止
            dtJksdaityoTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            '学校DBから加算テーブルを取得
            Dim dtJksdaityoKasan As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")  '加算
            ' All eight tables are added only after every schema read has succeeded; a failure
            ' partway leaves g_dstData as an empty DataSet.
            dtJksdaityoKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) '行ID

            ' ---テーブルをデータセットに追加 -- 
            '実績台帳_基本
            g_dstData.Tables.Add(dtJissekidaityoBase)
            ' 申請情報
            g_dstData.Tables.Add(dtShinseiInfo)
            '実績台帳_明細
            g_dstData.Tables.Add(dtJksdaityoDetail)
            ' 実績台帳_収入
            g_dstData.Tables.Add(dtJksdaityoSyunyu)
            ' グループ情報
            g_dstData.Tables.Add(dtGroupInfo)
            ' 実績台帳_状態
            g_dstData.Tables.Add(dtJksdaityoState)
            '給付停止
            g_dstData.Tables.Add(dtJksdaityoTeishi)
            '加算
            g_dstData.Tables.Add(dtJksdaityoKasan)

        Catch ex As Exception
            ' The exception goes back to the caller, and the end-of-method log entry is still
            ' written by Finally.
            Throw (ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]InitMakeTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データ検索処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet)
        ' Opens the school database once and fills each of the eight tables in p_dstData with the
        ' result of its CreateSQL_ builder, each called with False. The tables must already exist
        ' under these names, as InitMakeTable creates them.
        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]DataSearch：開始", Nothing)

                'DB接続
                db.Open(g_strSchoolFile)

                '実績台帳_基本
                db.Fill(CreateSQL_SelectJksDaityo_Base(False), p_dstData.Tables("T_JKSDAITYO_BASE"))
                '申請情報
                db.Fill(CreateSQL_SelectShinseiInfo(False), p_dstData.Tables("T_SHINSEIINFO"))
                '実績台帳_明細
                db.Fill(CreateSQL_SelectJksDaityo_Detail(False), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                '実績台帳_収入
                db.Fill(CreateSQL_SelectJksDaityo_Syunyu(False), p_dstData.Tables("T_JKSDAITYO_SYUNYU"))
                'グループ情報
                db.Fill(CreateSQL_SelectGroupInfo(False), p_dstData.Tables("T_GROUP_INFO"))
                '実績台帳_状態
                db.Fill(CreateSQL_SelectJksDaityo_State(False), p_dstData.Tables("T_JKSDAITYO_STATE"))
                '実績台帳_給付停止
                db.Fill(CreateSQL_SelectJksDaityo_Teishi(False), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                '実績台帳_加算
                db.Fill(CreateSQL_SelectJksDaityo_Kasan(False), p_dstData.Tables("T_JKSDAITYO_KASAN"))

            Catch ex As Exception
                Throw ex
            Finally
                ' The connection is closed in Finally even when a Fill fails partway; tables
                ' filled before the failure keep their rows. The Using block then disposes db.
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]DataSearch：終了", Nothing)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' データグリッドにデータセット
    ''' </summary>
    ''' <param name="p_strCertificationId">認定ID</param>
    ''' <remarks></remarks>
    Private Sub setDataGridView(ByVal p_strCertificationId As String)
        ' Despite the variable names, drJiDetail holds the T_JKSDAITYO_BASE rows and drGendo holds
        ' the T_JKSDAITYO_DETAIL rows for the ID.
        Dim drJiDetail() As DataRow         '実績台帳基本
        Dim drJiSyunyu() As DataRow         '実績台帳収入
        Dim drShinsei() As DataRow          '申請情報
        Dim drGendo() As DataRow            '実績台帳明細
        Dim drTeishi() As DataRow            '給付停止
        Dim strTannisei As String = ""
        Dim i As Integer                    'カウンタ
        Dim strYearMonth As String = ""     '年月
        Dim strNinteiKahi As String = ""    '認定可否名称
        Dim strSetaiZenhan As String = ""   '世帯前半
        Dim strSetaiKohan As String = ""    '世帯後半
        Dim strGuardian1 As String = ""     '保護者１所得確認
        Dim strGuardian2 As String = ""     '保護者１所得
        Dim strKasanName As String = ""     '加算
        Dim strGuardian3 As String = ""     '保護者２所得確認
        Dim strGuardian4 As String = ""     '保護者２所得
        Dim strShinseiShinaiHito As String = ""     '申請しない人
        ' intCreditFlag holds the base row's CREDIT_FLAG and is passed to getColumnTannisei and
        ' CheckTannisei to choose what the credit-related columns show.
        Dim intCreditFlag As Integer
        Dim strSerialNumber As String '通し番号

        ' The ID must have at least one T_JKSDAITYO_BASE row, since drJiDetail(0) is read without
        ' a length check. With no match, an IndexOutOfRangeException reaches the Catch block and
        ' is passed to the caller.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]setDataGridView：開始", Nothing)

            '-----------初期化------------------------------
            'データグリッドを初期化
            dgvList1.Rows.Clear()
            ' Grids 4 to 6 are not cleared here and are left to setDataGridViewDispNendo, which is
            ' called after grids 1 to 3 are filled.
            dgvList2.Rows.Clear()
            dgvList3.Rows.Clear()
            dgvList7.Rows.Clear()
            ' Scroll bars on dgvList6 stay off while the grids are rebuilt and are switched back
            ' to horizontal only when the method finishes without error; after an exception they
            ' stay off.
            dgvList6.ScrollBars = ScrollBars.None

            '--------DBから該当データを抽出-----------------------------
            '実績台帳_基本から該当データを抽出
            drJiDetail = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            '実績台帳_収入を取得
            drJiSyunyu = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            '申請情報から該当データを抽出
            drShinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            '実績台帳_明細から該当データを抽出
            drGendo = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            '給付停止から該当データを抽出
            drTeishi = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            '-----------実績台帳_基本の単位制有無を取得-----------------------------
            'Integer型に変換
            intCreditFlag = drJiDetail(0).Item("CREDIT_FLAG")
            'クレジットフラグを比較（単位制なら単位表示)
            strTannisei = getColumnTannisei(intCreditFlag)

            ' --------------------支給状態情報を作成-----------------------------------
            Call dgvList1.Rows.Add(drJiDetail(0).Item("CERTIFICATION_ID").ToString, _
                                    clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drJiDetail(0).Item("CERTIFICATE_STATUS").ToString), _
                                    drJiDetail(0).Item("NAME").ToString(), _
                                    drJiDetail(0).Item("NAME_KANA").ToString(), _
                                     clsCommon.cnvDateTime(drJiDetail(0).Item("BIRTHDAY").ToString), _
                                     drJiDetail(0).Item("ADDRESS").ToString)

            '----------認定情報を作成-----------------------------------
            Call dgvList2.Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJiDetail(0).Item("COURSE").ToString), _
                                    strTannisei, _
                                    drJiDetail(0).Item("BIKOU").ToString) '備考

            '---------実績情報を作成-----------------------------------
            Call dgvList3.Rows.Add(clsCommon.cnvDateYearMonth(drJiDetail(0).Item("START_DT").ToString), _
                                     clsCommon.convArbchar(drJiDetail(0).Item("FEES").ToString), _
                                     clsCommon.convArbchar(drJiDetail(0).Item("REDUCE_AMOUNT").ToString), _
                                     clsCommon.convArbchar(CheckTannisei(intCreditFlag, drJiDetail(0), "CREDIT_UNIT_FEES")), _
                                     clsCommon.convArbchar(CheckTannisei(intCreditFlag, drJiDetail(0), "CREDIT_REDUCE_FEES")), _
                                    clsCommon.convArbchar(drJiDetail(0).Item("ZANKIKAN").ToString) & "月", _
                                     CheckTannisei(intCreditFlag, g_drGendoMaster(0), "YEAR_GENDO_UNITS"), _
                                     CheckTannisei(intCreditFlag, drJiDetail(0), "ALL_UNITS"))

            '年度部分作成
            Call setDataGridViewDispNendo(p_strCertificationId)

            '------------収入------------------------------------------
            For i = 0 To drShinsei.Length - 1
                ' Every display value is reset for each application row, so income or result text
                ' from an earlier row never appears in a later row of dgvList7.
                strYearMonth = ""
                strNinteiKahi = ""
                strSetaiZenhan = ""
                strSetaiKohan = ""
                strGuardian1 = ""
                strGuardian2 = ""
                strKasanName = ""
                strGuardian3 = ""
                strGuardian4 = ""
                strShinseiShinaiHito = ""

                '日付型に変換して代入
                If drShinsei(i).Item("START_YM") <> CDate("9999/12/01") Then
                    ' Rows whose START_YM equals 9999/12/01 skip this step and show an empty
                    ' year-month column.
                    strYearMonth = clsCommon.cnvDateYearMonth(drShinsei(i).Item("START_YM")).ToString
                End If
                ' Only APPLY_KUBUN "01" rows get a certification-result name, looked up from
                ' SETVALUE in the code master; all other kinds leave that column blank.
                If drShinsei(i).Item("APPLY_KUBUN").ToString = "01" Then
                    '認定可否
                    strNinteiKahi = clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, drShinsei(i).Item("SETVALUE").ToString)
                End If

                ' For APPLY_KUBUN "04", income data is read from the income row with the same
                ' certification ID and SERIAL_NUMBER. The length check only proves that the ID has
                ' some income row, so a matching serial number must exist for drJiSyunyuInfo(0) to
                ' be read.
                If drShinsei(i).Item("APPLY_KUBUN").ToString = "04" AndAlso drJiSyunyu.Length > 0 Then
                    strSerialNumber = drShinsei(i).Item("SERIAL_NUMBER").ToString
                    Dim drJiSyunyuInfo() As DataRow     '収入
                    drJiSyunyuInfo = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND SERIAL_NUMBER = '" & strSerialNumber & "'")
                    '保護者１
                    strGuardian1 = clsCommon.ConvCodeMaster(C_CATEGORY_SYOTOKU_KAKUNIN, drJiSyunyuInfo(0).Item("GUARDIAN_1_KAKUNIN").ToString)
                    ' Income amounts are formatted with convArbchar here and passed through
                    ' convArbchar again when the grid row is added.
                    strGuardian2 = clsCommon.convArbchar(drJiSyunyuInfo(0).Item("GUARDIAN_1_INCOME").ToString)
                    '保護者２
                    strGuardian3 = clsCommon.ConvCodeMaster(C_CATEGORY_SYOTOKU_KAKUNIN, drJiSyunyuInfo(0).Item("GUARDIAN_2_KAKUNIN").ToString)
                    strGuardian4 = clsCommon.convArbchar(drJiSyunyuInfo(0).Item("GUARDIAN_2_INCOME").ToString)
                    '加算
                    strKasanName = clsCommon.ConvSyotokuGendoName(drJiSyunyuInfo(0).Item("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
                    '保護者１所帯
                    strSetaiZenhan = clsCommon.convArbchar(drJiSyunyuInfo(0).Item("GUARDIAN_1_INCOME_2").ToString)
                    '保護者２所帯
                    strSetaiKohan = clsCommon.convArbchar(drJiSyunyuInfo(0).Item("GUARDIAN_2_INCOME_2").ToString)
                    '今年度世帯所得申告必要なし
                    strShinseiShinaiHito = clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, drJiSyunyuInfo(0).Item("SHINSEI_SHINAI_FLG").ToString)

                    ' When the code master returns any non-empty name, the grid shows the fixed
                    ' SHINSEI_SHINAI_HITO_TAN text instead; an empty name stays empty.
                    If Not String.IsNullOrEmpty(strShinseiShinaiHito) Then
                        strShinseiShinaiHito = SHINSEI_SHINAI_HITO_TAN
                    End If
                End If

                ' Each application row adds one dgvList7 row: kind, status, year-month,
                ' certification result, the not-required flag, then guardian 1 check, income and
                ' second income, then guardian 2 check, income and second income, then the
                ' addition name and remarks. For example, an "01" row fills only kind, status,
                ' year-month, result and remarks.
                Call dgvList7.Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, drShinsei(i).Item("APPLY_KUBUN").ToString), _
                                    clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_STATUS, drShinsei(i).Item("STATUS").ToString), _
                                    strYearMonth, _
                                    strNinteiKahi, _
                                    strShinseiShinaiHito, _
                                    strGuardian1, _
                                    clsCommon.convArbchar(strGuardian2), _
                                    clsCommon.convArbchar(strSetaiZenhan), _
                                    strGuardian3, _
                                    clsCommon.convArbchar(strGuardian4), _
                                    clsCommon.convArbchar(strSetaiKohan), _
                                    strKasanName, _
                                    drShinsei(i).Item("BIKOU").ToString)
            Next


            ' Horizontal scrolling on dgvList6 is turned back on only after all grids have been
            ' filled.
            dgvList6.ScrollBars = ScrollBars.Horizontal
        Catch ex As Exception
            ' Errors go back to the caller; the end-of-method log entry is still written by
            ' Finally.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]setDataGridView：終了", Nothing)
        End Try
    End Sub

#End Region
End Class
