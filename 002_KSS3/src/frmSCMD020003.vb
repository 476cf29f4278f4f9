''' <summary>
''' Form that edits the unit groups of one benefit recipient within a list of change applications,
''' recalculates that recipient's ledger tables from the groups, and writes the result back to the
''' caller's DataSet. The constructor keeps the caller's DataSet as the write-back target, works on
''' a deep copy of it, and reads original values from a second DataSet; setDataGridView draws the
''' current application from the working copy. Add, update and delete check the edit boxes, change
''' T_GROUP_INFO, then call CalcData to rebuild state, detail, units, stop and group rows before
''' redrawing. The previous, next and reflect buttons check every displayed group with
''' CheckAllGroupData and then call UpdateData before moving or closing, while the close button
''' closes without calling UpdateData.
''' </summary>
Public Class frmSCMD020003

#Region "定数定義 "
    ''' <summary>
    ''' Passed as the first argument of every clsMsgCommon.GetMessage call and used as the tag in
    ''' every trace log line.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCMD020003"                 'フォームID
    ''' <summary>
    ''' Becomes the window title in subInit and also appears in every log line.
    ''' </summary>
    Private Const FRM_NAME As String = "受給者情報変更申請(単位制) 単位情報"  'フォーム名称
    'コードマスター用定数(課程)
    Private Const C_CATEGORY_COURSE As String = "課程"
    'コードマスター用定数(変更届)
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"
    'コードマスター用定数(消滅理由)
    Private Const C_CATEGORY_SYOUMETSU_RIYUU As String = "消滅理由"
    'コードマスター用定数(ステータス)
    Private Const C_CATEGORY_STATUS As String = "ステータス"
#End Region

#Region "変数・オブジェクト定義"
    ''' <summary>
    ''' Working deep copy that every edit and recalculation changes; the caller's data is only
    ''' touched when UpdateData copies this set back.
    ''' </summary>
    Private g_dstData As New DataSet  '申請情報
    ''' <summary>
    ''' DataSet held as received and only read, supplying original values such as
    ''' CERTIFICATE_STATUS, DATE2 and the previous per-unit fees that the working rows are compared
    ''' against.
    ''' </summary>
    Private g_dstCopy As New DataSet                '元々データ

    ''' <summary>
    ''' Live rows of the working T_GROUP_INFO table for the recipient on screen, refreshed by
    ''' setDataGridView; add, update and delete all read or change these rows directly.
    ''' </summary>
    Private g_drRows() As DataRow

    ''' <summary>
    ''' Moved by the navigation buttons, and read by every method that needs the recipient on
    ''' screen.
    ''' </summary>
    Private g_intShinseiRowIndex As Integer = Nothing      '選択されている1件の申請情報のRowIndex
    ''' <summary>
    ''' Holds the last row index that was opened or found by a navigation search, and is the
    ''' fallback when a search finds no further matching row.
    ''' </summary>
    Private g_intFinalDispIndex As Integer  '画面に表示させる件数ー1
    ''' <summary>
    ''' Only row 0 is read anywhere, for MONTH_GENDO, UNIT_GENDO and YEAR_GENDO_UNITS.
    ''' </summary>
    Private g_drGendoMaster() As DataRow        '限度額マスター
    Private g_intDispMode As Integer            '表示区分
    ''' <summary>
    ''' Kept as text here and converted to Decimal inside CalcData.
    ''' </summary>
    Private g_strGendogaku As String = ""       '限度額

    ''' <summary>
    ''' Path handed to the clsCalcCommon builders that load the state, addition and stop data in
    ''' CalcData.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()        'スクール情報,ヘッダ情報ファイルのパス

    'DBの共通領域の設定
    Private g_strRowId As String = ""
    ''' <summary>
    ''' GROUP_ID of the group row last entered in dgvEdit3; update and delete find their target row
    ''' by this value.
    ''' </summary>
    Private intGroupId As Integer = 0       'グループ番号

    ''' <summary>
    ''' Same object as the DataSet the caller passed in, because the constructor assigns the
    ''' reference and not a copy.
    ''' </summary>
    Private g_dtSetDiside As New DataSet     '反映押下データ格
#End Region

#Region "初期処理"
    '----------------------------------------------------------------------
    '処理概要  :画面を初期処理を行う
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Public Sub New(ByRef p_dstData As DataSet, ByVal p_intRowIndex As Integer, ByVal p_intDispMode As Integer, ByRef p_dstCopy As DataSet)

        ' この呼び出しはデザイナで必要です。
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始", Nothing)
            InitializeComponent()

            ' UpdateData later clears and refills this very object, which is how the edited tables
            ' reach the caller.
            g_dtSetDiside = p_dstData

            ' DataSet.Copy duplicates structure and data, so nothing done on screen affects the
            ' caller until UpdateData runs.
            g_dstData = p_dstData.Copy()

            g_intShinseiRowIndex = p_intRowIndex
            ' Starting the fallback index at the opening row gives the navigation buttons a valid
            ' row to return to when their search finds nothing.
            g_intFinalDispIndex = p_intRowIndex
            g_intDispMode = p_intDispMode

            ' Original values are read from here in setDataGridView, the validation methods and
            ' CalcData, never written.
            g_dstCopy = p_dstCopy

            '限度額情報の取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Reads the first limit-master row without a check, so an empty result makes this
            ' index throw and the Catch below reports it.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString()

            ' 初期化処理
            subInit()
            '画面表示
            setDataGridView()
            ' The grid is drawn before the boxes are cleared, so the form opens with no group
            ' selected and empty inputs.
            TextBoxClear()

        Catch ex As Exception
            ' A failure anywhere in setup is reported here, and the form object is still returned
            ' to the caller.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "１件前へボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :表示されている申請情報一覧の前の行に更新する
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始", Nothing)
            ' Mode 1 here and mode 2 in Finally bracket the work; Exit Sub inside Try still runs
            ' Finally, so the screen is restored on every path.
            clsCommon.subScreenProgress(Me, 1)
            ' A failed group check stops both the write-back and the move, leaving the user on the
            ' current application.
            If CheckAllGroupData() = False Then
                Exit Sub
            End If
            ' Writing back before the search means edits to the current application are kept even
            ' when no earlier matching row exists.
            UpdateData()
            Dim intRowIndex As Integer
            Dim strApplyKbn As String
            Dim strCertiId As String
            ' Searches backwards from the row before the current one for the nearest application
            ' whose APPLY_KUBUN is 07; the index and the loop counter step down together, so they
            ' agree when the loop exits early.
            g_intShinseiRowIndex = g_intShinseiRowIndex - 1
            For intRowIndex = g_intShinseiRowIndex To 0 Step -1
                strCertiId = g_dstData.Tables("T_SHINSEIINFO").Rows(intRowIndex)("CERTIFICATION_ID")
                strApplyKbn = g_dstData.Tables("T_SHINSEIINFO").Rows(intRowIndex)("APPLY_KUBUN").ToString
                If strApplyKbn = "07" Then
                    g_intFinalDispIndex = intRowIndex
                    Exit For
                End If
                g_intShinseiRowIndex = g_intShinseiRowIndex - 1
            Next
            ' When nothing matched, the index has run to -1. Example: current row 3 and rows 2, 1,
            ' 0 not 07 ends at -1, so the index is reset to the last shown row and the screen is
            ' not redrawn.
            If g_intShinseiRowIndex < 0 Then
                g_intShinseiRowIndex = g_intFinalDispIndex
            Else
                'DataGridView設定処理
                setDataGridView()
                TextBoxClear()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "１件次へボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :表示されている申請情報一覧の次の行に更新する
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnDecideNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideNext.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)
            If CheckAllGroupData() = False Then
                Exit Sub
            End If
            UpdateData()
            Dim intRowIndex As Integer
            Dim strApplyKbn As String
            Dim strCertiId As String

            ' Mirror of the backward search: walks from the next row to the last row for the
            ' nearest APPLY_KUBUN 07 application.
            g_intShinseiRowIndex = g_intShinseiRowIndex + 1
            For intRowIndex = g_intShinseiRowIndex To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1 Step +1
                strCertiId = g_dstData.Tables("T_SHINSEIINFO").Rows(intRowIndex)("CERTIFICATION_ID")
                strApplyKbn = g_dstData.Tables("T_SHINSEIINFO").Rows(intRowIndex)("APPLY_KUBUN").ToString
                If strApplyKbn = "07" Then
                    g_intFinalDispIndex = intRowIndex
                    Exit For
                End If
                g_intShinseiRowIndex = g_intShinseiRowIndex + 1
            Next
            ' Running off the end leaves the index at Rows.Count. Example: 5 rows, current row 2,
            ' rows 3 and 4 not 07 ends at 5, which is reset to the last shown row without
            ' redrawing.
            If g_intShinseiRowIndex > g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1 Then
                g_intShinseiRowIndex = g_intFinalDispIndex
            Else
                'DataGridView設定処理
                setDataGridView()
                TextBoxClear()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映ボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :画面の変更内容を反映して画面を閉じる
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)
            ' The same gate as the navigation buttons: the form closes only after every group
            ' passes and the working copy has been written back.
            If CheckAllGroupData() = False Then
                Exit Sub
            End If
            UpdateData()
            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "閉じるボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :受給者情報変更(単位制)の画面を閉じる
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)
            ' 確認メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), Windows.Forms.MessageBoxIcon.Question, MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' Closing here skips UpdateData, so edits made since the last navigation or
                ' reflect are not written to the caller's DataSet.
                Me.Close()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "追加ボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :追加されたデータをテーブルにインサートする
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim intTmp As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnAdd_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)

            'チェックOKならば続行
            If CheckInputData() = False Then
                Exit Sub
            End If
            ' A True result from clsCommon.ContainsVbTabInTextControl stops the add with no data
            ' changed; it runs after field validation, so field warnings come first.
            If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                Exit Sub
            End If
            Dim drNew As DataRow = g_dstData.Tables("T_GROUP_INFO").NewRow
            ' The new GROUP_ID is one more than the largest among the recipient's groups: existing
            ' IDs 1 and 3 give 4, and no groups give 1. Only rows in g_drRows count, so IDs of
            ' other recipients do not matter.
            For intIndex As Integer = 0 To g_drRows.Count - 1
                Dim intRowGroupId As Integer = Integer.Parse(g_drRows(intIndex)("GROUP_ID"))
                If intTmp < intRowGroupId Then
                    intTmp = intRowGroupId
                End If
            Next intIndex

            ' Cell 0 of the summary grid holds the certification ID written by setDataGridView,
            ' which also set g_strRowId, so the new row belongs to the recipient on screen.
            drNew("CERTIFICATION_ID") = dgvEdit1.Rows(0).Cells(0).Value
            drNew("GROUP_ID") = intTmp + 1
            drNew("GROUP_NAME") = txtGroupName.Text
            drNew("UNITS") = txtTanniSuu.Text
            drNew("START_YM") = txtKaisiNenngetu.Text
            drNew("REGISTER_KIKAN") = txtRishuuKikan.Text
            drNew("BIKOU") = txtBikou.Text
            drNew("ROW_ID") = g_strRowId
            g_dstData.Tables("T_GROUP_INFO").Rows.Add(drNew)
            ' The row is committed at once, so this table holds no pending change when CalcData
            ' copies this recipient's groups, deletes them and imports the calculated group rows.
            ' The redraw after CalcData then shows calculated columns such as PLAN_BASE_AMOUNT for
            ' the new group too.
            g_dstData.Tables("T_GROUP_INFO").AcceptChanges()

            '再計算
            CalcData(g_intShinseiRowIndex)

            '再描画
            setDataGridView()
            TextBoxClear()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnAdd_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "更新ボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :選択されているグループ情報を更新する
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)
            ' A selected grid row is required; intGroupId was set from that row by
            ' dgvEdit3_CellEnter and decides which group row is overwritten.
            If dgvEdit3.SelectedRows.Count > 0 Then
                Dim intTmp As Integer
                'チェックOKならば続行
                If CheckInputData() = False Then
                    Exit Sub
                End If
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    Exit Sub
                End If
                ' Fields are validated before the confirmation question; choosing Cancel leaves
                ' data and inputs unchanged.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), Windows.Forms.MessageBoxIcon.Question, MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                    ' Because g_drRows holds live rows of the working table, assigning to them
                    ' edits the working copy directly; only the first row whose GROUP_ID matches
                    ' is changed.
                    For intTmp = 0 To g_drRows.Count - 1 Step 1
                        If g_drRows(intTmp)("GROUP_ID") = intGroupId Then
                            g_drRows(intTmp)("GROUP_NAME") = txtGroupName.Text
                            g_drRows(intTmp)("UNITS") = txtTanniSuu.Text
                            ' The start text is parsed to a Date here; CheckInputData has already
                            ' required IsDate on the same text.
                            g_drRows(intTmp)("START_YM") = Date.Parse(txtKaisiNenngetu.Text)
                            g_drRows(intTmp)("REGISTER_KIKAN") = txtRishuuKikan.Text
                            g_drRows(intTmp)("BIKOU") = txtBikou.Text
                            Exit For
                        End If
                    Next

                    '再計算
                    CalcData(g_intShinseiRowIndex)

                    '再描画
                    setDataGridView()
                    TextBoxClear()
                    Exit Sub
                End If
            Else
                ' MSG_002 is filled with the action name, the same message the delete button
                ' shows.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "更新", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "削除ボタンイベント"
    '----------------------------------------------------------------------
    '処理概要  :選択されている行を削除する
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub tbnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbnDelete.Click
        Dim intTmp As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]tbnDelete_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)
            If dgvEdit3.SelectedRows.Count > 0 Then
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), Windows.Forms.MessageBoxIcon.Question, MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                    For intTmp = 0 To g_drRows.Count - 1 Step 1
                        ' Only the first row whose GROUP_ID equals intGroupId is marked deleted;
                        ' btnAdd gives each group of a recipient a fresh ID above the current
                        ' maximum.
                        If g_drRows(intTmp)("GROUP_ID") = intGroupId Then
                            g_drRows(intTmp).Delete()
                            Exit For
                        End If
                    Next
                    ' Accepting changes on the whole working set removes the deleted row, so
                    ' CalcData's Select no longer sees it. If it was the recipient's last group,
                    ' CalcData imports no group rows and blanks the registered units and period.
                    g_dstData.AcceptChanges()

                    '再計算
                    CalcData(g_intShinseiRowIndex)

                    '再描画
                    setDataGridView()
                    TextBoxClear()
                End If
            Else
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "削除", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]tbnDelete_Click：終了", Nothing)
        End Try
    End Sub

    '----------------------------------------------------------------------
    '処理概要  :dgvEdit3_CellEnter
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub dgvEdit3_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit3.CellEnter
        Dim rowTarget As System.Windows.Forms.DataGridViewRow
        Try
            ' Header cells report row index -1 and are ignored.
            If e.RowIndex >= 0 Then
                rowTarget = dgvEdit3.Rows(e.RowIndex)
                ' Cell positions follow the order in which setDataGridView adds values: 0 name, 1
                ' units, 2 start, 3 period, 6 notes; the calculated cells 4 and 5 are not copied
                ' to the boxes.
                txtGroupName.Text = rowTarget.Cells(0).Value
                txtTanniSuu.Text = rowTarget.Cells(1).Value
                ' The start is rewritten as year/month/day with slashes, so CheckInputData can run
                ' IsDate on it when the user presses update.
                txtKaisiNenngetu.Text = Format(Date.Parse(rowTarget.Cells(2).Value), "yyyy/MM/dd")
                txtRishuuKikan.Text = rowTarget.Cells(3).Value
                txtBikou.Text = rowTarget.Cells(6).Value
                ' The ID stays in this field until another row is entered, and the update and
                ' delete buttons use it.
                intGroupId = Integer.Parse(rowTarget.Cells("GROUP_ID").Value)
                rowTarget = Nothing
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    '----------------------------------------------------------------------
    '処理概要  :txtKaisiNenngetu_Leave
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub txtKaisiNenngetu_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKaisiNenngetu.Leave
        Try
            '開始年月入力フィールドのリープイベント
            Dim dtDate As Date

            If clsCommon.CheckSetValue(txtKaisiNenngetu.Text) = True Then               'テキストボックスに値が設定されている場合
                ' Only text that parses exactly as yyyyMMdd is rewritten in the current culture's
                ' short date form; any other text is left for CheckInputData to judge.
                If Date.TryParseExact(txtKaisiNenngetu.Text, "yyyyMMdd", System.Globalization.DateTimeFormatInfo.CurrentInfo, System.Globalization.DateTimeStyles.None, dtDate) = True Then        '入力値が日付形式の場合
                    txtKaisiNenngetu.Text = dtDate.ToShortDateString
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

#End Region

#Region "subInit"
    '----------------------------------------------------------------------
    '処理概要  :画面表示の準備を行う
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub subInit()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)
            '物理情報の初期化
            clsCommon.sysInitialize(Me)

            Me.Text = FRM_NAME
            clsCommon.getSystemIcon(Me)

            'タイトルバーと境界線の設定
            Me.MaximizeBox = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle

            '画面上のDatagridViewの初期化 
            clsCommon.dgvInitialize(dgvEdit1, 1)
            clsCommon.dgvInitialize(dgvEdit2, 1)
            clsCommon.dgvInitialize(dgvEdit3, 3)

            '明細部項目属性、初期化
            With dgvEdit1
                ' Column 2 of dgvEdit1 and of dgvEdit3 holds dates shown as year and month with 年
                ' and 月, and column 3 holds integers with 月 appended, so 6 appears as 6月.
                .Columns(2).ValueType = GetType(Date)                    '列の値の型
                .Columns(2).DefaultCellStyle.Format = "yyyy年MM月"       '列の表示書式
                .Columns(3).ValueType = GetType(Int32)                   '列の値の型
                .Columns(3).DefaultCellStyle.Format = "0月"     '列の表示書式
            End With


            With dgvEdit3
                .Columns(2).ValueType = GetType(Date)                    '列の値の型
                .Columns(2).DefaultCellStyle.Format = "yyyy年MM月"       '列の表示書式
            End With

            With dgvEdit3
                .Columns(3).ValueType = GetType(Int32)                   '列の値の型
                .Columns(3).DefaultCellStyle.Format = "0月"     '列の表示書式
            End With

            '各DataGridViewを読み取り専用とする
            clsCommon.dgvReadOnly(dgvEdit1, True)
            ' Only the two summary grids are made read-only here; in the shown code, group changes
            ' go through the text boxes and buttons.
            clsCommon.dgvReadOnly(dgvEdit2, True)

        Catch ex As Exception
            ' Rethrown to the constructor, whose Catch reports it through clsCommon.subException.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "setDataGridView"
    '----------------------------------------------------------------------
    '処理概要  :画面の変更内容を再表示する
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub setDataGridView()
        Dim strCertificationId As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)
            Dim drJKSDaityoBase() As DataRow

            Dim drCopies As DataRow()

            ' Everything shown is keyed by the current application's certification ID; the working
            ' and original base tables must each hold a row for it, since index 0 is read without
            ' a check.
            strCertificationId = g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)("CERTIFICATION_ID")
            '受給者台帳基本テーブル
            drJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            drCopies = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' Each grid is emptied and refilled; the two summary grids get exactly one row each,
            ' and their status cell comes from the original copy while the other values come from
            ' the working copy.
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            ' Scroll bars are switched off while the group grid is refilled and switched back on
            ' once every row is in.
            dgvEdit3.ScrollBars = ScrollBars.None

            '単位情報画面
            dgvEdit1.Rows.Add(drJKSDaityoBase(0)("CERTIFICATION_ID").ToString() _
                              , clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)("APPLY_KUBUN").ToString) _
                              , clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drCopies(0)("CERTIFICATE_STATUS").ToString) _
                              , clsCommon.cnvDateYearMonth(drJKSDaityoBase(0)("START_DT").ToString) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("ZANKIKAN").ToString) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("CREDIT_REGISTER_UNITS").ToString) _
                              , clsCommon.convArbchar(g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString()) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("ALL_UNITS").ToString()))

            '対象者氏名・授業料等情報
            dgvEdit2.Rows.Add(drJKSDaityoBase(0)("NAME").ToString() _
                              , clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJKSDaityoBase(0)("COURSE").ToString) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("CREDIT_UNIT_FEES").ToString) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("CREDIT_REDUCE_FEES").ToString) _
                              , clsCommon.convArbchar(g_drGendoMaster(0)("UNIT_GENDO").ToString()) _
                              , clsCommon.convArbchar(drJKSDaityoBase(0)("PLAN_PAY_AMOUNT").ToString))

            '申請テーブルからデータ取得
            g_strRowId = drJKSDaityoBase(0)("ROW_ID").ToString
            ' Refreshes g_drRows and, just above, g_strRowId; add, update and delete rely on both
            ' describing the recipient on screen, so this must run after every change of
            ' g_intShinseiRowIndex.
            g_drRows = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            For intIndex As Integer = 0 To g_drRows.Count - 1
                ' The column order here fixes the cell indexes that dgvEdit3_CellEnter and
                ' CheckAllGroupData read; GROUP_ID goes last and is read back by column name.
                dgvEdit3.Rows.Add(g_drRows(intIndex)("GROUP_NAME").ToString() _
                                                        , g_drRows(intIndex)("UNITS").ToString() _
                                                        , clsCommon.cnvDateYearMonth(g_drRows(intIndex)("START_YM").ToString()) _
                                                        , g_drRows(intIndex)("REGISTER_KIKAN").ToString() _
                                                        , clsCommon.convArbchar(g_drRows(intIndex)("CREDIT_REGISTER_UNITS").ToString()) _
                                                        , clsCommon.convArbcharDecimal(g_drRows(intIndex)("PLAN_BASE_AMOUNT").ToString()) _
                                                        , g_drRows(intIndex)("BIKOU").ToString() _
                                                        , g_drRows(intIndex)("GROUP_ID").ToString() _
                                                    )
            Next intIndex

            ' No row is left selected, so update and delete show their warning until the user
            ' picks a group.
            dgvEdit3.ClearSelection()
            dgvEdit3.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            ' Rethrown so the calling handler's Catch reports it through clsCommon.subException.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    '----------------------------------------------------------------------
    '処理概要  :更新データに申請テーブルの値を設定
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub updateDataRow()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始", Nothing)
            dgvEdit3.ClearSelection()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了", Nothing)
        End Try
    End Sub

#Region "TextBoxClear"
    '----------------------------------------------------------------------
    '処理概要  :単位情報変更の編集エリアのテキストボックスの値を消す
    '引数      :な　し
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub TextBoxClear()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]TextBoxClear：開始", Nothing)
            ' The grid selection is cleared together with the five boxes, so after each add,
            ' update, delete or move the user must pick a group again.
            dgvEdit3.ClearSelection()
            txtGroupName.Text = String.Empty
            txtTanniSuu.Text = String.Empty
            txtKaisiNenngetu.Text = String.Empty
            txtRishuuKikan.Text = String.Empty
            txtBikou.Text = String.Empty
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]TextBoxClear：終了", Nothing)
        End Try
    End Sub
#End Region

#End Region

#Region "UpdateData"
    '----------------------------------------------------------------------
    '処理概要  :ボタン押下時の更新データ保持
    '引数      :なし
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub UpdateData()
        Try
            Dim drCr As Object
            Dim drJbase As Object
            Dim drJDetail As Object
            Dim drState As Object
            Dim drTeishi As Object
            Dim drUnits As Object
            Dim drGroup As Object

            ' Because this is the caller's own DataSet, Clear empties every one of its tables
            ' before the seven tables below are refilled from the working copy.
            g_dtSetDiside.Clear()
            For Each drCr In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' ImportRow copies each row with its values and row state into the table of the
                ' same name, so each of these table names must exist in the caller's DataSet.
                g_dtSetDiside.Tables("T_SHINSEIINFO").ImportRow(drCr)
            Next drCr
            For Each drJbase In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                g_dtSetDiside.Tables("T_JKSDAITYO_BASE").ImportRow(drJbase)
            Next drJbase
            For Each drJDetail In g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows
                g_dtSetDiside.Tables("T_JKSDAITYO_DETAIL").ImportRow(drJDetail)
            Next drJDetail
            For Each drState In g_dstData.Tables("T_JKSDAITYO_STATE").Rows
                g_dtSetDiside.Tables("T_JKSDAITYO_STATE").ImportRow(drState)
            Next drState
            For Each drTeishi In g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows
                g_dtSetDiside.Tables("T_JKSDAITYO_TEISHI").ImportRow(drTeishi)
            Next drTeishi
            For Each drUnits In g_dstData.Tables("T_JKSDAITYO_UNITS").Rows
                g_dtSetDiside.Tables("T_JKSDAITYO_UNITS").ImportRow(drUnits)
            Next drUnits
            For Each drGroup In g_dstData.Tables("T_GROUP_INFO").Rows
                g_dtSetDiside.Tables("T_GROUP_INFO").ImportRow(drGroup)
            Next drGroup
            ' Marks every copied row unchanged in the caller's DataSet, including rows the working
            ' copy still held as added or modified.
            g_dtSetDiside.AcceptChanges()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "CheckInputData"
    '----------------------------------------------------------------------
    '処理概要  :追加または更新データの入力値チェック
    '引数      :なし
    '戻り値    :True:チェックOK　False:チェックNG
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Function CheckInputData() As Boolean
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckInputData：開始", Nothing)
            Dim strCertificationId As String
            Dim drJKSDaityoBase() As DataRow
            Dim drCopies As DataRow()
            drJKSDaityoBase = Nothing
            drCopies = Nothing
            Dim dtGroupEndYm As DateTime
            Dim dtStartYm As DateTime

            ' Loads the working and original base rows of the current recipient, which the
            ' end-date check at the bottom needs.
            strCertificationId = g_dstData.Tables("T_SHINSEIINFO")(g_intShinseiRowIndex)("CERTIFICATION_ID").ToString()
            drJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            drCopies = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

            'グループ名
            '必須チェック
            If clsCommon.CheckSetValue(txtGroupName.Text) = False Then
                ' Checks run in screen order and stop at the first failure, which shows its
                ' warning and returns False; a Return inside Try still runs Finally, so the end
                ' log is written.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "グループ名", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            'バイト数チェック
            If clsCommon.CheckByteCount(txtGroupName.Text, 20) = False Then
                ' The limit is 20 bytes as counted by clsCommon.CheckByteCount, which is not the
                ' same as 20 characters.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "グループ名", "20バイト以内", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If


            '単位数
            '必須チェック
            If clsCommon.CheckSetValue(txtTanniSuu.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "単位数", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
            '半角数字チェック
            If IsNumeric(txtTanniSuu.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "単位数", "半角数字", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
            '数値範囲チェック
            If clsCommon.CheckNumRange(txtTanniSuu.Text, 1, 999) = False Then
                ' Example: 0 or 1000 units fail here with MSG_006 naming the range 1 to 999, while
                ' abc has already failed the numeric check above.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "単位数", "1", "999"), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            '開始年月
            '必須チェック
            If clsCommon.CheckSetValue(txtKaisiNenngetu.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "開始年月", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
            '日付形式チェック
            If IsDate(txtKaisiNenngetu.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "開始年月", "日付形式(YYYYMMDD)", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            '履修期間ベース
            '必須チェック
            If clsCommon.CheckSetValue(txtRishuuKikan.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "履修期間", "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            '半角数字チェック
            If IsNumeric(txtRishuuKikan.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "履修期間", "半角数字", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            '数値範囲チェック
            If clsCommon.CheckNumRange(txtRishuuKikan.Text, 1, 99) = False Then
                ' The period must be a number from 1 to 99.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "履修期間", "1", "99"), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            '支給対象単位ベース
            '日付の大小チェック
            dtStartYm = Date.Parse(drJKSDaityoBase(0)("START_DT").ToString)
            ' The latest allowed start is derived from the original DATE2, the working START_DT
            ' and ZANKIKAN through clsCalcCommon.funcGetJukyuEndDate; CheckAllGroupData and
            ' CalcData derive the end date the same way.
            dtGroupEndYm = clsCalcCommon.funcGetJukyuEndDate(drCopies(0)("DATE2").ToString, dtStartYm, drJKSDaityoBase(0)("ZANKIKAN"))
            '下限
            If Date.Compare(clsDefine._dtGroupStartYmMin, Date.MinValue) <> 0 Then      '下限がある場合
                If Date.Compare(Date.Parse(txtKaisiNenngetu.Text), clsDefine._dtGroupStartYmMin) < 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", clsDefine._dtGroupStartYmMin, "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            '上限
            If Date.Compare(clsDefine._dtGroupStartYmMax, Date.MinValue) <> 0 Then      '上限がある場合
                '入力されたグループの開始年月が上限より後の場合
                If Date.Compare(Date.Parse(txtKaisiNenngetu.Text), clsDefine._dtGroupStartYmMax) > 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", clsDefine._dtGroupStartYmMax, "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            '受給終了日より開始年月が後の場合
            If Date.Compare(Date.Parse(txtKaisiNenngetu.Text), dtGroupEndYm) > 0 Then
                ' A start equal to the derived end date is accepted; only a strictly later start
                ' is rejected.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", dtGroupEndYm, "", ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckInputData：終了", Nothing)
        End Try
        ' Reached only when every check passed.
        Return True
    End Function
#End Region

#Region "CheckAllGroupData"
    '----------------------------------------------------------------------
    '処理概要  :申請する選択された申請情報
    '引数      :なし
    '戻り値    :True:チェックOK　False:チェックNG
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Function CheckAllGroupData() As Boolean
        Dim blnRet As Boolean = True
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckAllGroupData：開始", Nothing)
            Dim strCertificationId As String
            Dim drJKSDaityoBase() As DataRow
            Dim drCopies As DataRow()
            drJKSDaityoBase = Nothing
            drCopies = Nothing
            Dim dtGroupEndYm As DateTime
            Dim dtStartYm As DateTime

            ' Checks the groups already in the grid, not the edit boxes, and records the outcome
            ' in the working base row's STATUS: 1 to start, 2 for a group date error or a missing
            ' APPLY_KUBUN, 4 when SHINSEI_APPLY_KUBUN is set and is not 06.
            strCertificationId = g_dstData.Tables("T_SHINSEIINFO")(g_intShinseiRowIndex)("CERTIFICATION_ID").ToString()
            drJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            drCopies = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            '受給者台帳ベースのステータス(グループ情報)　ok
            drJKSDaityoBase(0)("STATUS") = 1

            ' Each grid row's start in cell 2 is checked against the same lower bound, upper bound
            ' and derived end date as CheckInputData; the first failing row stops the loop, and
            ' its message gives the 1-based row number, so row index 0 is reported as 1.
            For i As Integer = 0 To dgvEdit3.Rows.Count - 1
                Dim rowAddit As System.Windows.Forms.DataGridViewRow = dgvEdit3.Rows(i)
                dtStartYm = Date.Parse(drJKSDaityoBase(0)("START_DT").ToString)
                ' Recomputed on every pass from the same inputs, so every row is compared against
                ' one end date.
                dtGroupEndYm = clsCalcCommon.funcGetJukyuEndDate(drCopies(0)("DATE2").ToString, dtStartYm, drJKSDaityoBase(0)("ZANKIKAN"))
                '日付が下限より前の場合

                If Date.Compare(clsDefine._dtGroupStartYmMin, Date.MinValue) <> 0 Then
                    If Date.Compare(Date.Parse(rowAddit.Cells(2).Value.ToString), clsDefine._dtGroupStartYmMin) < 0 Then
                        ''中断した場合ステータス=2：グループ単位エラーあり ok	
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", clsDefine._dtGroupStartYmMin, i + 1, ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        ''故にstatusにエラーメッセージが表示される
                        drJKSDaityoBase(0)("STATUS") = 2
                        ' Returning False makes the caller skip UpdateData, so this STATUS of 2
                        ' stays in the working copy only.
                        blnRet = False
                        Exit For
                    End If
                End If

                If Date.Compare(clsDefine._dtGroupStartYmMax, Date.MinValue) <> 0 Then
                    If Date.Compare(Date.Parse(rowAddit.Cells(2).Value.ToString), clsDefine._dtGroupStartYmMax) > 0 Then
                        ''中断した場合ステータス=2：グループ単位エラーあり ok	
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", clsDefine._dtGroupStartYmMax, i + 1, ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        ''故にstatusにエラーメッセージが表示される
                        drJKSDaityoBase(0)("STATUS") = 2
                        blnRet = False
                        Exit For
                    End If
                End If

                '終了ym<開始ym
                If Date.Compare(Date.Parse(rowAddit.Cells(2).Value.ToString), dtGroupEndYm) > 0 Then
                    '中断した場合ステータス=2：グループ単位エラーあり ok	
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", dtGroupEndYm, i + 1, ""), Windows.Forms.MessageBoxIcon.Warning, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    '故にstatusにエラーメッセージが表示される
                    drJKSDaityoBase(0)("STATUS") = 2
                    blnRet = False
                    Exit For
                End If
            Next i


            ' With an empty grid the loop is skipped and only these application checks set STATUS.
            If blnRet = True Then
                Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)
                '申請区分が未設定の場合

                If clsCommon.CheckSetValue(drShinseiInfo("APPLY_KUBUN")) = False Then

                    ' This case sets STATUS 2 with no message and leaves the result True, so the
                    ' caller still writes back and moves on.
                    drJKSDaityoBase(0)("STATUS") = 2
                Else
                    '申請ステータス<>変更なしの場合
                    If clsCommon.CheckSetValue(drShinseiInfo("SHINSEI_APPLY_KUBUN")) = True Then
                        If drShinseiInfo("SHINSEI_APPLY_KUBUN").ToString <> "06" Then

                            ' MSG_013 is informational only: STATUS becomes 4 and the result stays
                            ' True.
                            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", strCertificationId, "", ""), Windows.Forms.MessageBoxIcon.Information, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            drJKSDaityoBase(0)("STATUS") = 4
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckAllGroupData：終了", Nothing)
        End Try
        Return blnRet
    End Function
#End Region

#Region "授業料等変更チェック"
    '----------------------------------------------------------------------
    '処理概要  :授業料等に変更があったかを確認する
    '引数      :p_strCertificationId：登録番号
    '戻り値    :True:変更あり　False:変更なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Function CheckJugyoryoHenkou(ByVal p_strCertificationId As String) As Boolean
        Dim blnRet As Boolean = False
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckJugyoryoHenkou：開始", Nothing)
            Dim drShinseiInfo() As DataRow
            Dim drJKSDaityoBase As DataRow()
            Dim drCopies As DataRow()

            ' Only the first application row with this certification ID is used.
            drShinseiInfo = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            '開始年月（予定）に入力するパターンに該当する場合
            If clsCommon.CheckSetValue(drShinseiInfo(0)("START_YM")) = True Then
                ' A START_YM already present on the application counts as a change by itself,
                ' before any fee comparison.
                blnRet = True
                Return blnRet
            End If

            'ベースを取得
            drJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            drCopies = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            '授業料額（単位あたり）に変更があった場合
            If drJKSDaityoBase(0)("CREDIT_UNIT_FEES") <> drCopies(0)("CREDIT_UNIT_FEES") Then
                ' The per-unit fee and the per-unit reduction are each compared between the
                ' working base row and the original row, and either difference gives True.
                ' Example: original fee 100 and working fee 120 gives True even when the reduction
                ' is unchanged.
                blnRet = True
            End If

            '減免額（単位あたり）に変更があった場合
            If drJKSDaityoBase(0)("CREDIT_REDUCE_FEES") <> drCopies(0)("CREDIT_REDUCE_FEES") Then
                blnRet = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckJugyoryoHenkou：終了", Nothing)
        End Try
        Return blnRet
    End Function
#End Region

#Region "CalcData"
    '----------------------------------------------------------------------
    '処理概要  :申請する選択された申請情報を再計算する
    '引数      :p_intShinseiRowIndex：選択されている申請情報のRowIndex
    '戻り値    :なし
    '備考      :
    '特記事項  :
    '----------------------------------------------------------------------
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：開始", Nothing)
            ' Everything recalculated here belongs to the one recipient of this application row;
            ' rows of other recipients in the working set are left unchanged.
            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationId As String = drShinseiInfo("CERTIFICATION_ID").ToString()
            Dim strSbtCode As String
            Dim dtCreditStartDate As Date
            Dim dtCreditJukyuEndDate As Date
            Dim dtCreditEndDate As Date
            Dim intZankikan As Integer
            Dim decFees As Decimal
            Dim decReduceAmount As Decimal
            Dim decCreditUnitFees As Decimal
            Dim decCreditReduceFees As Decimal
            Dim cpCreditMonthGendogaku As Decimal
            Dim htStates As Hashtable
            Dim htKasan As Hashtable
            Dim htTeishi As Hashtable
            Dim drJKSDaityoBase() As DataRow
            Dim drCopies As DataRow()
            Dim dtGroupEndYm As DateTime
            Dim dtStartYm As DateTime

            Dim blnIsJugyoryoHenkou As Boolean = False  'TRUE:申請データの授業料等に変更がある。　FALSE:申請データの授業料等に変更がない。

            'ベースを取得
            drJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            drCopies = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

            'rowid取得
            Dim strRowId As String = drJKSDaityoBase(0)("ROW_ID").ToString

            '入力補正
            Dim dsUpdateData As DataSet = g_dstData.Copy()
            ' The copied set's group table is emptied and refilled with only this recipient's
            ' groups, so funcCalcGroup below works from this recipient's current groups alone.
            dsUpdateData.Tables("T_GROUP_INFO").Clear()

            Dim drGroup() As DataRow = Nothing
            Dim intGroupAddIndex As Integer
            drGroup = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")

            For intGroupAddIndex = 0 To drGroup.Length - 1 Step 1
                dsUpdateData.Tables("T_GROUP_INFO").ImportRow(drGroup(intGroupAddIndex))
            Next


            ' APPLY_KUBUN selects the branches below: 07 triggers the fee comparison, 02, 03, 05
            ' and 06 pick the dates used for the stop and state data, and 03 and 05 also overwrite
            ' DATE2.
            strSbtCode = drShinseiInfo("APPLY_KUBUN")
            dtStartYm = drJKSDaityoBase(0)("START_DT")
            intZankikan = drJKSDaityoBase(0)("ZANKIKAN")
            ' End date from the original DATE2, the working START_DT and ZANKIKAN, the same
            ' derivation the two validation methods use.
            dtGroupEndYm = clsCalcCommon.funcGetJukyuEndDate(drCopies(0)("DATE2").ToString, dtStartYm, intZankikan)
            blnIsJugyoryoHenkou = False
            '申請区分が授業料等情報変更の場合、更新情報と登録情報を比較を行い、変更有り無し判定を行う
            If strSbtCode = "07" Then
                blnIsJugyoryoHenkou = CheckJugyoryoHenkou(strCertificationId)
            End If

            ' The credit start is the ledger START_DT for code 05, or for 07 when no fee change
            ' was found; otherwise it is the application's START_YM, which must then hold a date.
            ' Example: code 07 with START_YM filled makes CheckJugyoryoHenkou return True, so
            ' START_YM is used.
            If strSbtCode = "05" OrElse (strSbtCode = "07" AndAlso blnIsJugyoryoHenkou = False) Then
                dtCreditStartDate = dtStartYm
            Else
                dtCreditStartDate = drShinseiInfo("START_YM")
            End If
            ' Adds clsDefine._intTeishiExtendMonth minus one months, so the start month counts as
            ' the first: a setting of 3 gives the start month plus 2 more. The result goes through
            ' clsCalcCommon.funcGetNendFinalDate, and the final value is used only by the code 02
            ' branches below.
            dtCreditJukyuEndDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dtCreditStartDate)
            dtCreditJukyuEndDate = clsCalcCommon.funcGetNendFinalDate(dtCreditJukyuEndDate)
            ' Old per-unit fee and reduction come from the original copy and the new ones from the
            ' working base row; both pairs go to funcCreateShinseiInfo_JugyoryoAndGenmengaku.
            decCreditUnitFees = drCopies(0)("CREDIT_UNIT_FEES")
            decCreditReduceFees = drCopies(0)("CREDIT_REDUCE_FEES")
            decFees = drJKSDaityoBase(0)("CREDIT_UNIT_FEES")
            decReduceAmount = drJKSDaityoBase(0)("CREDIT_REDUCE_FEES")
            ' This assignment converts the monthly limit text to Decimal, so text that is not a
            ' number throws here.
            cpCreditMonthGendogaku = g_strGendogaku

            ' State, addition and stop hashtables are built for this recipient from the school
            ' file path; the loops further down read each of them by year key and by month 1 to
            ' 12.
            htStates = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationId)
            htKasan = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationId)
            htTeishi = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationId)

            ' 予定終了日を計算
            dtCreditEndDate = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtStartYm, dtGroupEndYm, dtCreditStartDate, intZankikan, strSbtCode, htTeishi)

            ' Only codes 03 and 05 store the newly computed end date in the working DATE2; the
            ' original DATE2 in g_dstCopy stays as the input for later derivations.
            If strSbtCode = "03" OrElse strSbtCode = "05" Then
                drJKSDaityoBase(0)("DATE2") = dtCreditEndDate
            End If

            '停止情報を作成
            If strSbtCode = "02" Then
                ' Stop data is changed only for code 02, up to the extended end date, and for code
                ' 03, up to the computed end date; for other codes htTeishi stays as loaded.
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtStartYm, dtCreditJukyuEndDate, dtCreditStartDate, strSbtCode, htTeishi)
            ElseIf strSbtCode = "03" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtStartYm, dtCreditEndDate, dtCreditStartDate, strSbtCode, htTeishi)
            End If

            '状態情報を作成
            If strSbtCode = "02" Then
                ' State data is changed for every code; the end date passed is the extended end
                ' for 02, the derived group end for 06 and the computed end for all others.
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtStartYm, dtCreditJukyuEndDate, dtCreditStartDate, strSbtCode, htStates, htKasan, htTeishi)
            ElseIf strSbtCode = "06" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtStartYm, dtGroupEndYm, dtCreditStartDate, strSbtCode, htStates, htKasan, htTeishi)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtStartYm, dtCreditEndDate, dtCreditStartDate, strSbtCode, htStates, htKasan, htTeishi)
            End If

            Dim htJugyoryo As New Hashtable
            Dim htRet As New Hashtable

            ' htJugyoryo and htRet are created empty just above and handed on to
            ' funcCalcJKSDaityoUnitsForHenkou below.
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationId, dtStartYm, dtCreditEndDate, dtCreditStartDate, decCreditUnitFees, decCreditReduceFees, decFees, decReduceAmount, blnIsJugyoryoHenkou, htJugyoryo, htRet)

            ' 支給対象単位情報を計算
            Dim dtGroup As DataTable
            ' Receives the new per-unit fee and reduction, UNIT_GENDO and YEAR_GENDO_UNITS as
            ' text, ALL_UNITS and this recipient's groups; its rows later replace the recipient's
            ' rows in T_GROUP_INFO.
            dtGroup = clsCalcCommon.funcCalcGroup(decFees, decReduceAmount, g_drGendoMaster(0)("UNIT_GENDO").ToString(), drJKSDaityoBase(0)("ALL_UNITS"), g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString(), dsUpdateData.Tables("T_GROUP_INFO"))

            ' 受給者台帳単位情報を計算
            Dim tblDaityoUnits As DataTable
            ' The units and detail results are computed from the current working tables plus the
            ' group result, and are imported into g_dstData further down after the old rows are
            ' marked deleted.
            tblDaityoUnits = clsCalcCommon.funcCalcJKSDaityoUnitsForHenkou(g_dstData.Tables("T_JKSDAITYO_UNITS"), dtGroup, htStates, htTeishi, htKasan, dtStartYm, dtCreditEndDate, g_drGendoMaster(0)("UNIT_GENDO").ToString(), drJKSDaityoBase(0)("ALL_UNITS"), g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString(), htJugyoryo, htRet)

            ' 受給者台帳明細情報（単位あたり）を計算
            Dim dtJKSDaityoDetail As DataTable
            dtJKSDaityoDetail = clsCalcCommon.funcCalcJKSDaityoDetail_TaniForHenkou(g_dstData.Tables("T_JKSDAITYO_DETAIL"), tblDaityoUnits, htStates, htTeishi, htKasan, dtStartYm, dtCreditEndDate, strCertificationId)

            ' 支給月額を取得
            '支給対象単位数の支給額(月額)を取得
            Dim decMonthPrice As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtCreditStartDate, dtJKSDaityoDetail, 1)
            ' Selector 1 of funcGetSikyuGetsugaku feeds FEES and selector 2 feeds REDUCE_AMOUNT,
            ' both read from the new detail table at the credit start date.
            Dim decReduceUnitAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtCreditStartDate, dtJKSDaityoDetail, 2)
            drJKSDaityoBase(0)("FEES") = decMonthPrice

            drJKSDaityoBase(0)("REDUCE_AMOUNT") = decReduceUnitAmount

            '2014/1/17 追加
            '授業料額 >= 減免額の場合、計画支給情報をセット
            If decFees >= decReduceAmount Then
                ' Selectors 3, 4 and 5 fill PLAN_BASE_AMOUNT, PLAN_ADD_AMOUNT and PLAN_PAY_AMOUNT,
                ' computed only when the new fee is at least the new reduction.
                Dim decPlanBaseAmount As Decimal
                Dim decPlanAddAmount As Decimal
                Dim decPlanPayAmount As Decimal
                decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtCreditStartDate, dtJKSDaityoDetail, 3)
                drJKSDaityoBase(0)("PLAN_BASE_AMOUNT") = decPlanBaseAmount
                decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtCreditStartDate, dtJKSDaityoDetail, 4)
                drJKSDaityoBase(0)("PLAN_ADD_AMOUNT") = decPlanAddAmount
                decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtCreditStartDate, dtJKSDaityoDetail, 5)
                drJKSDaityoBase(0)("PLAN_PAY_AMOUNT") = decPlanPayAmount
            Else
                ' Example: fee 100 and reduction 120 land here and set all three plan amounts to
                ' 0.
                drJKSDaityoBase(0)("PLAN_BASE_AMOUNT") = 0
                drJKSDaityoBase(0)("PLAN_ADD_AMOUNT") = 0
                drJKSDaityoBase(0)("PLAN_PAY_AMOUNT") = 0
            End If


            'DBteable削除
            'ステータス情報の削除
            Dim drDelState() As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            ' The recipient's old state, detail, units and stop rows are only marked deleted here;
            ' Select skips deleted rows by default, and the AcceptChanges at the end removes them.
            For Each drStateDelete As DataRow In drDelState

                drStateDelete.Delete()
            Next
            'DBteable削除
            '単位情報の削除
            Dim drDelDetail() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For Each drDetail As DataRow In drDelDetail
                drDetail.Delete()
            Next


            'DBteable削除
            '単位ベースの削除
            Dim drDelUnits() As DataRow = g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For Each drUnits As DataRow In drDelUnits
                drUnits.Delete()
            Next

            'DBteable削除
            '停止の削除
            Dim drDelTeishi() As DataRow = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For Each drTeishi As DataRow In drDelTeishi
                drTeishi.Delete()
            Next

            ' ステータスを登録
            Dim intYearIndex As Integer
            Dim intYear As Integer
            Dim intI As Integer
            Dim drState As DataRow

            ' ステータスをループ
            For intYearIndex = 0 To htStates.Keys.Count - 1
                ' One state row per year key of htStates, with months 1 to 12 copied into
                ' JUKYU_STATE_1 to JUKYU_STATE_12 and stamped with the base row's ROW_ID and
                ' certification ID.
                intYear = htStates.Keys(intYearIndex)
                ' 新規ステータスを作成
                drState = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow
                drState("TARGET_YEAR") = intYear        ' 年度をセット
                For intI = 1 To 12
                    drState("JUKYU_STATE_" & intI.ToString) = htStates(intYear)(intI)  ' 月ステータスをセット
                Next
                'ステータスのrowid
                drState("ROW_ID") = strRowId
                drState("CERTIFICATION_ID") = strCertificationId

                '受給者台帳ステータスに追加
                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drState)
            Next

            ' 受給者台帳単位情報（単位あたり）に追加
            For intI = 0 To dtJKSDaityoDetail.Rows.Count - 1
                ' Calculated detail rows are stamped with this recipient's ID and ROW_ID before
                ' import, so later Selects by certification ID find them.
                dtJKSDaityoDetail.Rows(intI)("CERTIFICATION_ID") = strCertificationId
                dtJKSDaityoDetail.Rows(intI)("ROW_ID") = strRowId
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtJKSDaityoDetail.Rows(intI))

            Next

            '削除された単位を登録する
            Dim drGroupAddCheck() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            ' Group rows are replaced only while the recipient still has at least one; after the
            ' last group is deleted this branch is skipped and no group rows are imported.
            If drGroupAddCheck.Length <> 0 Then
                ' グループ情報から消す
                Dim drGroupAddDelete() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                For Each drGroupDelete As DataRow In drGroupAddDelete
                    drGroupDelete.Delete()
                Next
                '登録する
                For intI = 0 To dtGroup.Rows.Count - 1
                    g_dstData.Tables("T_GROUP_INFO").ImportRow(dtGroup.Rows(intI))
                Next

            End If
            ' 受給者台帳単位情報にも追加
            For intI = 0 To tblDaityoUnits.Rows.Count - 1
                tblDaityoUnits.Rows(intI)("CERTIFICATION_ID") = strCertificationId
                tblDaityoUnits.Rows(intI)("ROW_ID") = strRowId
                g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(tblDaityoUnits.Rows(intI))
            Next

            '2014/1/16 追加
            'グループ情報から累積単位・登録単位数、登録履修期間を再計算
            '追加された単位を集計する
            Dim intCreditSum As Integer = 0
            Dim intUnitsSum As Integer = 0
            Dim intKikan As Integer = 0

            ' The sums run over the recipient's current group rows. Example: two groups with
            ' CREDIT_REGISTER_UNITS 10 and 15 and UNITS 12 and 20 give RUISEKI_UNITS 25 and
            ' CREDIT_REGISTER_UNITS 32.
            drGroup = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            For intGroupIndex As Integer = 0 To drGroup.Count - 1 Step 1
                '累積単位数＜＝累積単位数+登録単位数
                intCreditSum = intCreditSum + drGroup(intGroupIndex)("CREDIT_REGISTER_UNITS")
                intUnitsSum = intUnitsSum + drGroup(intGroupIndex)("UNITS")

            Next

            ' The registered period comes from clsCommon.funcCalcRisyuuKikan over the new detail
            ' rows.
            intKikan = clsCommon.funcCalcRisyuuKikan(dtJKSDaityoDetail)
            ''受給者台帳基本テーブル
            '累積単位数
            drJKSDaityoBase(0)("RUISEKI_UNITS") = intCreditSum

            ' With no groups, the registered units and registered period are set to empty strings
            ' instead of numbers.
            If drGroup.Count = 0 Then
                '登録単位数
                drJKSDaityoBase(0)("CREDIT_REGISTER_UNITS") = ""
                '登録履修期間
                drJKSDaityoBase(0)("CREDIT_REGISTER_KIKAN") = ""
            Else
                '登録単位数=支給対象単位数の合計
                drJKSDaityoBase(0)("CREDIT_REGISTER_UNITS") = intUnitsSum
                '登録履修期間=単位情報の表示期間の最大値
                drJKSDaityoBase(0)("CREDIT_REGISTER_KIKAN") = intKikan
            End If

            'DBteable削除
            '停止情報の登録
            Dim drTeishis As DataRow
            For intYearIndex = 0 To htTeishi.Keys.Count - 1                   '1から全体保障期間分
                ' Stop rows are rebuilt from htTeishi the same way as the state rows, with
                ' TEISHI_FLG_1 to TEISHI_FLG_12 for each year.
                intYear = htTeishi.Keys(intYearIndex)

                drTeishis = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow
                drTeishis("TARGET_YEAR") = intYear
                For intI = 1 To 12
                    drTeishis("TEISHI_FLG_" & intI.ToString) = htTeishi(intYear)(intI)
                Next
                '停止情報のrowid
                drTeishis("ROW_ID") = strRowId
                drTeishis("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drTeishis)
            Next
            ' Commits the whole working set: rows marked deleted above are removed and added rows
            ' become unchanged, so the next CalcData or UpdateData starts with no pending row
            ' changes.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：終了", Nothing)
        End Try
    End Sub
#End Region


End Class
