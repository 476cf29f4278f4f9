' Looks up and shows the benefit record for one certification. InitMakeTable builds g_dstData from
' the schemas of eight tables in the school file, and DataSearch fills those same tables from that
' file. setDataGridView then picks out the rows for one certification id and writes them into the
' grids; the year-dependent grids are filled through setDataGridViewDispNendo. The tables are
' looked up by name, so InitMakeTable must run before DataSearch, and both before setDataGridView.
' The year combo handler and the CSV export both take the certification id from the first cell of
' dgvList1's first row, so they only act after a result has been displayed.
Imports System.IO

Partial Public Class frmSCSS020001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

    ''' <summary>
    ''' Key passed to GetMessage to fetch this screen's message texts, such as MSG_001 to MSG_007.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCSS020001"
    Private Const FRM_NAME As String = "受給実績照会"                            ' 画面名

    ''' <summary>
    ''' Category names passed to ConvCodeMaster and MakeComboCodeMaster to turn stored codes into
    ''' display text.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"                              ' 課程
    Private Const C_CATEGORY_STATUS As String = "ステータス"                        ' ステータス
    Private Const C_CATEGORY_SHINSEI_STATUS As String = "申請ステータス"            ' 申請ステータス

    ''' <summary>
    ''' Used in setDataGridView to convert SETVALUE of applications whose APPLY_KUBUN is "01".
    ''' </summary>
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"                           ' 認定可否
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"                     ' 変更届
    Private Const C_CATEGORY_SYOTOKU_KAKUNIN As String = "所得確認"                 ' 所得確認
    ''' <summary>
    ''' Converts SHINSEI_SHINAI_FLG; any non-empty result is then replaced by the shorter
    ''' SHINSEI_SHINAI_HITO_TAN label for the grid.
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）" ' 申請しない人（希望しない人）
    Private Const SHINSEI_SHINAI_HITO_TAN As String = "申請しない"                 ' 申請しない

#End Region

#Region "変数定義"
    '-- データセット専用変数 --
    '　メインデータセット
    Private g_dstData As DataSet

    '　スキーマ情報=漢字制限マスタ用
    Private g_drGendoMaster() As DataRow
    '　限度額(月)
    Private g_strGendogaku As String = Nothing

    '-- その他変数 --
    '　スキーマ情報=SchoolFile用(2回目以降の「検索条件」を保持する)
    Private g_strSchoolFile = clsCommon.getSchoolFilePath()

#End Region

#Region "イベント処理"

    ''' <summary>
    '''     クリアボタン クリック イベント処理
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        ' The progress bar is shown before the confirmation, and the Finally block hides it and
        ' logs the end even when the user cancels.
        Try
            ' ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnClear_Click：開始")

            ' プログレスバー表示 
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 表示のクリア処理
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001"), _
                                   MessageBoxIcon.Question, _
                                   MessageBoxButtons.OKCancel, _
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' Clear removes the rows of all eight tables but keeps their schemas, including
                ' the added ROW_ID and STATUS columns, so DataSearch can fill them again without
                ' InitMakeTable.
                g_dstData.Clear()
                g_dstData.AcceptChanges()

                ' The grids are filled row by row with Rows.Add rather than bound, so each one
                ' must be cleared itself.
                Me.dgvList1.Rows.Clear()            '認定一覧
                Me.dgvList2.Rows.Clear()            '児童生徒状況（課程）
                Me.dgvList3.Rows.Clear()            '就学状況（履修・在籍）
                Me.dgvList4.Rows.Clear()            '印（所得確認）
                Me.dgvList5.Rows.Clear()            '所得上限額（所得課算）
                Me.dgvList6.Rows.Clear()            '基本額＋加算状況
                Me.dgvList7.Rows.Clear()            '認定状況
                Me.txtCertificationId.Text = ""
                Me.txtName.Text = ""            ' 氏名
                Me.txtNameKana.Text = ""            ' 氏名かな

                '検索条件-支給状況
                Me.cmbStatus.SelectedIndex = 0
                ' 検索条件-年
                Me.cmbNendo.Items.Clear()
                ' dgvList1 is already empty at this point, so if clearing the items raises
                ' SelectedIndexChanged, the handler's row-count guard skips the year redisplay.
                Me.cmbNendo.Tag = Nothing

            End If

        Catch ex As Exception
            ' 例外情報を画面からの呼び出し元に引き渡す
            Call subException(Me, ex)

        Finally
            ' プログレスバー非表示
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnClear_Click：終了")

        End Try
    End Sub

    ''' <summary>
    '''     CSV出力ボタン クリック イベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click

        ' Header text for CsvFileOut; it is set to the certification id shown in dgvList1.
        Dim strHead As String = ""                     ' CSVのヘッダー文字列
        Dim strSpSchoolName As String = Nothing        ' CSVファイル作成用学校名文字列
        Dim strSchoolFolder As String = Nothing        ' 学校入り口
        Dim strFileNm As String = Nothing              ' CSVファイル名
        Dim strOutFilNm As String = Nothing            ' CSVファイル名
        ' Created here but never filled or read in this method.
        Dim dstChkCsv As New DataSet                    ' CSV用データベース

        ' Exit Try below jumps straight to Finally, so the progress bar is hidden and the end is
        ' logged on every path.
        Try
            ' ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnCsvOut_Click：開始")

            ' プログレスバー表示 
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 照会結果が在る場合のみ、CSV出力可能とする。
            If dgvList1.Rows.Count > 0 Then

                ' 更新確認メッセージを表示
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004"), _
                    MessageBoxIcon.Question, _
                    MessageBoxButtons.OKCancel, _
                    MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then

                    ' Cancelling the confirmation ends the export without writing a file.
                    Exit Try
                End If

                ' The school-name prefix for the file name comes from this call; with prefix ABC
                ' the file is named ABC_search-JyukyuJisseki.csv.
                Call funcMakeCSVFileName(strSpSchoolName)
                strOutFilNm = strSpSchoolName + "_search-JyukyuJisseki.csv"

                ' Every export goes to the 00_学校情報 subfolder of the configured CSV output folder.
                strSchoolFolder = Path.Combine(_strConfCsvOutFolder, "00_学校情報")
                strFileNm = Path.Combine(strSchoolFolder, strOutFilNm)

                '認定一覧用
                strHead = dgvList1.Rows(0).Cells(0).Value

                ' CsvFileOut receives the full path and the certification id from the first grid
                ' row; the completion message is only shown if it returns without throwing.
                CsvFileOut(strFileNm, strHead)

                ' CSVファイル出力完了のメッセージを表示する
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005"), _
                                        MessageBoxIcon.Information, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)


            Else
                'データない場合
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_007"), _
                                       MessageBoxIcon.Asterisk, _
                                       MessageBoxButtons.OK, _
                                       MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' On any failure the user first sees the CSV error message, and then the exception is
            ' handed to subException.
            Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_006"), _
               MessageBoxIcon.Error, _
               MessageBoxButtons.OK, _
               MessageBoxDefaultButton.Button1)
            ' 例外情報を画面からの呼び出し元に引き渡す
            Call subException(Me, ex)

        Finally
            ' プログレスバー非表示
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]btnCsvOut_Click：終了")

        End Try

    End Sub


#Region "cmbNendo_SelectedIndexChanged"
    ''' <summary>
    '''     cmbNendo_SelectedIndexChanged  条件ロード処理
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub cmbNendo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNendo.SelectedIndexChanged

        ' Stays empty unless a search result is on screen.
        Dim strCertificationId As String = ""           ' 認定連番
        Try

            ' ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]cmbNendo_SelectedIndexChanged：開始")
            ' プログレスバー表示
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The handler also fires while the combo is being filled or cleared; with no row in
            ' dgvList1 there is no certification id, so nothing is redrawn.
            If Me.dgvList1.Rows.Count > 0 Then
                '初期処理状態
                strCertificationId = dgvList1.Rows(0).Cells(0).Value.ToString

                ' Redraws the year-dependent grids for the certification already shown, using the
                ' newly selected year.
                setDataGridViewDispNendo(strCertificationId)

            End If


        Catch ex As Exception
            ' 例外情報を画面からの呼び出し元に引き渡す
            Call subException(Me, ex)

        Finally
            ' プログレスバー非表示
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]cmbNendo_SelectedIndexChanged：終了")
        End Try

    End Sub

#End Region

#End Region

#Region "メソッド/関数"

#Region "初期設定関数"

    ''' <summary>
    '''     画面項目の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Errors are rethrown to the caller; only the end log is written here in all cases.
        Try
            '開始ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]subInit：開始")    '開始ログ出力処理


            ' フォームの制御８対応
            Me.WindowState = FormWindowState.Maximized

            'DataGridViewの初期化
            dgvInitialize(Me.dgvList1, 1)       '検索結果一覧
            ' All seven grids are prepared with the same second argument, 1.
            dgvInitialize(Me.dgvList2, 1)       '児童生徒状況（課程）
            dgvInitialize(Me.dgvList3, 1)       '就学状況（履修・在籍）
            dgvInitialize(Me.dgvList4, 1)       '印（所得確認）
            dgvInitialize(Me.dgvList5, 1)       '所得上限額（所得課算）
            dgvInitialize(Me.dgvList6, 1)       '基本額＋加算状況
            dgvInitialize(Me.dgvList7, 1)       '認定状況


            ' 学校名表示
            Me.lblSchool.Text = "学校名称：" + _strSchoolName

            '検索条件
            ' コンボボックス
            ' ステータス
            MakeComboCodeMaster(Me.cmbStatus, C_CATEGORY_STATUS, True)
            ' MakeComboCodeMaster leaves display texts in Items and codes in an ArrayList in Tag.
            ' Each excluded code is removed from both lists, so an index in one still points to
            ' the matching entry in the other.
            Me.cmbStatus.Items.Remove(ConvCodeMaster(C_CATEGORY_STATUS, "0"))
            CType(Me.cmbStatus.Tag, ArrayList).Remove("0")

            ' Status "70" is removed the same way as "0", so neither can be chosen as a search
            ' condition.
            Me.cmbStatus.Items.Remove(ConvCodeMaster(C_CATEGORY_STATUS, "70"))
            CType(Me.cmbStatus.Tag, ArrayList).Remove("70")

            ' Selects the first remaining status; btnClear resets to this same index.
            Me.cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            Throw ex
        Finally

            ''終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]subInit：終了")
        End Try
    End Sub

#End Region

#Region "メイン関数"
    ''' <summary>
    '''     テーブル作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        ' Replaces g_dstData with a new, empty DataSet each time, dropping any earlier tables and
        ' rows.
        Try

            ' ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]InitMakeTable：開始")

            '　データセットインスタンス生成
            g_dstData = New DataSet


            ' The schema is read from the school file, and ROW_ID and STATUS are added as decimal
            ' columns that are not part of the stored table.
            Dim dtJksDaityoBase As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' Only the base table gets STATUS; the other seven tables get only ROW_ID.
            dtJksDaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            ' Application rows; setDataGridView later reads START_YM, APPLY_KUBUN, SETVALUE,
            ' SERIAL_NUMBER, STATUS and BIKOU from these rows.
            Dim dtShinseiInfo As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtDaityoDetail As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtDaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Income rows; they are matched to applications by CERTIFICATION_ID and SERIAL_NUMBER.
            Dim dtDaityoSyunyu As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_SYUNYU")
            dtDaityoSyunyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtGroupinfo As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            dtGroupinfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtJksDaityoState As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dtJksDaityoState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtJksDaityoTeishi As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dtJksDaityoTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtJksDaityoKasan As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            dtJksDaityoKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' フォーマットから作成するテーブルをデータセットに登録
            g_dstData.Tables.Add(dtJksDaityoBase)
            ' DataSearch and setDataGridView later look these tables up by name, for example
            ' "T_SHINSEIINFO", so each schema must carry that table name.
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtDaityoDetail)
            g_dstData.Tables.Add(dtDaityoSyunyu)
            g_dstData.Tables.Add(dtGroupinfo)
            g_dstData.Tables.Add(dtJksDaityoState)
            g_dstData.Tables.Add(dtJksDaityoTeishi)
            g_dstData.Tables.Add(dtJksDaityoKasan)

        Catch ex As Exception
            ' The exception goes to the caller; a failure partway leaves g_dstData with only the
            ' tables added so far.
            Throw ex

        Finally
            '終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]InitMakeTable：終了")
        End Try

    End Sub


    ''' <summary>
    '''     検索処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet)

        ' Using disposes clsDB after the block; the Finally below also closes the connection
        ' explicitly on both success and error.
        Using clsDB As New clsDBCommon

            ' All eight tables are read over one open connection, in the order they were
            ' registered.
            Try

                ' ログ出力
                WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]DataSearch：開始")

                ' データベースを開く
                clsDB.Open(g_strSchoolFile)

                '  基本関連テーブル
                clsDB.Fill(CreateSQL_SelectJksDaityo_Base(False), p_dstData.Tables("T_JKSDAITYO_BASE"))
                ' Each SQL text comes from its own CreateSQL_ builder, always called with False,
                ' and is loaded into the table of the same name. p_dstData is ByRef, but only its
                ' tables are filled; the reference itself is never replaced.
                clsDB.Fill(CreateSQL_SelectShinseiInfo(False), p_dstData.Tables("T_SHINSEIINFO"))
                clsDB.Fill(CreateSQL_SelectJksDaityo_Detail(False), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                clsDB.Fill(CreateSQL_SelectJksDaityo_Syunyu(False), p_dstData.Tables("T_JKSDAITYO_SYUNYU"))
                clsDB.Fill(CreateSQL_SelectGroupInfo(False), p_dstData.Tables("T_GROUP_INFO"))
                clsDB.Fill(CreateSQL_SelectJksDaityo_State(False), p_dstData.Tables("T_JKSDAITYO_STATE"))
                clsDB.Fill(CreateSQL_SelectJksDaityo_Teishi(False), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                clsDB.Fill(CreateSQL_SelectJksDaityo_Kasan(False), p_dstData.Tables("T_JKSDAITYO_KASAN"))

            Catch ex As Exception
                ' A failed Fill leaves the earlier tables filled and the later ones untouched.
                Throw ex

            Finally
                ' データベースを閉じる
                clsDB.Close()

                '終了ログ出力処理
                WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]DataSearch：終了")

            End Try

        End Using

    End Sub



    ''' <summary>
    '''     DataGrid設定関数
    ''' </summary>
    ''' <param name="p_strCertificationId">認定連番</param>
    ''' <remarks></remarks>
    Private Sub setDataGridView(ByVal p_strCertificationId As String)

        ' Each array holds every row of one table whose CERTIFICATION_ID equals the requested id.
        Dim drJyukyuBases() As DataRow

        Dim drDaityoSyunyus() As DataRow
        Dim drShinseiinfos() As DataRow
        Dim drDaityoDetails() As DataRow
        Dim drJkssDaityoTeishis() As DataRow

        ' Holds the single income row whose serial number matches the current application row.
        Dim drDaityoSyunyu() As DataRow

        Dim strColumnTannisei As String = ""                'タイトル
        Dim strStartYm As String = ""                       '有効開始
        Dim strNinteiKahi As String = ""                    '認定可否
        Dim strGuardian_1_kakunin As String = ""            '保護者1所得確認
        Dim strGuardian_1_Income As String = ""             '保護者1所得額（格納値）
        Dim strGuardian_2_kakunin As String = ""            '保護者2所得確認
        Dim strGuardian_2_Income As String = ""             '保護者2所得額（格納値）
        Dim strAk_LimitName_1 As String = ""            '所得上限区分
        Dim strGuardian_1_Income_2 As String = ""           '保護者1所得額（所得減算後）
        Dim strGuardian_2_Income_2 As String = ""           '保護者2所得額（所得減算後）
        Dim strShinseiShinaiHito As String = ""             '申請しない人(希望しない人)
        ' Carries the SERIAL_NUMBER of the current "04" application into the income lookup.
        Dim strSerialNumber As String = ""              '通番

        ' Any exception, such as a missing row, is rethrown after the end log is written.
        Try

            ' ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]setDataGridView：開始")

            ' データグリッドクリア
            Me.dgvList1.Rows.Clear()            '認定一覧
            ' dgvList4 to dgvList6 are not cleared here.
            Me.dgvList2.Rows.Clear()            '児童生徒状況（課程）
            Me.dgvList3.Rows.Clear()            '就学状況（履修・在籍）
            Me.dgvList7.Rows.Clear()            '認定状況

            '国枠外は非表示（非表示時も検索を行う）
            Me.dgvList6.ScrollBars = ScrollBars.None

            '基本額＋加算状況データの取得
            drJyukyuBases = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' Select returns an empty array when no row matches, so the Length checks below decide
            ' whether a section can be shown.
            drDaityoSyunyus = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' 申請データの取得
            drShinseiinfos = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' 受給台帳の取得
            drDaityoDetails = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' 停止データの取得
            drJkssDaityoTeishis = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' Reading element 0 needs at least one base row for the id; otherwise the index
            ' throws. CREDIT_FLAG chooses the column title and which unit values CheckTannisei
            ' returns.
            Dim nCreditFlag As Integer = drJyukyuBases(0)("CREDIT_FLAG")
            ' Title for the credit-system column of dgvList2, derived only from the flag.
            strColumnTannisei = getColumnTannisei(nCreditFlag)

            '認定一覧
            dgvList1.Rows.Add(drJyukyuBases(0)("CERTIFICATION_ID").ToString,
                                ConvCodeMaster(C_CATEGORY_STATUS, drJyukyuBases(0)("CERTIFICATE_STATUS").ToString),
                                drJyukyuBases(0)("NAME").ToString,
                                drJyukyuBases(0)("NAME_KANA").ToString,
                                cnvDateTime(drJyukyuBases(0)("BIRTHDAY").ToString),
                                drJyukyuBases(0)("ADDRESS").ToString)

            ' 児童生徒状況（課程）
            dgvList2.Rows.Add(ConvCodeMaster(C_CATEGORY_COURSE, drJyukyuBases(0)("COURSE").ToString), strColumnTannisei, drJyukyuBases(0)("BIKOU").ToString)

            ' 就学状況（履修・在籍）
            dgvList3.Rows.Add(cnvDateYearMonth(drJyukyuBases(0)("START_DT").ToString),
                                convArbchar(drJyukyuBases(0)("FEES").ToString),
                                convArbchar(drJyukyuBases(0)("REDUCE_AMOUNT").ToString),
                                convArbchar(CheckTannisei(nCreditFlag, drJyukyuBases(0), "CREDIT_UNIT_FEES")),
                                convArbchar(CheckTannisei(nCreditFlag, drJyukyuBases(0), "CREDIT_REDUCE_FEES")),
                                convArbchar(drJyukyuBases(0)("ZANKIKAN").ToString) & "月",
                                CheckTannisei(nCreditFlag, g_drGendoMaster(0), "YEAR_GENDO_UNITS"),
                                CheckTannisei(nCreditFlag, drJyukyuBases(0), "ALL_UNITS"))

            ' データグリッド 年数の表示
            setDataGridViewDispNendo(p_strCertificationId)


            ' 認定状況
            For nCnt As Integer = 0 To drShinseiinfos.Length - 1

                ' Every per-row value is reset, so a "04" row's income data cannot carry over into
                ' a following "01" row.
                strStartYm = ""
                strNinteiKahi = ""
                strGuardian_1_kakunin = ""
                strGuardian_1_Income = ""
                strGuardian_2_kakunin = ""
                strGuardian_2_Income = ""
                strAk_LimitName_1 = ""
                strGuardian_1_Income_2 = ""
                strGuardian_2_Income_2 = ""
                strShinseiShinaiHito = ""

                ' 有効開始の設定
                If drShinseiinfos(nCnt)("START_YM") <> CDate("9999/12/01") Then

                    ' A START_YM of 9999/12/01 marks a row with no start month, and the cell is
                    ' left blank.
                    strStartYm = cnvDateYearMonth(drShinseiinfos(nCnt)("START_YM")).ToString
                End If

                ' 変更届が「01」の時、認定可否をセット
                If drShinseiinfos(nCnt)("APPLY_KUBUN").ToString = "01" Then

                    ' Only "01" rows show an approval result, taken from SETVALUE through the 認定可否
                    ' category.
                    strNinteiKahi = ConvCodeMaster(C_CATEGORY_NIS_ST, drShinseiinfos(nCnt)("SETVALUE").ToString)

                End If

                ' 変更届が「04」の時、所得確認・所得額等をセット
                If drShinseiinfos(nCnt)("APPLY_KUBUN").ToString = "04" Then
                    ' The lookup runs only if the certification has any income rows at all. The
                    ' serial lookup below then reads element 0, so it also needs a row with the
                    ' same SERIAL_NUMBER.
                    If drDaityoSyunyus.Length > 0 Then

                        ' Ties this application row to its income row; for example, serial 3
                        ' selects the income row with SERIAL_NUMBER '3'.
                        strSerialNumber = drShinseiinfos(nCnt)("SERIAL_NUMBER").ToString

                        ' The filter matches on both the certification id and the serial number,
                        ' unlike the certification-only array used in the guard above.
                        drDaityoSyunyu = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND SERIAL_NUMBER = '" & strSerialNumber & "'")

                        ' 保護者1所得確認
                        strGuardian_1_kakunin = ConvCodeMaster(C_CATEGORY_SYOTOKU_KAKUNIN, drDaityoSyunyu(0)("GUARDIAN_1_KAKUNIN").ToString)
                        ' 保護者1所得額（格納値）
                        strGuardian_1_Income = convArbchar(drDaityoSyunyu(0)("GUARDIAN_1_INCOME").ToString)
                        ' 保護者2所得確認
                        strGuardian_2_kakunin = ConvCodeMaster(C_CATEGORY_SYOTOKU_KAKUNIN, drDaityoSyunyu(0)("GUARDIAN_2_KAKUNIN").ToString)
                        ' 保護者2所得額（格納値）
                        strGuardian_2_Income = convArbchar(drDaityoSyunyu(0)("GUARDIAN_2_INCOME").ToString)
                        ' 所得上限区分
                        strAk_LimitName_1 = ConvSyotokuGendoName(drDaityoSyunyu(0)("KASAN_KBN").ToString, _strSchoolShu, _strSchoolCource)
                        ' 保護者1所得額（所得減算後）
                        strGuardian_1_Income_2 = convArbchar(drDaityoSyunyu(0)("GUARDIAN_1_INCOME_2").ToString)
                        ' 保護者2所得額（所得減算後）
                        strGuardian_2_Income_2 = convArbchar(drDaityoSyunyu(0)("GUARDIAN_2_INCOME_2").ToString)

                        ' 申請しない人（希望しない人）
                        strShinseiShinaiHito = ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, drDaityoSyunyu(0)("SHINSEI_SHINAI_FLG").ToString)
                        ' Any non-empty flag text is shown as the short label; an empty conversion
                        ' stays blank.
                        If Not String.IsNullOrEmpty(strShinseiShinaiHito) Then
                            strShinseiShinaiHito = SHINSEI_SHINAI_HITO_TAN
                        End If

                    End If
                End If



                ' One row is added per application row, in the order Select returned them. Values
                ' that did not apply to this APPLY_KUBUN stay blank, and the income amounts pass
                ' through convArbchar a second time here.
                dgvList7.Rows.Add(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, drShinseiinfos(nCnt)("APPLY_KUBUN").ToString),
                                    ConvCodeMaster(C_CATEGORY_SHINSEI_STATUS, drShinseiinfos(nCnt)("STATUS").ToString),
                                    strStartYm, _
                                    strNinteiKahi, _
                                    strShinseiShinaiHito, _
                                    strGuardian_1_kakunin, _
                                    convArbchar(strGuardian_1_Income), _
                                    convArbchar(strGuardian_1_Income_2), _
                                    strGuardian_2_kakunin, _
                                    convArbchar(strGuardian_2_Income), _
                                    convArbchar(strGuardian_2_Income_2), _
                                    strAk_LimitName_1, _
                                    drShinseiinfos(nCnt)("BIKOU").ToString)


            Next

            '国枠外は表示
            Me.dgvList6.ScrollBars = ScrollBars.Horizontal

        Catch ex As Exception
            ' The rethrow skips the line that restores the horizontal scroll bar on dgvList6, so
            ' it stays off after a failure.
            Throw ex

        Finally
            '終了ログ出力処理
            WriteLog(enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]setDataGridView：終了")

        End Try

    End Sub

#End Region

#End Region

End Class
