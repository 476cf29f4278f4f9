Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' 受給者情報変更申請。表示で受給者（期間制）を一覧にし、行の「編集」で詳細画面（frmSCMD010002）を開いて
''' 変更届を入力する。確定で申請情報・状態管理・受給台帳をDBに書き、変更届の種類ごとに県へ渡すCSVを
''' CSVOut\05_変更 に出力する。DBとCSVの処理は単位制の画面（frmSCMD020001）と共通。
''' </summary>
Public Class frmSCMD010001

#Region "定数定義"
    ''' <summary>
    ''' Every GetMessage call passes FRM_ID first, so MSG_001 to MSG_008 are looked up under it.
    ''' Each trace line starts with it too, including lines written by the shared methods when
    ''' another screen calls them.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCMD010001"                            'フォームＩＤ
    Private Const FRM_NAME As String = "受給者情報変更申請"                      'フォーム名

    ''' <summary>
    ''' ConvCodeMaster takes these three category names in setDataGridView to turn stored codes into
    ''' display text for the course, application type and certificate status columns.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"                          '課程
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"                 '申請区分
    Private Const C_CATEGORY_STATUS As String = "ステータス"                    'ステータス

    ''' <summary>
    ''' 単位制フラグ（期間制）
    ''' </summary>
    Private Const C_CREDIT_FLAG As String = "0"

    ''' <summary>
    ''' 確定で扱う変更届（詳細画面で選べるもの）を県へ渡すCSVファイルごとにまとめたもの。
    ''' この順に状態管理とCSVを作り、状態管理の処理区分は先頭の変更届。CSVファイル名の末尾は処理区分から
    ''' clsCsvCommon.getCsvFileName で決める（支給停止 A-17、支給再開 A-19、消滅開始 A-10、消滅取消 A-13）。
    ''' </summary>
    Private Shared ReadOnly C_APPLY_KUBUN_GROUP()() As String = { _
        New String() {clsDefine.clsApplyKubun.SHIKYUU_TEISHI}, _
        New String() {clsDefine.clsApplyKubun.SHIKYUU_SAIKAI}, _
        New String() {clsDefine.clsApplyKubun.HENKOU_TODOKE, clsDefine.clsApplyKubun.JUGYORYO_HENKOU}, _
        New String() {clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU}, _
        New String() {clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU_TORIKESHI}}
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Load builds this once with MakeDataSet, and DispList only clears and refills it, so its
    ''' schema and the extra ROW_ID, SHINSEI_APPLY_KUBUN and STATUS columns last as long as the
    ''' form.
    ''' </summary>
    Private g_dstData As DataSet                                            'データセット
    ''' <summary>
    ''' DispList retakes this snapshot right after each search. DecideData reads the pre-edit ledger
    ''' and detail rows from it, so it must not be edited between a search and a confirm.
    ''' </summary>
    Private g_dstCopy As DataSet                                            'データセット（表示時の値）
    ''' <summary>
    ''' Stays eDefault (Decide hidden) until a search returns at least one row. It is also handed to
    ''' the detail screen.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault                  '表示モード
    ''' <summary>
    ''' The field initializer runs when the form is constructed, before Load reads it.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()       '学校DBファイル

    ''' <summary>
    ''' eDefault covers the state before any search or after an empty one, and eDisp the state once
    ''' rows are listed; setDisplayMode only reacts to these two values.
    ''' </summary>
    Private Enum enDispMode
        eDefault = 0
        eDisp = 1
    End Enum
#End Region

#Region "イベント"

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    Private Sub frmSCMD010001_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any exception from these steps goes to clsCommon.subException instead of propagating, so
        ' the form still opens with whatever was set up before the failure.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD010001_Load：開始", Nothing)

            '初期処理
            subInit()

            '表示モードの設定
            g_intDispMode = enDispMode.eDefault
            ' Hiding the Decide button here means nothing can be confirmed before the first search
            ' fills the datasets.
            setDisplayMode(g_intDispMode)

            '一覧の初期設定
            clsCommon.dgvInitialize(dgvList, 1)
            clsCommon.sysInitialize(Me)

            'データセットの作成
            g_dstData = MakeDataSet(g_strSchoolFile, C_CREDIT_FLAG)
            ' At load this copies an empty dataset with the same schema; DispList replaces it
            ' after every search.
            g_dstCopy = g_dstData.Copy()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示ボタン押下
    ''' </summary>
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：開始", Nothing)
            ' The progress display appears before the question and is hidden in Finally, so it
            ' also disappears when the user answers Cancel.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「表示しますか？」
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' DispList clears and refills both datasets, so any edits made in the detail
                ' screen and not yet confirmed are discarded.
                DispList()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 確定ボタン押下
    ''' </summary>
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click
        ' Receives the number of confirmed applications from DecideData; it is shown as the
        ' parameter of MSG_006.
        Dim intCount As Integer = 0
        Dim strErrId As String = ""

        ' Every Exit Sub below still runs Finally, which hides the progress display and writes the
        ' end trace.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「確定しますか？」
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
                ' Cancelling here leaves both datasets untouched, so the edits survive for a later
                ' confirm.
                Exit Sub
            End If

            '変更届が入力されていない場合
            If CountDecideRows(g_dstData) = 0 Then
                ' CountDecideRows counts T_SHINSEIINFO rows whose APPLY_KUBUN passes
                ' CheckSetValue. DataSearch fills no APPLY_KUBUN, so only rows the detail screen
                ' gave a type count.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            '詳細画面で確認を求めた行（ステータス 2, 4）は確定しない
            strErrId = GetDecideErrorId(g_dstData)
            If strErrId <> "" Then
                ' strErrId is the first message parameter, so the warning names the certification
                ' ID that blocks the confirm.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", strErrId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            'DB更新・CSV出力
            intCount = DecideData(g_strSchoolFile, g_dstData, g_dstCopy, C_CREDIT_FLAG, dtpApplyDay.Value.Date)

            ' For example, stop entries for two people and one resume entry give 3 here.
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", CStr(intCount), "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            '確定後の一覧を表示
            DispList()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

        '「画面を閉じますか？」
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            ' No other unsaved-change check runs; closing discards any edits that were not
            ' confirmed.
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' 一覧の「編集」押下：詳細画面を開く
    ''' </summary>
    Private Sub dgvList_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellContentClick
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dgvList_CellContentClick：開始", Nothing)

            ' 一覧の行は T_SHINSEIINFO の行と同じ順なので、行番号をそのまま詳細画面に渡す
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
                '消滅申請中の受給者は変更できない（詳細画面の前後移動でも飛ばされる）
                If g_dstData.Tables("T_SHINSEIINFO").Rows(e.RowIndex)("SHINSEI_APPLY_KUBUN").ToString = clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU Then
                    ' Cells(1) holds the certification ID added second in setDataGridView, so the
                    ' warning names the person.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", dgvList.Rows(e.RowIndex).Cells(1).Value.ToString, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                ' The detail form receives g_dstData itself, so its edits land in the rows
                ' DecideData writes. The row index is valid because setDataGridView adds one grid
                ' row per T_SHINSEIINFO row, in table order.
                Dim frmEdit As New frmSCMD010002(g_dstData, e.RowIndex, g_intDispMode, g_dstCopy)
                frmEdit.ShowDialog()
                ' ShowDialog returns only after the detail form closes, so disposing it here comes
                ' after all of its edits.
                frmEdit.Dispose()
                ' Rebuilding the grid shows the application types and row colours the detail
                ' screen changed.
                setDataGridView()
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' The Finally restores the default cursor on every path, including the early exit for
            ' a person with a pending extinction application.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dgvList_CellContentClick：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "画面処理"

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    Private Sub subInit()
        ' Exceptions here are rethrown, so the Load handler's catch reports them.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '最大化
            WindowState = FormWindowState.Maximized

            '処理対象年度と学校名称
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            ' The year and school name come from shared clsDefine fields that are read here and
            ' are not set by this form.
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '申請日
            dtpApplyDay.Value = Today

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 一覧の検索・表示
    ''' </summary>
    Private Sub DispList()
        ' Grid rows go first, then DataSet.Clear empties every table but keeps the schema, so
        ' DataSearch fills the same structure again.
        dgvList.Rows.Clear()
        g_dstData.Clear()

        ' DataSearch opens and closes its own connection, and any exception reaches the button
        ' handler.
        DataSearch(g_strSchoolFile, g_dstData, C_CREDIT_FLAG)
        ' 詳細画面は変更前の値をこのコピーから読む
        g_dstCopy = g_dstData.Copy()

        ' With no qualifying recipients, MSG_002 is shown, the mode falls back to eDefault and
        ' Decide is hidden.
        If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            g_intDispMode = enDispMode.eDefault
        Else
            g_intDispMode = enDispMode.eDisp
        End If

        ' Runs for an empty result too, which leaves an empty grid.
        setDataGridView()
        setDisplayMode(g_intDispMode)
    End Sub

    ''' <summary>
    ''' 表示のコントロール
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)
        ' Any other mode value changes no button but still freezes the columns.
        Select Case p_intDispMode
            Case enDispMode.eDefault
                btnDecide.Hide()
            Case enDispMode.eDisp
                btnDecide.Show()
        End Select
        ' 編集ボタン・登録番号・申請区分を横スクロールで固定
        dgvList.Columns(2).Frozen = True
    End Sub

    ''' <summary>
    ''' データグリッド表示
    ''' </summary>
    Private Sub setDataGridView()
        Dim drBase As DataRow
        Dim intRow As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            dgvList.Rows.Clear()
            ' Scrollbars are off while rows are added and switched back on after the loop.
            dgvList.ScrollBars = ScrollBars.None

            For Each drShinsei As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' Both tables come from the same search condition, so each application row has
                ' exactly one base row with its ID. Single quotes are doubled so the Select filter
                ' parses, and (0) throws if no base row exists.
                drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drShinsei("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")(0)

                ' The value order must follow the designer's column order: the edit button first,
                ' then the ID, which the extinction warning reads as Cells(1).
                dgvList.Rows.Add("編集" _
                    , drBase("CERTIFICATION_ID").ToString _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, drShinsei("APPLY_KUBUN").ToString) _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drBase("CERTIFICATE_STATUS").ToString) _
                    , drBase("NAME").ToString _
                    , drBase("NAME_KANA").ToString _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drBase("COURSE").ToString) _
                    , clsCommon.cnvDateYearMonth(drShinsei("START_YM").ToString) _
                    , clsCommon.convArbchar(drBase("FEES").ToString) _
                    , clsCommon.convArbchar(drBase("REDUCE_AMOUNT").ToString) _
                    , drBase("ZANKIKAN").ToString _
                    , drShinsei("BIKOU").ToString)

                ' 詳細画面が設定したステータス（1:正常 2:変更届なし 4:要確認）で行の色を変える
                If Not IsDBNull(drBase("STATUS")) Then
                    ' intRow is the index of the grid row just added, because For Each gives no
                    ' index; it rises by one per application row.
                    clsCommon.dgvChangeRowsColor(dgvList, intRow, CInt(drBase("STATUS")))
                End If
                intRow += 1
            Next

            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "共通処理（単位制の画面からも使う）"

    ''' <summary>
    ''' 受給台帳の子テーブル（認定IDで受給台帳基本に結び付くもの）
    ''' </summary>
    ''' <param name="p_strCreditFlag">単位制フラグ</param>
    Private Shared Function GetDaityoTables(ByVal p_strCreditFlag As String) As String()
        ' Only the flag "1" adds group and unit tables; any other value, including this form's
        ' "0", gives the three tables.
        If p_strCreditFlag = "1" Then
            ' DataSearch fills, DecideData deletes and re-inserts, and both CSV writers emit
            ' sections in the order of this array.
            Return New String() {"T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_TEISHI", "T_GROUP_INFO", "T_JKSDAITYO_UNITS"}
        End If
        Return New String() {"T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_TEISHI"}
    End Function

    ''' <summary>
    ''' データセット作成。詳細画面が読むテーブルを、DBのスキーマに ROW_ID を加えて作る。
    ''' </summary>
    ''' <param name="p_strSchoolFile">学校DBファイル</param>
    ''' <param name="p_strCreditFlag">単位制フラグ</param>
    Friend Shared Function MakeDataSet(ByVal p_strSchoolFile As String, ByVal p_strCreditFlag As String) As DataSet
        Dim dstData As New DataSet
        ' The three fixed tables come first, then the ledger children for the flag; each schema is
        ' read from the school DB.
        Dim alTable As New ArrayList(New String() {"T_STATE_MANAGE", "T_SHINSEIINFO", "T_JKSDAITYO_BASE"})
        alTable.AddRange(GetDaityoTables(p_strCreditFlag))

        For Each strTable As String In alTable
            Dim dt As DataTable = clsCommon.funcGetDBTableSchema(p_strSchoolFile, strTable)
            ' ROW_ID receives the base row's ROWID from DataSearch; GetDbColumns drops it, so it
            ' is never written back.
            dt.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            dstData.Tables.Add(dt)
        Next
        ' 申請中（STATUS 1）の申請の申請区分。詳細画面は 06 の行を飛ばし、それ以外なら確認を求める。
        dstData.Tables("T_SHINSEIINFO").Columns.Add("SHINSEI_APPLY_KUBUN", System.Type.GetType("System.String"))
        ' 詳細画面が設定する行のステータス
        dstData.Tables("T_JKSDAITYO_BASE").Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

        ' Only empty tables are returned; DataSearch fills them later.
        Return dstData
    End Function

    ''' <summary>
    ''' 検索条件のパラメータ
    ''' </summary>
    Private Shared Function GetSearchParam(ByVal p_strCreditFlag As String) As Dictionary(Of String, Object)
        Dim dicParam As New Dictionary(Of String, Object)
        ' Each query gets a new dictionary from this function, so FillParam calls never share a
        ' parameter set.
        dicParam.Add("@CREDIT_FLAG", p_strCreditFlag)
        ' The processing year is passed as text.
        dicParam.Add("@TARGET_YEAR", clsDefine._intShoriNendo.ToString)
        Return dicParam
    End Function

    ''' <summary>
    ''' 検索条件（処理年度に受給状態がある受給者。申請中・取消登録中を除く）
    ''' </summary>
    Private Shared Function CreateSQL_SearchCondition() As String
        Dim sbSql As New StringBuilder
        ' DataSearch uses this same condition for every query, so T_SHINSEIINFO, the base table
        ' and each child table cover the same people.
        sbSql.AppendLine("WHERE ")
        sbSql.AppendLine("     T_JKSDAITYO_BASE.CREDIT_FLAG = @CREDIT_FLAG ")
        sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS NOT IN ('1', '70') ")
        sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN ( ")
        ' A person qualifies when any state row exists for the processing year, however many there
        ' are.
        sbSql.AppendLine("       SELECT T_JKSDAITYO_STATE.CERTIFICATION_ID FROM T_JKSDAITYO_STATE ")
        sbSql.AppendLine("       WHERE T_JKSDAITYO_STATE.TARGET_YEAR = @TARGET_YEAR ) ")
        Return sbSql.ToString
    End Function

    ''' <summary>
    ''' データ検索。T_SHINSEIINFO には受給者1人につき1行（これから入力する変更届）を作る。
    ''' </summary>
    ''' <param name="p_strSchoolFile">学校DBファイル</param>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_strCreditFlag">単位制フラグ</param>
    Friend Shared Sub DataSearch(ByVal p_strSchoolFile As String, ByVal p_dstData As DataSet, ByVal p_strCreditFlag As String)
        Dim sbSql As StringBuilder

        ' Using disposes the connection object, and Finally closes it before that on every path.
        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始", Nothing)
                db.Open(p_strSchoolFile)

                '申請情報（受給者ごとに1行。認定ID順：詳細画面は行番号で同じ行を指す）
                sbSql = New StringBuilder
                ' T_SHINSEIINFO gets only CERTIFICATION_ID, ROW_ID and SHINSEI_APPLY_KUBUN. Every
                ' other column, APPLY_KUBUN included, stays DBNull until the detail screen fills
                ' it, so a person with no entry is neither counted nor written.
                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                ' For each person this picks the pending (STATUS '1') application with the highest
                ' SERIAL_NUMBER; it yields null when there is none.
                sbSql.AppendLine("    ,(SELECT T_SHINSEIINFO.APPLY_KUBUN FROM T_SHINSEIINFO ")
                sbSql.AppendLine("      WHERE T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                sbSql.AppendLine("        AND T_SHINSEIINFO.STATUS = '1' ")
                sbSql.AppendLine("      ORDER BY T_SHINSEIINFO.SERIAL_NUMBER DESC LIMIT 1) AS SHINSEI_APPLY_KUBUN ")
                sbSql.AppendLine("FROM T_JKSDAITYO_BASE ")
                sbSql.Append(CreateSQL_SearchCondition())
                sbSql.AppendLine("ORDER BY T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                ' The rows land directly in the dataset table built by MakeDataSet, so the
                ' selected column names must match its schema.
                db.FillParam(sbSql.ToString, p_dstData.Tables("T_SHINSEIINFO"), GetSearchParam(p_strCreditFlag))

                '受給台帳基本
                sbSql = New StringBuilder
                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("     T_JKSDAITYO_BASE.* ")
                sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                ' Every base row starts with STATUS 1, so a freshly searched person passes the
                ' check in GetDecideErrorId.
                sbSql.AppendLine("    ,1 AS STATUS ")
                sbSql.AppendLine("FROM T_JKSDAITYO_BASE ")
                sbSql.Append(CreateSQL_SearchCondition())
                sbSql.AppendLine("ORDER BY T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                db.FillParam(sbSql.ToString, p_dstData.Tables("T_JKSDAITYO_BASE"), GetSearchParam(p_strCreditFlag))

                '受給状態・明細・停止（単位制はグループ・単位も）
                For Each strTable As String In GetDaityoTables(p_strCreditFlag)
                    sbSql = New StringBuilder
                    sbSql.AppendLine("SELECT ")
                    sbSql.AppendLine("     " & strTable & ".* ")
                    sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                    sbSql.AppendLine("FROM T_JKSDAITYO_BASE ")
                    ' The inner join keeps child rows only for qualifying people, and the ROW_ID
                    ' carried is the base row's ROWID, not the child row's.
                    sbSql.AppendLine("INNER JOIN " & strTable)
                    sbSql.AppendLine("   ON " & strTable & ".CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    sbSql.Append(CreateSQL_SearchCondition())
                    sbSql.AppendLine("ORDER BY T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    ' For the credit system this runs five times, otherwise three, one fill per
                    ' ledger child table.
                    db.FillParam(sbSql.ToString, p_dstData.Tables(strTable), GetSearchParam(p_strCreditFlag))
                Next

            Catch ex As Exception
                Throw ex
            Finally
                ' Close runs on both success and failure; nothing is written, so there is no
                ' rollback.
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 変更届が入力された行の数
    ''' </summary>
    Friend Shared Function CountDecideRows(ByVal p_dstData As DataSet) As Integer
        Dim intCount As Integer = 0
        For Each drShinsei As DataRow In p_dstData.Tables("T_SHINSEIINFO").Rows
            ' Rows whose APPLY_KUBUN fails CheckSetValue are people with no change entered, and
            ' they are skipped.
            If clsCommon.CheckSetValue(drShinsei("APPLY_KUBUN")) Then intCount += 1
        Next
        Return intCount
    End Function

    ''' <summary>
    ''' 変更届が入力され、詳細画面がステータス 2 か 4 にした最初の行の認定ID（無ければ ""）
    ''' </summary>
    Friend Shared Function GetDecideErrorId(ByVal p_dstData As DataSet) As String
        For Each drShinsei As DataRow In p_dstData.Tables("T_SHINSEIINFO").Rows
            If clsCommon.CheckSetValue(drShinsei("APPLY_KUBUN")) Then
                ' A set APPLY_KUBUN always has a base row with the same ID, because both tables
                ' were filled by the same search.
                Dim drBase As DataRow = p_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drShinsei("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")(0)
                ' STATUS is a Decimal column, so ToString turns 2 into "2" for the comparison;
                ' DBNull gives "" and passes.
                If drBase("STATUS").ToString = "2" OrElse drBase("STATUS").ToString = "4" Then
                    Return drShinsei("CERTIFICATION_ID").ToString
                End If
            End If
        Next
        ' The first row in table order that fails the check wins; an empty string means every
        ' entered row may be confirmed.
        Return ""
    End Function

    ''' <summary>
    ''' 確定。県へ渡すCSVファイルごとに状態管理を1行作り、変更届を入力した行の申請情報・変更前の金額を
    ''' 登録して受給台帳をデータセットの内容で置き換え、CSVを CSVOut\05_変更 に出力する。消滅開始(06)は消滅前情報を
    ''' CSVOut\00_生徒情報\99_消滅前情報 に残し、消滅取消(11)は読み込んだ消滅前情報ファイルを取込済みにする。
    ''' </summary>
    ''' <param name="p_strSchoolFile">学校DBファイル</param>
    ''' <param name="p_dstData">データセット（詳細画面で変更した内容）</param>
    ''' <param name="p_dstCopy">データセット（変更前の内容）</param>
    ''' <param name="p_strCreditFlag">単位制フラグ</param>
    ''' <param name="p_dtApplyDay">申請日</param>
    ''' <returns>確定した件数</returns>
    Friend Shared Function DecideData(ByVal p_strSchoolFile As String, ByVal p_dstData As DataSet, ByVal p_dstCopy As DataSet, _
                                      ByVal p_strCreditFlag As String, ByVal p_dtApplyDay As Date) As Integer
        ' Counts applications across all groups; types outside C_APPLY_KUBUN_GROUP are never
        ' selected and never counted.
        Dim intCount As Integer = 0
        Dim strCsvFileName As String = ""
        ' Pre-extinction files and group CSVs are added as soon as they are known, so a rollback
        ' deletes every file this run made.
        Dim alOutFile As New ArrayList          '出力したファイル（失敗時に削除）
        Dim alInFile As New ArrayList           '読み込んだ消滅前情報ファイル（確定後に取込済みへ移動）
        ' The limit master is read before the connection opens; only row (0) is used, by
        ' OutputHenkouCsv.
        Dim drGendoMaster() As DataRow = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

        ' The name produced here is the base name shared by every group CSV of this run, the state
        ' rows' file name and each pre-extinction file.
        clsCsvCommon.funcMakeCSVFileName(strCsvFileName)

        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DecideData：開始", Nothing)
                db.Open(p_strSchoolFile)
                ' All inserts, updates and deletes of the run share this one transaction; the CSV
                ' files are not covered by it, which is why alOutFile exists.
                db.BeginTransaction()

                ' The schemas are read on the same connection inside the transaction. dtBef
                ' collects before-amount rows across all groups so OutputHenkouCsv can look them
                ' up by ID.
                Dim dtBef As DataTable = GetTableSchema(db, "T_SHINSEIINFO_BEF_KINGAKU")
                Dim dtBefDtl As DataTable = GetTableSchema(db, "T_SHINSEIINFO_BEF_KINGAKU_DTL")

                ' Each group with at least one entered row produces one state row and at most one
                ' CSV. For example, three stops and one resume give two state rows and two files.
                For Each strGroup As String() In C_APPLY_KUBUN_GROUP
                    Dim strApplyKubun As String = strGroup(0)
                    ' For a two-element group the filter becomes "APPLY_KUBUN IN ('x', 'y')" with
                    ' the group's two constants.
                    Dim drTargets() As DataRow = p_dstData.Tables("T_SHINSEIINFO").Select("APPLY_KUBUN IN ('" & String.Join("', '", strGroup) & "')")
                    If drTargets.Length = 0 Then Continue For

                    ' An empty suffix means no CSV for this group; the state row then gets DBNull
                    ' instead of a file name.
                    Dim strSuffix As String = clsCsvCommon.getCsvFileName(strApplyKubun, p_strCreditFlag)

                    '状態管理（処理区分＝変更届。状態は詳細画面が申請に付けたもの）
                    Dim drState As DataRow = CreateStateManageRow(db, p_dstData.Tables("T_STATE_MANAGE"), strApplyKubun, _
                                                                  drTargets(0)("STATUS").ToString, _
                                                                  IIf(strSuffix = "", DBNull.Value, strCsvFileName))
                    ' The state row is inserted before the next group builds its own, so the next
                    ' CreateStateManageRow reads this row's SERIAL_NUMBER as the new maximum.
                    InsertRow(db, drState)

                    For Each drShinsei As DataRow In drTargets
                        Dim strId As String = drShinsei("CERTIFICATION_ID").ToString
                        ' Quotes are doubled for DataTable.Select, while the DB statements take
                        ' the raw ID through @CERTIFICATION_ID.
                        Dim strFilter As String = "CERTIFICATION_ID = '" & strId.Replace("'", "''") & "'"
                        Dim dicId As New Dictionary(Of String, Object)
                        dicId.Add("@CERTIFICATION_ID", strId)

                        ' The next serial for the person is the current maximum plus one, read
                        ' inside the transaction. For example, existing serials 1 to 4 give 5, and
                        ' 1 when the person has none.
                        Dim intSerialNo As Integer = GetMaxNumber(db, "SELECT ifnull(max(SERIAL_NUMBER), 0) FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = @CERTIFICATION_ID", dicId) + 1

                        '消滅開始：この時点の申請情報と受給台帳を消滅前情報として残す
                        If drShinsei("APPLY_KUBUN").ToString = clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU Then
                            ' This runs before the new application is inserted, so the file holds
                            ' only earlier applications and the ledger as loaded, taken from
                            ' p_dstCopy.
                            alOutFile.Add(OutputSyoumetsumaeInfo(db, p_dstCopy, strId, strCsvFileName, p_strCreditFlag))
                        End If

                        '申請情報
                        drShinsei("SERIAL_NUMBER") = intSerialNo
                        drShinsei("APPLY_DAY") = p_dtApplyDay
                        ' SCHOOL_SERIAL_NUMBER ties each application to the state row of its
                        ' group.
                        drShinsei("SCHOOL_SERIAL_NUMBER") = drState("SERIAL_NUMBER")
                        '支給再開：直前の支給停止の開始年月（県の支給再開通知の「支給停止」）
                        If drShinsei("APPLY_KUBUN").ToString = clsDefine.clsApplyKubun.SHIKYUU_SAIKAI Then
                            Dim dtTeishi As New DataTable
                            ' Finds the person's latest application with APPLY_KUBUN '02'; if
                            ' there is none, SETVALUE3 keeps whatever the detail screen put there.
                            db.FillParam("SELECT START_YM FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = @CERTIFICATION_ID AND APPLY_KUBUN = '02' ORDER BY SERIAL_NUMBER DESC LIMIT 1", dtTeishi, dicId)
                            If dtTeishi.Rows.Count > 0 Then drShinsei("SETVALUE3") = clsCommon.cnvDateTime(dtTeishi.Rows(0)(0).ToString)
                        End If
                        ' SetCreateInfo overwrites the delete flag and both creation and update
                        ' stamps before every column of the row is inserted.
                        SetCreateInfo(drShinsei)
                        InsertRow(db, drShinsei)

                        '変更前の金額（変更前の受給台帳明細の、開始年月の月額とその年度の年額。開始年月の無い変更は
                        '詳細画面の再計算と同じく受給開始年月から）
                        Dim drBase As DataRow = p_dstData.Tables("T_JKSDAITYO_BASE").Select(strFilter)(0)
                        ' The application's START_YM is used when set, otherwise the base
                        ' START_DT. For example, an empty START_YM and START_DT 2021-04-01 give
                        ' April 2021 for the before amounts.
                        Dim dtStartYm As Date = CDate(IIf(clsCommon.CheckSetValue(drShinsei("START_YM")), drShinsei("START_YM"), drBase("START_DT")))
                        ' The amounts come from the pre-edit detail rows in p_dstCopy, so they
                        ' reflect the ledger before this change.
                        InsertRow(db, CreateBefKingakuRow(dtBef, p_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strId, intSerialNo, dtStartYm))
                        For Each drDetail As DataRow In p_dstCopy.Tables("T_JKSDAITYO_DETAIL").Select(strFilter)
                            Dim drDtl As DataRow = dtBefDtl.NewRow
                            For Each col As DataColumn In dtBefDtl.Columns
                                ' Only columns present in both tables are copied; columns missing
                                ' from the detail row stay DBNull.
                                If drDetail.Table.Columns.Contains(col.ColumnName) Then drDtl(col) = drDetail(col.ColumnName)
                            Next
                            ' SERIAL_NUMBER is replaced by the new application's serial, so these
                            ' detail rows belong to that application.
                            drDtl("SERIAL_NUMBER") = intSerialNo
                            SetCreateInfo(drDtl)
                            dtBefDtl.Rows.Add(drDtl)
                            InsertRow(db, drDtl)
                        Next

                        '受給台帳基本
                        drBase("UPDATE_DATE") = Now
                        drBase("UPDATE_USER_ID") = clsDefine._strUserID
                        ' The base row is written from the edited dataset; its CREATE_DATE is kept
                        ' because SetCreateInfo is not called on it.
                        UpdateBaseRow(db, drBase)

                        '受給状態・明細・停止（単位制はグループ・単位も）を置き換える
                        For Each strTable As String In GetDaityoTables(p_strCreditFlag)
                            ' Deleting all of the person's rows first, then inserting the edited
                            ' ones, makes the DB match the dataset even when the detail screen
                            ' removed rows.
                            db.ExecuteParam("DELETE FROM " & strTable & " WHERE CERTIFICATION_ID = @CERTIFICATION_ID", dicId)
                            For Each drRow As DataRow In p_dstData.Tables(strTable).Select(strFilter)
                                ' SetCreateInfo also resets CREATE_DATE, so re-inserted ledger
                                ' rows carry the confirm time as their creation time.
                                SetCreateInfo(drRow)
                                InsertRow(db, drRow)
                            Next
                        Next

                        '消滅取消：詳細画面が 05_変更 に置いた消滅前情報ファイル
                        If drShinsei("APPLY_KUBUN").ToString = clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU_TORIKESHI Then
                            ' SETVALUE10 holds the file name the detail screen read. The path is
                            ' only recorded here, and the file is moved after the commit.
                            alInFile.Add(Path.Combine(Path.Combine(clsDefine._strConfCsvInFolder, "05_変更"), drShinsei("SETVALUE10").ToString))
                        End If

                        intCount += 1
                    Next

                    '県へ渡すCSV
                    If strSuffix <> "" Then
                        ' Every group CSV of this run shares strCsvFileName and differs only in
                        ' its suffix.
                        Dim strPath As String = Path.Combine(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"), strCsvFileName & strSuffix)
                        alOutFile.Add(strPath)
                        If strApplyKubun = clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU_TORIKESHI Then
                            ' The cancellation file has its own table-by-table layout instead of
                            ' the 66-column rows.
                            OutputSyoumetsuTorikeshiCsv(strPath, drState, drTargets, p_dstData, p_strCreditFlag)
                        Else
                            OutputHenkouCsv(strPath, strCsvFileName, p_dtApplyDay, drState, drTargets, p_dstData, dtBef, drGendoMaster)
                        End If
                    End If
                Next

                ' The commit comes only after every group's rows and CSV are written, so a failure
                ' in any CSV rolls back the whole run.
                db.Commit()

            Catch ex As Exception
                ' The rollback undoes all DB writes, and the loop deletes every file already
                ' written, pre-extinction files included.
                db.Rollback()
                For Each strFile As String In alOutFile
                    clsCsvCommon.DeleteFile(strFile)
                Next
                Throw ex
            Finally
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DecideData：終了", Nothing)
            End Try
        End Using

        For Each strFile As String In alInFile
            ' The input files are moved only after the commit and after the connection closes; an
            ' exception here propagates but the committed data stays.
            clsCsvCommon.funcRemoveFolderCSV(strFile)
        Next

        ' Each confirmed application is counted once, whatever its group.
        Return intCount
    End Function

    ''' <summary>
    ''' 状態管理の行を作る（連番は学校の最大＋１、修正回数は年度・処理区分の最大＋１）
    ''' </summary>
    Private Shared Function CreateStateManageRow(ByRef p_db As clsDBCommon, ByVal p_dtStateManage As DataTable, ByVal p_strSyoriKbn As String, _
                                                 ByVal p_strStatus As String, ByVal p_objCsvFileName As Object) As DataRow
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@TDFK_ID", clsDefine._strTDFKCode)
        dicParam.Add("@SCHOOL_SYU", clsDefine._strSchoolShu)
        dicParam.Add("@SCHOOL_ID", clsDefine._strSchoolCode)
        dicParam.Add("@COURSE", clsDefine._strSchoolCource)
        ' The same four school keys scope both maximum queries.
        Dim strWhere As String = " WHERE TDFK_ID = @TDFK_ID AND SCHOOL_SYU = @SCHOOL_SYU AND SCHOOL_ID = @SCHOOL_ID AND COURSE = @COURSE"

        Dim drState As DataRow = p_dtStateManage.NewRow
        drState("TDFK_ID") = clsDefine._strTDFKCode
        drState("SCHOOL_SYU") = clsDefine._strSchoolShu
        drState("SCHOOL_ID") = clsDefine._strSchoolCode
        drState("COURSE") = clsDefine._strSchoolCource
        drState("TARGET_YEAR") = clsDefine._intShoriNendo.ToString
        ' SERIAL_NUMBER runs across all years and processing types of the school. For example, a
        ' maximum of 12 gives 13.
        drState("SERIAL_NUMBER") = GetMaxNumber(p_db, "SELECT ifnull(max(SERIAL_NUMBER), 0) FROM T_STATE_MANAGE" & strWhere, dicParam) + 1

        ' The year and type are added only after the first query, so the serial ignores them while
        ' MODIFY_TIMES counts within them.
        dicParam.Add("@TARGET_YEAR", clsDefine._intShoriNendo.ToString)
        dicParam.Add("@SYORI_KBN", p_strSyoriKbn)
        ' For example, two earlier rows for this year and type give MODIFY_TIMES 3.
        drState("MODIFY_TIMES") = GetMaxNumber(p_db, "SELECT ifnull(max(MODIFY_TIMES), 0) FROM T_STATE_MANAGE" & strWhere & " AND TARGET_YEAR = @TARGET_YEAR AND SYORI_KBN = @SYORI_KBN", dicParam) + 1

        drState("SYORI_KBN") = p_strSyoriKbn
        drState("STATUS") = p_strStatus
        drState("SHINSEI_CSV_FILE_NAME") = p_objCsvFileName
        SetCreateInfo(drState)
        ' Adding the row to the table gives drState a Table: InsertRow takes the target table name
        ' from it, and OutputSyoumetsuTorikeshiCsv writes it as its own section.
        p_dtStateManage.Rows.Add(drState)

        Return drState
    End Function

    ''' <summary>
    ''' 変更前の金額の行を作る（開始年月の月額と、その年度の年額）
    ''' </summary>
    Private Shared Function CreateBefKingakuRow(ByVal p_dtBef As DataTable, ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, _
                                                ByVal p_intSerialNo As Integer, ByVal p_dtStartYm As Date) As DataRow
        ' intYear is stored as TARGET_YEAR and also selects the year totals.
        Dim intYear As Integer = clsCalcCommon.funcDate2year(p_dtStartYm)
        ' The two arrays pair up by index: position i holds the month and year columns of amount
        ' kind i + 1.
        Dim strMonth() As String = {"FEES_AMOUNT_1", "REDUCE_AMOUNT_1", "PAY_AMOUNT_1", "ADD_AMOUNT_1", "TOTAL_AMOUNT_1"}
        Dim strYear() As String = {"FEES_TOTAL", "REDUCE_TOTAL", "PAY_TOTAL", "ADD_TOTAL", "ALL_TOTAL"}

        Dim drBef As DataRow = p_dtBef.NewRow
        drBef("CERTIFICATION_ID") = p_strCertificationId
        drBef("SERIAL_NUMBER") = p_intSerialNo
        drBef("TARGET_YEAR") = intYear.ToString
        ' 種類 1～5 は授業料・減免額・納付額・加算額・計の順
        For i As Integer = 0 To 4
            drBef(strMonth(i)) = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, i + 1, p_strCertificationId)
            drBef(strYear(i)) = clsCalcCommon.funcGetSikyuNendogaku(intYear, p_dtDetail, i + 1, p_strCertificationId)
        Next
        SetCreateInfo(drBef)
        ' Adding the row to p_dtBef lets OutputHenkouCsv find it later by certification ID.
        p_dtBef.Rows.Add(drBef)

        Return drBef
    End Function

    ''' <summary>
    ''' 変更申請CSV（A-10, A-17, A-19）出力。ヘッダー3行の後に、受給者ごとの申請行（区分 1、66列）と
    ''' グループ行（区分 2）。県側は clsCsvCommon.InputCSV の種別 9 で読む。
    ''' </summary>
    Private Shared Sub OutputHenkouCsv(ByVal p_strPath As String, ByVal p_strCsvFileName As String, ByVal p_dtApplyDay As Date, _
                                       ByVal p_drState As DataRow, ByVal p_drTargets() As DataRow, ByVal p_dstData As DataSet, _
                                       ByVal p_dtBef As DataTable, ByVal p_drGendoMaster() As DataRow)
        Dim arrCol As New ArrayList
        ' The header carries the state row's SERIAL_NUMBER and MODIFY_TIMES, tying the file to its
        ' state row.
        Dim arrRow As ArrayList = clsCsvCommon.getCsvHeaderInfoArray(p_strCsvFileName, p_dtApplyDay, clsDefine._intShoriNendo, _
                                                                     CInt(p_drState("SERIAL_NUMBER")), CInt(p_drState("MODIFY_TIMES")))

        For Each drShinsei As DataRow In p_drTargets
            Dim strFilter As String = "CERTIFICATION_ID = '" & drShinsei("CERTIFICATION_ID").ToString.Replace("'", "''") & "'"
            ' The base row comes from the edited dataset, so the CSV shows the ledger after the
            ' change.
            Dim drBase As DataRow = p_dstData.Tables("T_JKSDAITYO_BASE").Select(strFilter)(0)
            ' 受給者1人の申請は1回の確定で1件なので、変更前の金額は認定IDで引ける
            Dim drBef As DataRow = p_dtBef.Select(strFilter)(0)

            '受給者（区分 1）
            arrCol.Add("1")
            ' The base values are 35 columns with the leading "1"; with the 19 application values
            ' and the 12 before amounts that makes the 66 columns.
            arrCol.Add(drBase("CREDIT_FLAG"))
            arrCol.Add(drBase("CERTIFICATION_ID"))
            arrCol.Add(drBase("REGISTER_ID"))
            arrCol.Add(drBase("NAME"))
            arrCol.Add(drBase("NAME_KANA"))
            arrCol.Add(clsCommon.cnvDateTime(drBase("BIRTHDAY").ToString))
            arrCol.Add(drBase("ADDRESS"))
            arrCol.Add(drBase("COURSE"))
            arrCol.Add(clsCommon.cnvDateTime(drBase("APPLY_DAY").ToString))
            arrCol.Add(clsCommon.cnvDateTime(drBase("CERTIFICATE_DAY").ToString))
            ' Left empty so that every later column keeps its position.
            arrCol.Add("")                                                      '認定文書番号
            arrCol.Add(drBase("CERTIFICATE_STATUS"))
            arrCol.Add(drBase("REASON"))
            arrCol.Add(drBase("CREDIT_UNIT_FEES"))
            arrCol.Add(drBase("CREDIT_REDUCE_FEES"))
            ' Both limit values come from the first master row, whatever the person's data.
            arrCol.Add(p_drGendoMaster(0)("MONTH_GENDO"))                       '支給限度額（月額）
            arrCol.Add(drBase("CREDIT_REGISTER_KIKAN"))
            arrCol.Add(drBase("CREDIT_REGISTER_UNITS"))
            arrCol.Add(drBase("FEES"))
            arrCol.Add(drBase("REDUCE_AMOUNT"))
            arrCol.Add(drBase("PLAN_BASE_AMOUNT"))
            arrCol.Add(drBase("PLAN_ADD_AMOUNT"))
            arrCol.Add(drBase("PLAN_PAY_AMOUNT"))
            arrCol.Add(clsCommon.cnvDateTime(drBase("START_DT").ToString))
            arrCol.Add(drBase("ZANKIKAN"))
            arrCol.Add(p_drGendoMaster(0)("YEAR_GENDO_UNITS"))                  '支給限度単位／年度
            arrCol.Add(drBase("ALL_UNITS"))
            arrCol.Add(clsCommon.cnvDateTime(drBase("YEAR_UNITS_KIKANSTART").ToString))
            arrCol.Add(clsCommon.cnvDateTime(drBase("YEAR_UNITS_KIKANEND").ToString))
            arrCol.Add(drBase("RUISEKI_UNITS"))
            arrCol.Add(drBase("BIKOU"))
            arrCol.Add(drBase("CERTIFICATION_ID_FLG"))
            arrCol.Add(clsCommon.cnvDateTime(drBase("DATE1").ToString))
            arrCol.Add(clsCommon.cnvDateTime(drBase("DATE2").ToString))

            '申請情報
            arrCol.Add(drShinsei("SERIAL_NUMBER"))
            arrCol.Add(clsCommon.cnvDateTime(drShinsei("APPLY_DAY").ToString))
            arrCol.Add(drShinsei("APPLY_KUBUN"))
            ' 開始年月は県の取込みで必須。開始年月の無い変更（05 変更届）は変更前の金額と同じく受給開始年月
            arrCol.Add(clsCommon.cnvDateTime(IIf(clsCommon.CheckSetValue(drShinsei("START_YM")), drShinsei("START_YM"), drBase("START_DT")).ToString))
            arrCol.Add(drShinsei("STATUS"))
            arrCol.Add(clsCommon.cnvDateTime(drShinsei("DECIDE_DAY").ToString))
            arrCol.Add(drShinsei("SETVALUE"))
            ' With SETVALUE above, this adds SETVALUE2 to SETVALUE10, ten values in all.
            For i As Integer = 2 To 10
                arrCol.Add(drShinsei("SETVALUE" & i.ToString))
            Next
            arrCol.Add(drShinsei("REASON"))
            arrCol.Add(drShinsei("SCHOOL_SERIAL_NUMBER"))
            arrCol.Add(drShinsei("BIKOU"))

            '変更前の金額
            For Each strColumn As String In New String() {"SERIAL_NUMBER", "TARGET_YEAR", "FEES_AMOUNT_1", "REDUCE_AMOUNT_1", "PAY_AMOUNT_1", _
                                                          "ADD_AMOUNT_1", "TOTAL_AMOUNT_1", "FEES_TOTAL", "REDUCE_TOTAL", "PAY_TOTAL", "ADD_TOTAL", "ALL_TOTAL"}
                ' Read by column name from the row CreateBefKingakuRow built for this person.
                arrCol.Add(drBef(strColumn))
            Next

            ' ToArray copies the values, so clearing arrCol afterwards lets it be reused for the
            ' next row.
            arrRow.Add(arrCol.ToArray)
            arrCol.Clear()

            'グループ（区分 2、単位制のみ）
            If p_dstData.Tables.Contains("T_GROUP_INFO") Then
                ' T_GROUP_INFO exists only when MakeDataSet got the flag "1"; the rows are written
                ' sorted by GROUP_ID.
                For Each drGroup As DataRow In p_dstData.Tables("T_GROUP_INFO").Select(strFilter, "GROUP_ID")
                    arrCol.Add("2")
                    arrCol.Add(drGroup("CERTIFICATION_ID"))
                    arrCol.Add(drGroup("GROUP_ID"))
                    arrCol.Add(drGroup("GROUP_NAME"))
                    arrCol.Add(drGroup("UNITS"))
                    arrCol.Add(clsCommon.cnvDateTime(drGroup("START_YM").ToString))
                    arrCol.Add(drGroup("REGISTER_KIKAN"))
                    arrCol.Add(drGroup("BIKOU"))
                    arrRow.Add(arrCol.ToArray)
                    arrCol.Clear()
                Next
            End If
        Next

        clsCsvCommon.OutputCSV(p_strPath, arrRow, False, True)
    End Sub

    ''' <summary>
    ''' 消滅取消CSV（A-13）出力。テーブル名の行、列名の行、データ行を、状態管理・申請情報・
    ''' 受給台帳（消滅前情報から戻した内容）の順に並べる。県側（frmPRMD050001）はこの形で読む。
    ''' </summary>
    Private Shared Sub OutputSyoumetsuTorikeshiCsv(ByVal p_strPath As String, ByVal p_drState As DataRow, ByVal p_drTargets() As DataRow, _
                                                   ByVal p_dstData As DataSet, ByVal p_strCreditFlag As String)
        Dim arrRow As New ArrayList

        ' The state section holds the single row created for this group.
        AddTableSection(arrRow, p_drState.Table, New DataRow() {p_drState})
        ' All targets belong to the dataset's T_SHINSEIINFO table, so its table name and DB
        ' columns head this section.
        AddTableSection(arrRow, p_drTargets(0).Table, p_drTargets)

        Dim alTable As New ArrayList(New String() {"T_JKSDAITYO_BASE"})
        alTable.AddRange(GetDaityoTables(p_strCreditFlag))
        For Each strTable As String In alTable
            Dim alRows As New ArrayList
            For Each drShinsei As DataRow In p_drTargets
                ' Rows are gathered person by person in the order of the targets, so each section
                ' lists the people in the same order.
                alRows.AddRange(p_dstData.Tables(strTable).Select("CERTIFICATION_ID = '" & drShinsei("CERTIFICATION_ID").ToString.Replace("'", "''") & "'"))
            Next
            ' The ArrayList is turned into a DataRow array because AddTableSection takes an array.
            AddTableSection(arrRow, p_dstData.Tables(strTable), CType(alRows.ToArray(GetType(DataRow)), DataRow()))
        Next

        clsCsvCommon.OutputCSV(p_strPath, arrRow, False, True)
    End Sub

    ''' <summary>
    ''' 消滅前情報の出力（CSVOut\00_生徒情報\99_消滅前情報\認定ID_ファイル名.csv）。消滅取消の詳細画面が
    ''' 読み、申請情報の件数を消滅開始より前の申請の件数と比べる。
    ''' </summary>
    ''' <returns>出力したファイルのパス</returns>
    Private Shared Function OutputSyoumetsumaeInfo(ByRef p_db As clsDBCommon, ByVal p_dstCopy As DataSet, ByVal p_strCertificationId As String, _
                                                   ByVal p_strCsvFileName As String, ByVal p_strCreditFlag As String) As String
        Dim arrRow As New ArrayList
        Dim strFilter As String = "CERTIFICATION_ID = '" & p_strCertificationId.Replace("'", "''") & "'"
        Dim dicId As New Dictionary(Of String, Object)
        dicId.Add("@CERTIFICATION_ID", p_strCertificationId)

        Dim dtShinsei As New DataTable("T_SHINSEIINFO")
        ' Read from the DB inside the transaction, so only applications that existed before this
        ' confirm are included.
        p_db.FillParam("SELECT * FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = @CERTIFICATION_ID ORDER BY SERIAL_NUMBER", dtShinsei, dicId)
        ' Naming the DataTable T_SHINSEIINFO makes the section header match the table name.
        AddTableSection(arrRow, dtShinsei, dtShinsei.Select())

        Dim alTable As New ArrayList(New String() {"T_JKSDAITYO_BASE"})
        alTable.AddRange(GetDaityoTables(p_strCreditFlag))
        For Each strTable As String In alTable
            ' The ledger rows come from the load-time copy, so the file keeps the values from
            ' before any edit.
            AddTableSection(arrRow, p_dstCopy.Tables(strTable), p_dstCopy.Tables(strTable).Select(strFilter))
        Next

        ' For example, ID A1 and base name B give A1_B.csv in the 99_消滅前情報 folder.
        Dim strPath As String = Path.Combine(Path.Combine(Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報"), "99_消滅前情報"), _
                                             p_strCertificationId & "_" & p_strCsvFileName & ".csv")
        clsCsvCommon.OutputCSV(strPath, arrRow, False, True)

        ' The caller adds this path to alOutFile, so a rollback deletes the file.
        Return strPath
    End Function

    ''' <summary>
    ''' テーブル1つ分の行（テーブル名、列名、データ）を追加する
    ''' </summary>
    Private Shared Sub AddTableSection(ByVal p_arrRow As ArrayList, ByVal p_dt As DataTable, ByVal p_drRows() As DataRow)
        ' The same filtered column list drives both the name row and the value rows, so the two
        ' always line up.
        Dim alColumn As ArrayList = GetDbColumns(p_dt)
        Dim alName As New ArrayList

        ' The first row has a single cell, the table name; the second row holds the column names.
        p_arrRow.Add(New Object() {p_dt.TableName})
        For Each col As DataColumn In alColumn
            alName.Add(col.ColumnName)
        Next
        p_arrRow.Add(alName.ToArray)

        For Each dr As DataRow In p_drRows
            Dim alValue As New ArrayList
            For Each col As DataColumn In alColumn
                ' Every value is written as text, and DBNull becomes an empty string.
                alValue.Add(dr(col).ToString)
            Next
            p_arrRow.Add(alValue.ToArray)
        Next
    End Sub

    ''' <summary>
    ''' DBの列（画面用に足した ROW_ID・SHINSEI_APPLY_KUBUN と受給台帳基本の STATUS を除く）
    ''' </summary>
    Private Shared Function GetDbColumns(ByVal p_dt As DataTable) As ArrayList
        Dim alColumn As New ArrayList
        For Each col As DataColumn In p_dt.Columns
            ' ROW_ID and SHINSEI_APPLY_KUBUN are removed from every table because MakeDataSet adds
            ' them only for the screen.
            If col.ColumnName = "ROW_ID" OrElse col.ColumnName = "SHINSEI_APPLY_KUBUN" Then Continue For
            ' STATUS is removed only from the base table; T_SHINSEIINFO and T_STATE_MANAGE have a
            ' real STATUS column that must be written.
            If p_dt.TableName = "T_JKSDAITYO_BASE" AndAlso col.ColumnName = "STATUS" Then Continue For
            alColumn.Add(col)
        Next
        Return alColumn
    End Function

    ''' <summary>
    ''' テーブルの列だけを取得する（同じ接続・トランザクションで読む）
    ''' </summary>
    Private Shared Function GetTableSchema(ByRef p_db As clsDBCommon, ByVal p_strTableName As String) As DataTable
        Dim dt As New DataTable(p_strTableName)
        ' WHERE 0 = 1 returns no rows, so only the column structure is filled.
        p_db.FillParam("SELECT * FROM " & p_strTableName & " WHERE 0 = 1", dt, New Dictionary(Of String, Object))
        Return dt
    End Function

    ''' <summary>
    ''' 件数・最大値を1つ返すSQLの値
    ''' </summary>
    Private Shared Function GetMaxNumber(ByRef p_db As clsDBCommon, ByVal p_strSQL As String, ByVal p_dicParam As Dictionary(Of String, Object)) As Integer
        Dim dt As New DataTable
        p_db.FillParam(p_strSQL, dt, p_dicParam)
        ' The first column of the first row is returned; the ifnull in each query turns an empty
        ' table into 0 rather than null.
        Return CInt(dt.Rows(0)(0))
    End Function

    ''' <summary>
    ''' 登録者・更新者の設定（削除フラグは 0）
    ''' </summary>
    Private Shared Sub SetCreateInfo(ByVal p_drRow As DataRow)
        ' Every insert path calls this first, so all written rows carry DELETE_FLG 0 and the
        ' current user as creator and updater.
        p_drRow("DELETE_FLG") = 0
        p_drRow("CREATE_DATE") = Now
        p_drRow("CREATE_USER_ID") = clsDefine._strUserID
        p_drRow("UPDATE_DATE") = Now
        p_drRow("UPDATE_USER_ID") = clsDefine._strUserID
    End Sub

    ''' <summary>
    ''' 行の登録（行の属するテーブルへ、DBの列すべて）
    ''' </summary>
    Private Shared Sub InsertRow(ByRef p_db As clsDBCommon, ByVal p_drRow As DataRow)
        Dim alColumn As New ArrayList
        Dim alValue As New ArrayList
        Dim dicParam As New Dictionary(Of String, Object)

        ' For example, columns A and B give "INSERT INTO T (A, B) VALUES (@A, @B)"; each parameter
        ' name repeats its column name.
        For Each col As DataColumn In GetDbColumns(p_drRow.Table)
            alColumn.Add(col.ColumnName)
            alValue.Add("@" & col.ColumnName)
            dicParam.Add("@" & col.ColumnName, p_drRow(col))
        Next

        ' The target table is the row's own DataTable name, so every row must sit in a table named
        ' after its DB table.
        p_db.ExecuteParam("INSERT INTO " & p_drRow.Table.TableName & " (" & String.Join(", ", CType(alColumn.ToArray(GetType(String)), String())) & _
                          ") VALUES (" & String.Join(", ", CType(alValue.ToArray(GetType(String)), String())) & ")", dicParam)
    End Sub

    ''' <summary>
    ''' 受給台帳基本の更新（DBの列すべて、認定IDで）
    ''' </summary>
    Private Shared Sub UpdateBaseRow(ByRef p_db As clsDBCommon, ByVal p_drRow As DataRow)
        Dim alSet As New ArrayList
        Dim dicParam As New Dictionary(Of String, Object)

        ' CERTIFICATION_ID is in the SET list too and is set to its own value; the same
        ' @CERTIFICATION_ID parameter serves the WHERE clause.
        For Each col As DataColumn In GetDbColumns(p_drRow.Table)
            alSet.Add(col.ColumnName & " = @" & col.ColumnName)
            dicParam.Add("@" & col.ColumnName, p_drRow(col))
        Next

        p_db.ExecuteParam("UPDATE T_JKSDAITYO_BASE SET " & String.Join(", ", CType(alSet.ToArray(GetType(String)), String())) & _
                          " WHERE CERTIFICATION_ID = @CERTIFICATION_ID", dicParam)
    End Sub

#End Region

End Class
