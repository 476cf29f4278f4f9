' Handles the income-review screen's print, edit, list-reload and save actions, all working on the
' shared datasets g_dstData and g_dstCopy and on the display mode g_intDispMode. btnDisp_Click
' clears and reloads g_dstData, applies statuses and calls SetDataGridView, which adds one grid
' row per T_SHINSEIINFO row in table order. The edit-button click relies on that order to hand a
' grid row index to the editor form, then rebuilds the grid. DataInsert writes every application
' back in one database transaction, recalculates ledger details, reloads g_dstData and writes the
' CSV before committing.
Option Explicit On
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

#Region " 定数定義 "

    ''' <summary>
    ''' Used as the message-resource key for GetMessage calls in this form.
    ''' </summary>
    Private Const FRM_ID As String = "frmPRPD010001"
    ''' <summary>
    ''' These category names select the code table that ConvCodeMaster uses to turn stored codes
    ''' into the text shown in the grid.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

#End Region

#Region " メンバー変数定義 "

#End Region

#Region " コントロール定義 "

#End Region

#Region " ファイル(F) "

#Region " 印刷 "
    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click
        Dim frmDisplay As frmCMFP020001
        Dim blnSyneinFlg As Boolean
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnPrint_Click：開始")

            '進捗表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Defaults to True and is passed to the output screen. It becomes False only in the
            ' applicant-list mode (eDisp), which is also the only case that offers document-number
            ' auto-numbering.
            blnSyneinFlg = True

            '申請者一覧・不一致一覧押下の場合
            If g_intDispMode = enDispMode.eDisp Then
                blnSyneinFlg = False
            End If

            ' Answering No to the auto-numbering question skips validation and UpdatePrintData,
            ' but the output screen below still opens.
            If blnSyneinFlg = False Then

                'メッセージ出力
                '認定文書番号を自動採番しますか？
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_017")) = DialogResult.Yes Then

                    '認定文書番号（認可、差止）が未入力の場合
                    If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then

                        'メッセージ表示
                        '●●を入力してください。
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可、差止）"))
                        ' Each validation failure exits before the output screen opens. The
                        ' Finally block still hides the progress display and logs the end.
                        Exit Sub
                    End If

                    '認定文書番号（不認可、所得制限）が未入力の場合
                    If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then

                        'メッセージ表示
                        '●●を入力してください。
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可、所得制限）"))
                        Exit Sub
                    End If

                    '認定文書番号（認可、差止）の入力文字列が全角40文字（半角80文字）を超える場合
                    If CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                        'メッセージ表示
                        '●●は、全角●●文字まで入力可能です。
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可、差止）", "40"))
                        Exit Sub
                    End If

                    '認定文書番号（不認可、所得制限）の入力文字列が全角40文字（半角80文字）を超える場合
                    If CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                        'メッセージ表示
                        '●●は、全角●●文字まで入力可能です。
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可、所得制限）", "40"))
                        Exit Sub
                    End If

                    'タブ文字が含まれる場合エラー
                    If ContainsVbTabInTextControl(Me) Then
                        ' When the tab check reports a tab in any text control, nothing is updated
                        ' and no output screen is shown.
                        Exit Sub
                    End If
                    ' The result only chooses which message is shown. The output screen opens
                    ' after either outcome.
                    If UpdatePrintData() Then
                        '更新成功
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_018"))
                    Else
                        '更新失敗
                        funcShowMsgErr(GetMessage(FRM_ID, "MSG_013"))
                    End If
                End If
            End If

            '認定書出力画面を表示
            frmDisplay = New frmCMFP020001(g_arReportID, g_arReportsParam, blnSyneinFlg)
            ' ShowDialog blocks until the user closes the output screen. The form is disposed here
            ' rather than relying on its close.
            frmDisplay.ShowDialog()
            frmDisplay.Dispose()

        Catch ex As System.Exception
            '例外エラー発生時の処理
            subException(Me, ex)
        Finally
            '砂時計処理を戻す
            System.Windows.Forms.Cursor.Current = Cursors.Default
            '進捗非表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnPrint_Click：終了")
        End Try
    End Sub
#End Region

#End Region

#Region " 編集(E) "

#Region " 編集 "
    ''' <summary>
    ''' 編集処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvRegister_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Dim frmDisplay As frmPRPD010002
        ' Column index 1 is the "編集" cell, the second value SetDataGridView adds to each row.
        ' RowIndex >= 0 excludes header clicks. Because grid rows are added in T_SHINSEIINFO row
        ' order, the same index identifies that record for the editor.
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]dgvRegister_CellContentClick：開始")
            'クリックされたセルが編集ボタンの場合
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                '収入状況審査編集画面を表示
                '進捗表示
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                '基幹テーブル、写しデータとCSV行番号を渡す
                frmDisplay = New frmPRPD010002(g_dstData, g_dstCopy, e.RowIndex)
                'モーダル
                frmDisplay.ShowDialog()
                ' The grid is rebuilt from g_dstData, the dataset passed to the editor, so
                ' whatever the editor changed there appears in the list.
                frmDisplay.Dispose()
                '終了後、収入状況審査画面の一覧を更新
                SetDataGridView()
                '進捗非表示
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If
        Catch ex As System.Exception
            '例外エラー発生時の処理
            subException(Me, ex)
        Finally
            '砂時計処理を戻す
            System.Windows.Forms.Cursor.Current = Cursors.Default
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]dgvRegister_CellContentClick：終了")
        End Try
    End Sub
#End Region

#End Region

#Region " 表示(V) "

#Region " 一覧表示(Z) "
    ''' <summary>
    ''' 一覧表示処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        ' Choosing Cancel, the default button, leaves the mode, grid and data unchanged.
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnDisp_Click：開始")

            '進捗表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「受付は終了しています。表示を終了します。よろしいですか？」を表示
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_007"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                '表示形式フラグに３(申請者一覧)を設定
                g_intDispMode = enDispMode.eDisp

                'データグリットビュークリア
                Me.dgvRegister.Rows.Clear()

                ' The grid and dataset are emptied, and AcceptChanges drops pending row states so
                ' the search starts from a clean dataset.
                g_dstData.Clear()
                g_dstData.AcceptChanges()

                '検索処理
                DataSearch(g_dstData, g_intDispMode, "")

                'ステータス設定処理
                SetStatus()

                ' Marks all rows, including any changes SetStatus made, as unchanged. Later edits
                ' are then tracked against this state.
                g_dstData.AcceptChanges()

                'データグリットビュー項目設定処理
                SetDataGridView()

                '表示件数に合わせてフッタ項目を設定する
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                    'データが0件の場合、「条件に合った情報は０件です。」を表示する
                    'メッセージ表示
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008"))
                    ' With no rows the mode reverts to eDefault before SetDisplayMode runs.
                    ' btnPrint_Click therefore keeps blnSyneinFlg True and does not offer
                    ' auto-numbering.
                    g_intDispMode = enDispMode.eDefault
                End If

                'ボタン設定処理
                SetDisplayMode(g_intDispMode)
            End If

        Catch ex As System.Exception
            '例外エラー発生時の処理
            subException(Me, ex)
        Finally
            '進捗非表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnDisp_Click：終了")
        End Try

    End Sub
#End Region

#End Region

#Region " データグリットビュー設定処理 "
    ''' <summary>
    ''' データグリットビュー設定処理
    ''' </summary>
    ''' <remarks>データグリットビュー設定処理を行う</remarks>
    Private Sub SetDataGridView()

        Dim strSAKUSEIDAY As String
        ' Tracks the grid index of the row just added, so colouring targets the row that matches
        ' the current T_SHINSEIINFO record.
        Dim i As Integer
        Dim aryJkdtDataRowsFirst() As DataRow
        ' The added row reads applicant details from the first matching base row and status from
        ' the g_dstCopy base table. Income columns come from the first matching income row.
        ' Judgment and reason are filled only when CURRENT_APPLY_KUBUN is "01" and are otherwise
        ' blank.
        Dim aryJkdtDataRowsLast() As DataRow

        Try
            'ログ出力(呼出元のメソッドが判る為のログ)
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetDataGridView：開始")

            '作成年月日
            strSAKUSEIDAY = String.Empty

            '行をクリアする
            Me.dgvRegister.Rows.Clear()
            '描画処理をしない
            Me.dgvRegister.ScrollBars = System.Windows.Forms.ScrollBars.None

            ' Starts at -1 so the first increment yields 0, the index of the first row added.
            i = -1

            '配列を展開する
            For Each objT_SHINSEIINFO As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                '行番号を進める
                i = i + 1

                ' Base rows are matched by certification ID and only element 0 is used. An empty
                ' result makes that index throw, which the Catch rethrows to the calling handler.
                aryJkdtDataRowsFirst = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & objT_SHINSEIINFO("CERTIFICATION_ID").ToString & "' ")

                ' With an empty SERIAL_NUMBER, income rows are matched on certification ID alone.
                ' Otherwise the serial is compared unquoted as a number; ID A001 with serial 3
                ' gives "CERTIFICATION_ID = 'A001' AND SERIAL_NUMBER = 3".
                If objT_SHINSEIINFO("SERIAL_NUMBER").ToString.Equals(String.Empty) Then
                    aryJkdtDataRowsLast = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & objT_SHINSEIINFO("CERTIFICATION_ID").ToString & "' ")
                Else
                    aryJkdtDataRowsLast = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & objT_SHINSEIINFO("CERTIFICATION_ID").ToString & "' AND SERIAL_NUMBER = " & objT_SHINSEIINFO("SERIAL_NUMBER").ToString)
                End If

                '行を追加
                Me.dgvRegister.Rows.Add({False, _
                                         "編集", _
                                         aryJkdtDataRowsFirst(0)("CERTIFICATION_ID").ToString, _
                                         ConvCodeMaster(C_CATEGORY_STATUS, g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & objT_SHINSEIINFO("CERTIFICATION_ID").ToString & "' ")(0)("CERTIFICATE_STATUS").ToString), _
                                         aryJkdtDataRowsFirst(0)("NAME").ToString, _
                                         aryJkdtDataRowsFirst(0)("NAME_KANA").ToString, _
                                         IIf(objT_SHINSEIINFO("CURRENT_APPLY_KUBUN") = "01", ConvCodeMaster(C_CATEGORY_NIS_ST, objT_SHINSEIINFO("SETVALUE").ToString), ""), _
                                         IIf(objT_SHINSEIINFO("CURRENT_APPLY_KUBUN") = "01", objT_SHINSEIINFO("REASON").ToString, ""), _
                                         ConvCodeMaster(C_CATEGORY_COURSE, aryJkdtDataRowsFirst(0)("COURSE").ToString), _
                                         GetCreditFlagName(aryJkdtDataRowsFirst(0)("CREDIT_FLAG").ToString), _
                                         cnvDateYearMonth(aryJkdtDataRowsFirst(0)("APPLY_DAY").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("FEES").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("REDUCE_AMOUNT").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("PLAN_BASE_AMOUNT").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("PLAN_ADD_AMOUNT").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("PLAN_PAY_AMOUNT").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("ZANKIKAN").ToString), _
                                         convArbchar(aryJkdtDataRowsFirst(0)("ALL_UNITS").ToString), _
                                         cnvDateYearMonth(objT_SHINSEIINFO("START_YM").ToString), _
                                         ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, aryJkdtDataRowsLast(0)("SHINSEI_SHINAI_FLG").ToString), _
                                         ConvCodeMaster(C_CATEGORY_INCOME, aryJkdtDataRowsLast(0)("GUARDIAN_1_KAKUNIN").ToString), _
                                         convArbchar(aryJkdtDataRowsLast(0)("GUARDIAN_1_INCOME").ToString), _
                                         convArbchar(aryJkdtDataRowsLast(0)("GUARDIAN_1_INCOME_2").ToString), _
                                         ConvCodeMaster(C_CATEGORY_INCOME, aryJkdtDataRowsLast(0)("GUARDIAN_2_KAKUNIN").ToString), _
                                         convArbchar(aryJkdtDataRowsLast(0)("GUARDIAN_2_INCOME").ToString), _
                                         convArbchar(aryJkdtDataRowsLast(0)("GUARDIAN_2_INCOME_2").ToString), _
                                         cnvMoneyArbcharTotal(aryJkdtDataRowsLast(0)("GUARDIAN_1_INCOME").ToString, _
                                                              aryJkdtDataRowsLast(0)("GUARDIAN_1_INCOME_2").ToString, _
                                                              aryJkdtDataRowsLast(0)("GUARDIAN_2_INCOME").ToString, _
                                                              aryJkdtDataRowsLast(0)("GUARDIAN_2_INCOME_2").ToString), _
                                                              ConvSyotokuGendoName(aryJkdtDataRowsLast(0)("KASAN_KBN").ToString, _
                                                                                   clsDefine._strSchoolShu, _
                                                                                   clsDefine._strSchoolCource), _
                                         objT_SHINSEIINFO("BIKOU").ToString _
                                        })

                ' A null DGV_STATUS leaves the row in default colours. Otherwise the colour is
                ' chosen by that status for grid row i.
                If IsDBNull(objT_SHINSEIINFO("DGV_STATUS")) = False Then
                    '異動行のステータス別背景色設定処理をコールする
                    dgvChangeRowsColor(Me.dgvRegister, i, objT_SHINSEIINFO("DGV_STATUS"))
                End If

            Next

            '描画処理を行う
            Me.dgvRegister.ScrollBars = System.Windows.Forms.ScrollBars.Both

        Catch ex As Exception
            ' Rethrows so the calling event handler's Catch reports the error through
            ' subException.
            Throw ex
        Finally
            'ログ出力(呼出元のメソッドが判る為のログ)
            WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetDataGridView：終了")
        End Try
    End Sub

#End Region

#Region " 共通処理 "

#Region " 画面項目値を基幹テーブルに更新(DataInsert) "
    ''' <summary>
    ''' 画面項目値を基幹テーブルに更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Function DataInsert() As Boolean

        ' Returns True only after Commit succeeds. Any failure rolls back and rethrows instead of
        ' returning False.
        Dim blnRes As Boolean = False

        Using objDBParent As New clsDBCommon

            Try
                'ログ出力
                WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]DataInsert：開始")

                objDBParent.Open(g_strSchoolFile)

                ' One transaction covers every delete and insert, the recalculation, the reload
                ' and the CSV output below.
                objDBParent.BeginTransaction()

                ' Each table is written by deleting the existing rows for the key and then
                ' inserting fresh ones, so saving again replaces data instead of duplicating it.
                objDBParent.Execute("DELETE FROM T_STATE_MANAGE " & _
                                    "WHERE SERIAL_NUMBER = '" & CStr(g_intSchoolSerialNo) & "'")

                objDBParent.Execute(CreateSQL_InsertStateManage())

                For Each objT_SHINSEIINFO As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    Dim strCertificationID As String = objT_SHINSEIINFO("CERTIFICATION_ID")
                    ' Stays "0" unless a matching base row supplies CREDIT_FLAG. Only "1" enables
                    ' the units update further down.
                    Dim strSuteetasu As String = "0"
                    Dim dtmStartYM As DateTime = objT_SHINSEIINFO("START_YM")
                    Dim strSerialNumber As String = objT_SHINSEIINFO("SERIAL_NUMBER")
                    Dim intYear As Integer = clsCalcCommon.funcDate2year(dtmStartYM)
                    Dim dataRowsLast As DataRow = Nothing
                    ' targetYear is compared as text with the year columns. With equal-length
                    ' digit strings, "2025" >= "2024" holds as it would numerically.
                    Dim targetYear As String = intYear.ToString

                    '収入状況審査情報を取得する
                    For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                        ' Takes the first income row whose first column equals the ID. With no
                        ' match, dataRowsLast stays Nothing, the KASAN_KBN read below throws, and
                        ' the whole save rolls back.
                        If jkdtRow(0).ToString.Equals(strCertificationID) Then
                            dataRowsLast = jkdtRow
                            Exit For
                        End If
                    Next
                    ' The remaining period is calculated from the g_dstCopy tables, not from
                    ' g_dstData.
                    Dim strZankikan As String = clsCalcCommon.funcGetZankikan(strCertificationID, dtmStartYM, g_dstCopy.Tables("T_JKSDAITYO_BASE"), _
                                                             g_dstCopy.Tables("T_JKSDAITYO_TEISHI"), g_dstCopy.Tables("T_JKSDAITYO_STATE"))

                    '取消・減免・失権の処理
                    If objT_SHINSEIINFO("CURRENT_APPLY_KUBUN") = "01" Then
                        ' For kubun "01", an extra application record is written at the current
                        ' serial. The serial then advances so the regular record and all later
                        ' writes use the next one; "5" becomes "6".
                        objDBParent.Execute(CreateSQL_DeleteShinseiInfo(strCertificationID, CInt(strSerialNumber)))
                        objDBParent.Execute(CreateSQL_InsertSinseiInfoSk(objT_SHINSEIINFO, CInt(strSerialNumber), strZankikan))
                        strSerialNumber = CStr(CDbl(strSerialNumber) + 1)
                    End If

                    ' Writes the regular application record at the serial chosen above, which may
                    ' have been advanced for kubun "01".
                    objDBParent.Execute(CreateSQL_DeleteShinseiInfo(strCertificationID, CInt(strSerialNumber)))
                    objDBParent.Execute(CreateSQL_InsertSinseiInfoSy(objT_SHINSEIINFO, CInt(strSerialNumber), CStr(objT_SHINSEIINFO("CURRENT_APPLY_KUBUN")), CStr(dataRowsLast("KASAN_KBN")), strZankikan))

                    Dim objTable_PreDetail As New DataTable
                    ' The detail rows are read before the detail updates later in this loop, so
                    ' the BEF_KINGAKU header and detail rows store the amounts as they were before
                    ' this save.
                    objDBParent.Fill("SELECT * FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertificationID.Replace("'", "''") & "'", objTable_PreDetail)
                    objDBParent.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID = '" & strCertificationID.Replace("'", "''") & "' AND SERIAL_NUMBER = '" & strSerialNumber & "'")
                    objDBParent.Execute(CreateSQL_InsertSinseiInfoBefKingaku(objTable_PreDetail, strCertificationID, CInt(strSerialNumber), dtmStartYM))
                    objDBParent.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU_DTL WHERE CERTIFICATION_ID = '" & strCertificationID.Replace("'", "''") & "' AND SERIAL_NUMBER = '" & strSerialNumber & "'")
                    For Each preDetailRow As DataRow In objTable_PreDetail.Rows
                        objDBParent.Execute(CreateSQL_InsertSinseiInfoBefKingakuDtl(preDetailRow, strCertificationID, CInt(strSerialNumber)))
                    Next

                    '所得状況審査情報を更新する
                    objDBParent.Execute(CreateSQL_DeleteJksSyunyu(strCertificationID, CInt(strSerialNumber)))
                    ' The income-review row is rewritten at the same serial as the application
                    ' record.
                    objDBParent.Execute(CreateSQL_InsertJKsSyunyu(dataRowsLast, CInt(strSerialNumber)))

                    For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        If jkdtRow(0).ToString.Equals(strCertificationID) Then
                            objDBParent.Execute(CreateSQL_UpdateJksBase(jkdtRow, CStr(objT_SHINSEIINFO("CURRENT_APPLY_KUBUN")), CStr(objT_SHINSEIINFO("FUTURE_SYUNYU_EXISTS_FLG")), CStr(dataRowsLast("KASAN_KBN"))))
                            ' The credit flag from the matching base row decides whether the units
                            ' table is updated for this applicant.
                            strSuteetasu = CStr(jkdtRow("CREDIT_FLAG"))
                            Exit For
                        End If
                    Next
                    ' Only state rows for this ID whose year (column 1) is at or after the start
                    ' year are updated.
                    For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_STATE").Rows
                        If jkdtRow(0).ToString.Equals(strCertificationID) AndAlso jkdtRow(1).ToString >= targetYear Then
                            objDBParent.Execute(CreateSQL_UpdateJksState(jkdtRow, dtmStartYM))
                        End If
                    Next
                    For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_KASAN").Rows
                        If jkdtRow(0).ToString.Equals(strCertificationID) AndAlso jkdtRow(1).ToString >= targetYear Then
                            Dim objTable_KsKasan As New DataTable
                            Dim iKasanUpdateCnt As Integer = 0
                            ' The row count decides between update and insert. The count query is
                            ' expected to return one row holding COUNT.
                            objDBParent.Fill(CreateSQL_CountJksKasan(strCertificationID, CStr(jkdtRow("TARGET_YEAR"))), objTable_KsKasan)
                            iKasanUpdateCnt = CInt(objTable_KsKasan.Rows(0)("COUNT"))
                            If iKasanUpdateCnt > 0 Then
                                objDBParent.Execute(CreateSQL_UpdateJksKasan(jkdtRow, dtmStartYM))
                            Else
                                objDBParent.Execute(CreateSQL_InsertJksKasan(jkdtRow))
                            End If
                        End If
                    Next
                    For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows
                        ' Detail rows for this ID from the start year onward are updated with the
                        ' start month passed along.
                        If jkdtRow(0).ToString.Equals(strCertificationID) AndAlso jkdtRow(1).ToString >= targetYear Then
                            objDBParent.Execute(CreateSQL_UpdateJksDetail(jkdtRow, dtmStartYM))
                        End If
                    Next
                    If strSuteetasu = "1" Then
                        For Each jkdtRow As DataRow In g_dstData.Tables("T_JKSDAITYO_UNITS").Rows
                            ' Units rows keep their year in column 2, not column 1 as in the other
                            ' tables.
                            If jkdtRow(0).ToString.Equals(strCertificationID) AndAlso jkdtRow(2).ToString >= targetYear Then
                                objDBParent.Execute(CreateSQL_UpdateJksUnits(jkdtRow, dtmStartYM))
                            End If
                        Next
                    End If

                Next

                '一覧を更新する
                For Each objT_SHINSEIINFO As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    Dim strHisCertificationID As String = CStr(objT_SHINSEIINFO("CERTIFICATION_ID"))

                    ' Runs after every applicant has been written, recalculating detail and units
                    ' through the same connection inside the transaction.
                    clsCalcCommon.funcCalcJKSDaityoDetailAndUnits(objDBParent, strHisCertificationID)

                Next

                g_dstData.Clear()
                g_dstData.AcceptChanges()
                ' The reload uses the open connection, so it runs inside the transaction and reads
                ' this save's writes.
                DataSearch(objDBParent, g_dstData, g_intDispMode, "")
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_012"))

                ' The CSV is written before Commit, so a CSV failure also rolls back the database
                ' changes.
                OutputCsvFile()
                objDBParent.Commit()
                blnRes = True
            Catch ex As System.Exception
                ' After the rollback, any CSV already written is deleted so no file remains for an
                ' update that was undone, and the exception is rethrown to the caller.
                objDBParent.Rollback()
                'CSVファイルが生成しているなら削除いたします！
                clsCsvCommon.DeleteFile(g_strCSVFullFileName)
                Throw ex
            Finally
                ' The connection is closed on every path. The Using block then disposes the
                ' object.
                objDBParent.Close()
                'ログ出力
                WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]DataInsert：終了")
            End Try
        End Using
        Return blnRes

    End Function

#End Region

#End Region
End Class
