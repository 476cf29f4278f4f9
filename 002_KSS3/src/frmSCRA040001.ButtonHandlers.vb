' Event handlers and helpers for a form that loads application records into the shared DataSet
' dstData, shows them in dgvRegister, and commits a certification decision. Both buttons end in
' the same refresh sequence: clear the seven tables, call DataSearch, then setDispBunsyoNo,
' setStatus and setDataGridView in that order, because the grid reads the CBUNSYO_NO_OK and STATUS
' values that the two earlier steps write into the base rows. The decide button validates two
' document-number text boxes and runs duplicate and state checks before updateDB writes to the
' database. UpdatePrintData and CreateSQL_UpdateNoticeDay stamp a decision date on every loaded
' row inside one transaction. bDispFlg, arReportsParam and the print and decide button visibility
' are the state these handlers leave for the rest of the form.
Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

#Region "クリックイベント"

    ''' <summary>
    ''' 表示ボタンクリック時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        ' Errors here go to subException rather than propagating, and the Finally block hides the
        ' progress display and logs the end even when the user cancels the confirmation.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]btnDisp_Click：開始")

            '処理中
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージの表示 MSG12
            If funcShowMsgQuestion(GetMessage(FRM_ID, C_MSG_NO_MSG012), MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then

                'データグリッドビューと各テーブルのクリア
                dgvRegister.Rows.Clear()
                ' Every table is emptied, not only the base table, so that DataSearch refills the
                ' set from nothing and the SYUNYU rows stay index-aligned with the base rows for
                ' setDataGridView.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                ' AcceptChanges after clearing leaves the set with no pending changes before
                ' DataSearch runs.
                dstData.AcceptChanges()

                ' The False argument is the one difference from the reload after a successful
                ' decision, which passes True.
                Call DataSearch(dstData, False)

                '表示用の文書番号を設定する
                Call setDispBunsyoNo()

                '状態の設定
                Call setStatus()

                ' This commits the STATUS and CBUNSYO_NO_OK values that setStatus and
                ' setDispBunsyoNo just wrote, so they are not left as pending edits.
                dstData.AcceptChanges()

                'データグリッドの再表示
                Call setDataGridView()

                ' bDispFlg is False after a plain display and True after a successful decision
                ' refresh.
                bDispFlg = False

                'データが0件の場合の処理
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then

                    '表示ボタンを押した際、データが0件の場合、印刷ボタンを非表示
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006"), MessageBoxIcon.Exclamation)
                    ' When nothing was found, printing is withheld until a later load returns at
                    ' least one base row.
                    btnPrint.Hide()

                Else
                    '表示ボタンを押した際、データが1件以上の場合、印刷ボタン表示
                    btnPrint.Show()
                End If

                '表示ボタンを押した際、認定（認可・不認可）ボタンを非表示
                btnDecide.Hide()

            End If

        Catch ex As Exception
            ' Unlike btnDecide_Click, which rethrows, this handler reports the error itself.
            subException(Me, ex)

        Finally
            '完了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]btnDisp_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 認定ボタンクリック時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click

        ' blnRet stays False unless updateDB reports success.
        Dim blnRet As Boolean = False
        Dim strMMsg01 As String

        ' Every Exit Sub and Return below still passes through Finally, which hides the progress
        ' display and writes the end log.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]btnDecide_Click：開始")

            '処理中
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージの表示
            If funcShowMsgQuestion(GetMessage(FRM_ID, C_MSG_NO_MSG007), MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then

                ' 必須チェック
                If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then
                    ' The check is the same for both document numbers: Nothing, empty or
                    ' whitespace-only text is rejected, and the message names the field.
                    funcShowMsgWarning(GetMessage(FRM_ID, C_MSG_NO_MSG013, "認定文書番号（認可）"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' 必須チェック
                If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then
                    funcShowMsgWarning(GetMessage(FRM_ID, C_MSG_NO_MSG013, "認定文書番号（不認可）"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' 文字バイトチェック
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    ' Each number may be at most 40 bytes as counted by CheckByteCount. Because of
                    ' the ElseIf, only the first field that fails is reported.
                    funcShowMsgWarning(GetMessage("clsCsvCommon", C_MSG_NO_MSG006, "認定文書番号（認可）", "40"), MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf clsCommon.CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                    funcShowMsgWarning(GetMessage("clsCsvCommon", C_MSG_NO_MSG006, "認定文書番号（不認可）", "40"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' タブ文字チェック
                If clsCommon.ContainsVbTabInTextControl(Me) Then
                    ' The whole form is scanned for tab characters, and the decision is aborted if
                    ' any text control holds one.
                    Exit Sub
                End If

                '重複チェック
                If Me.DuplicateStateManegeSearch() Then

                    '見込み以外のデータはすでに確定されております。
                    funcShowMsgWarning(GetMessage(FRM_ID, C_MSG_NO_MSG010), MessageBoxIcon.Exclamation)
                    '完了
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    ' When DuplicateStateManegeSearch reports a hit, the warning is shown and
                    ' nothing is written.
                    Exit Sub
                End If

                ' When DisideStateManegeSearch is True, the user must confirm a second time
                ' (MSG011) and StudentShinseiCheck must pass before updateDB runs. When it is
                ' False, both steps are skipped.
                If Me.DisideStateManegeSearch Then
                    strMMsg01 = GetMessage(FRM_ID, C_MSG_NO_MSG011)
                    If funcShowMsgQuestion(strMMsg01, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.OK Then
                        ' 完了
                        subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                        Exit Sub
                    End If

                    ' 再チェック
                    If StudentShinseiCheck() = False Then
                        ' 完了
                        subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                        ' A failed recheck stops the decision without any database write.
                        Exit Sub
                    End If
                End If

                'データグリッドのデータをDBに登録する
                blnRet = updateDB()

                ' The refresh below runs only after a successful update, and it repeats the
                ' display sequence so that the grid shows the committed state.
                If blnRet = True Then

                    ' メッセージの表示
                    funcShowMsgInformation(GetMessage(FRM_ID, C_MSG_NO_MSG008), MessageBoxIcon.Information)

                    ' 無条件に再表示
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    ' This clears the same seven tables as btnDisp_Click, in a different order,
                    ' before the reload.
                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                    dstData.Tables(T_GROUP_INFO).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()

                    dstData.AcceptChanges()

                    ' The application number is stored in slot 4 of the report parameters before
                    ' the reload, so later printing sees the current number.
                    arReportsParam(4) = iSinseiNo

                    ' True here marks the reload that follows a decision, as opposed to the False
                    ' used by the display button.
                    DataSearch(dstData, True)

                    '表示用の文書番号を設定する
                    Call setDispBunsyoNo()

                    '状態の設定
                    Call setStatus()

                    'データグリッド再表示
                    Call setDataGridView()

                    ' The decide button is hidden after a successful decision, so another decision
                    ' needs a fresh display first.
                    bDispFlg = True

                    '認定（認可・不認可）ボタン非表示
                    btnDecide.Hide()

                Else

                    '更新失敗の場合、メッセージを出力し処理を中断する
                    funcShowMsgErr(GetMessage(FRM_ID, C_MSG_NO_MSG009), MessageBoxIcon.Error)

                    ' On failure the grid and tables keep their pre-update contents, and the print
                    ' button visibility is left unchanged.
                    Return

                End If

                ' Print visibility follows the reloaded base row count, the same rule the display
                ' button uses.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    '認定ボタン押下後、認定済データが存在しない場合は、印刷ボタンを非表示
                    btnPrint.Hide()
                Else
                    'データが存在する場合は印刷ボタンを表示
                    btnPrint.Show()
                End If

            End If

        Catch ex As Exception
            ' The exception is rethrown to the caller after Finally has hidden the progress
            ' display.
            Throw ex

        Finally
            '完了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]btnDecide_Click：終了")
        End Try

    End Sub

#End Region

#Region "処理関数"

    ''' <summary>
    ''' 画面の項目の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]subInit：開始")

            ' The form always opens maximised.
            WindowState = FormWindowState.Maximized

            'Excelバージョン 0:2003 1:2007
            dgvInitialize(Me.dgvRegister, 1)

            ' The year shown in the header comes from clsDefine._strShoriNendo, while the SQL
            ' filter uses clsDefine._intShoriNendo.
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '認定ボタン非表示
            btnDecide.Hide()
            ' Both action buttons stay hidden until a display or decision enables them.
            btnPrint.Hide()

            ' Setting ForeColor equal to BackColor turns each row label into a solid colour
            ' swatch, so only the colour shows. Each swatch uses the same colour constant that the
            ' grid rows use.
            row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle

            row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle

            row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle

        Catch ex As Exception
            ' Errors are passed up to the caller after the end log is written.
            Throw ex

        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]subInit：終了")
        End Try

    End Sub

    ''' <summary>
    ''' データグリッドビューをセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' This rebuilds the grid from the base table row by row. It requires that the SYUNYU table
        ' has at least as many rows as the base table, in the same order, and that drGendoMaster
        ' holds a row 0.
        Try

            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]setGridDataView：開始")

            Dim i As Integer
            Dim strTmpNo As String
            Dim dtTable As DataTable

            '初期化
            strTmpNo = ""
            ' The grid is cleared here as well, so calling this method repeatedly never duplicates
            ' rows.
            Me.dgvRegister.Rows.Clear()

            '再描画を行わない
            Me.dgvRegister.ScrollBars = System.Windows.Forms.ScrollBars.None


            ' dtTable is only a local reference to the base table and is released after the loop.
            dtTable = Me.dstData.Tables(T_JKSDAITYO_BASE)

            'データグリッドにデータをセット
            For i = 0 To Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                ' The effective status is SHINSEIINFO_SETVALUE, or CERTIFICATE_STATUS when that
                ' value is DBNull. The same rule is used in setStatus, setDispBunsyoNo and
                ' UpdatePrintData.
                If IIf(IsDBNull(dtTable.Rows(i).Item("SHINSEIINFO_SETVALUE")), dtTable.Rows(i).Item("CERTIFICATE_STATUS"), dtTable.Rows(i).Item("SHINSEIINFO_SETVALUE")) = "2" Then
                    ' The certification ID is shown only for rows whose effective status is "2".
                    ' For example, a row with a null SETVALUE and CERTIFICATE_STATUS "2" shows its
                    ' ID, while any other value leaves the column blank.
                    strTmpNo = dtTable.Rows(i).Item("CERTIFICATION_ID").ToString
                Else
                    strTmpNo = ""
                End If

                ' The values are positional and must match the grid's column order. The first
                ' column is always blank, and the two limit columns come from drGendoMaster row 0,
                ' so they are the same on every line.
                Me.dgvRegister.Rows.Add( _
                                        "", _
                                        strTmpNo, _
                                        dtTable.Rows(i).Item("NAME").ToString, _
                                        dtTable.Rows(i).Item("NAME_KANA").ToString, _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, IIf(IsDBNull(dtTable.Rows(i).Item("SHINSEIINFO_SETVALUE")), dtTable.Rows(i).Item("CERTIFICATE_STATUS").ToString, dtTable.Rows(i).Item("SHINSEIINFO_SETVALUE").ToString)), _
                                        dtTable.Rows(i).Item("REASON").ToString, _
                                        dtTable.Rows(i).Item("CBUNSYO_NO_OK").ToString, _
                                        clsCommon.cnvDateTime(dtTable.Rows(i).Item("CERTIFICATE_DAY").ToString), _
                                        clsCommon.cnvDateTime(dtTable.Rows(i).Item("BIRTHDAY").ToString), _
                                        dtTable.Rows(i).Item("ADDRESS").ToString, _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dtTable.Rows(i).Item("COURSE").ToString), _
                                        clsCommon.cnvDateYearMonth(dtTable.Rows(i).Item("APPLY_DAY").ToString), _
                                        clsCommon.convArbchar(dtTable.Rows(i).Item("CREDIT_UNIT_FEES").ToString), _
                                       clsCommon.convArbchar(dtTable.Rows(i).Item("CREDIT_REDUCE_FEES").ToString), _
                                       clsCommon.convArbchar(drGendoMaster(0).Item("UNIT_GENDO").ToString), _
                                       clsCommon.convArbchar(dtTable.Rows(i).Item("CREDIT_REGISTER_UNITS").ToString), _
                                       clsCommon.convArbchar(dtTable.Rows(i).Item("PLAN_PAY_AMOUNT").ToString), _
                                       clsCommon.convArbchar(dtTable.Rows(i).Item("ZANKIKAN").ToString), _
                                       clsCommon.convArbchar(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), _
                                       clsCommon.convArbchar(dtTable.Rows(i).Item("ALL_UNITS").ToString), _
                                       clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("SHINSEI_SHINAI_FLG").ToString), _
                                       clsCommon.ConvCodeMaster("所得確認", Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_KAKUNIN").ToString), _
                                       clsCommon.convArbchar(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME").ToString), _
                                       clsCommon.convArbchar(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME_2").ToString), _
                                        clsCommon.ConvCodeMaster("所得確認", Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_KAKUNIN").ToString), _
                                         clsCommon.convArbchar(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME").ToString), _
                                         clsCommon.convArbchar(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME_2").ToString), _
                                         clsCommon.cnvMoneyArbcharTotal(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME").ToString, Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME_2").ToString, Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME").ToString, Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME_2").ToString), _
                                           clsCommon.ConvSyotokuGendoName(Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                        dtTable.Rows(i).Item("BIKOU").ToString _
                                        )
                '背景色とIDの取得
                If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS")) Then
                    ' The row colour is chosen from the STATUS value that setStatus assigned. Rows
                    ' whose STATUS is DBNull keep the default colour.
                    Call dgvChangeRowsColor(Me.dgvRegister, i, CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS")))
                End If

            Next

            '再描画を行う
            Me.dgvRegister.ScrollBars = System.Windows.Forms.ScrollBars.Both

            dtTable = Nothing

        Catch ex As Exception
            ' If an error occurs here, it is rethrown after the end log is written.
            Throw ex

        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]setGridDataView：終了")
        End Try

    End Sub

    ''' <summary>
    ''' ファイル名取得関数
    ''' </summary>
    ''' <param name="argStrFPath">ファイル名取得対象パス</param>
    ''' <returns>ファイル名</returns>
    ''' <remarks></remarks>
    Private Function geFileName(ByVal argStrFPath As String) As String

        '変数宣言
        Dim intPos As Integer '位置
        ' The method returns the text after the last backslash. For "C:\a\b.xls", InStrRev gives
        ' 5, so Substring(5, 5) returns "b.xls". When there is no backslash, InStrRev gives 0 and
        ' the whole path is returned.
        Dim strFileName As String '取得ファイル名


        'ファイル名初期化
        strFileName = ""

        ' A Nothing path makes Substring throw. The exception is swallowed here, so the caller
        ' gets an empty string.
        Try
            '最後のパス区切り文字を取得する
            intPos = InStrRev(argStrFPath, "\")

            '最後のパス区切り文字以降の文字列を抽出しファイル名を取得
            strFileName = argStrFPath.Substring(intPos, (argStrFPath.Length - intPos))

        Catch ex As Exception
            'ファイル名を取得できない場合は何もしない
        End Try

        ' An empty input yields an empty result.
        Return strFileName

    End Function

    ''' <summary>
    ''' 状態関数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setStatus()

        ' tmp is declared as Object, so the Item calls below are resolved at run time.
        Dim tmp As Object

        ' STATUS is derived from the effective status of each base row: "2" becomes 1, "99"
        ' becomes 4, and anything else, including an empty value, becomes 2. setDataGridView
        ' passes this number to dgvChangeRowsColor.
        For Each tmp In Me.dstData.Tables(T_JKSDAITYO_BASE).Rows
            If IIf(IsDBNull(tmp.item("SHINSEIINFO_SETVALUE")), tmp.item("CERTIFICATE_STATUS"), tmp.item("SHINSEIINFO_SETVALUE")) = "2" Then
                ' Effective status "2" is the only case that also shows the certification ID in
                ' the grid.
                tmp.Item("STATUS") = 1
            ElseIf IIf(IsDBNull(tmp.item("SHINSEIINFO_SETVALUE")), tmp.item("CERTIFICATE_STATUS"), tmp.item("SHINSEIINFO_SETVALUE")) = "99" Then
                tmp.Item("STATUS") = 4
            Else
                ' Every value that is neither "2" nor "99" falls into this case.
                tmp.Item("STATUS") = 2
            End If
        Next

    End Sub

    ''' <summary>
    ''' 文書番号に表示用の文書番号を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDispBunsyoNo()

        ' This must run before setDataGridView, which shows CBUNSYO_NO_OK in the document-number
        ' column.
        Try
            Dim rowData As DataRow

            '文書番号の設定
            For Each rowData In dstData.Tables(T_JKSDAITYO_BASE).Rows
                ' For rows whose effective status is "99", the NG document number is copied over
                ' the OK one, so a single grid column shows whichever number applies to the row.
                ' The change lives only in the DataSet unless the data is written back later.
                If IIf(IsDBNull(rowData.Item("SHINSEIINFO_SETVALUE")), rowData.Item("CERTIFICATE_STATUS"), rowData.Item("SHINSEIINFO_SETVALUE")) = "99" Then
                    rowData.Item("CBUNSYO_NO_OK") = rowData.Item("CBUNSYO_NO_NG")
                End If
            Next
        Catch ex As Exception
            ' Any failure is rethrown to the caller.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 状況の更新（帳票出力用）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdatePrintData() As Boolean
        ' The method returns True only after the commit succeeds. On error it rethrows instead of
        ' returning False.
        Dim blnRet As Boolean = False

        ' The Using block disposes the connection even when an exception escapes the Try.
        Using sqlConn As New clsDBCommon

            Try
                ' ログ出力開始
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]UpdatePrintData：開始")

                ' 接続
                sqlConn.Open(strSchoolFile)

                ' トランザクション開始
                sqlConn.BeginTransaction()

                ' Two statements are executed for each base row inside a single transaction, so a
                ' failure on any row rolls back the updates for every row.
                For Each row As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    ' 決定日
                    sqlConn.Execute(CreateSQL_UpdateNoticeDay(row.Item("CERTIFICATION_ID")))

                    '文書番号・送信日付 決定日を更新する場合に一緒に行う
                    sqlConn.Execute(CreateSQL_UpdateBunsyoBangou(row.Item("CERTIFICATION_ID"), IIf(IsDBNull(row.Item("SHINSEIINFO_SETVALUE")), row.Item("CERTIFICATE_STATUS"), row.Item("SHINSEIINFO_SETVALUE"))))
                Next

                ' コミット
                sqlConn.Commit()
                ' blnRet is set only after Commit, so a failed commit never reports success.
                blnRet = True
            Catch ex As Exception
                ' ロールバック
                sqlConn.Rollback()
                ' The rollback happens before the rethrow, and the Finally block then closes the
                ' connection and logs the end.
                Throw ex
            Finally
                ' 切断
                sqlConn.Close()
                ' ログ出力終了
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]UpdatePrintData：終了")
            End Try

        End Using
        ' This line is reached only on success, because every failure path rethrows.
        Return blnRet
    End Function

    ''' <summary>
    ''' 決定日の更新ＳＱＬの作成
    ''' </summary>
    ''' <returns>作成したＳＱＬ</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDay(ByVal dCertificationID As String) As String
        ' strSQL is assigned only inside the Try block, and any failure rethrows before the
        ' Return.
        Dim strSQL As String

        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_UpdateNoticeDay：開始")

            ' The statement is built as text with embedded values rather than as a parameterised
            ' command.
            Dim stbSQL As New System.Text.StringBuilder

            stbSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            ' The decision date is read from dtpNoticeDay's text, normalised to yyyy/MM/dd and
            ' passed through funcCnvDateToDBDate. If the text cannot be parsed, CDate throws.
            stbSQL.AppendLine("SET DECIDE_DAY = " & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' Embedded single quotes are doubled, so an ID such as AB'1 is written as 'AB''1'.
            stbSQL.AppendLine("WHERE CERTIFICATION_ID = '" & Replace(dCertificationID, "'", "''") & "'")
            ' The subquery limits the update to application rows whose serial number matches a
            ' state-management row for this ID under the current prefecture, school type, school,
            ' course and year, with SYORI_KBN '01'.
            stbSQL.AppendLine("AND SCHOOL_SERIAL_NUMBER IN ")
            stbSQL.AppendLine("( ")
            stbSQL.AppendLine("  SELECT ")
            stbSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            stbSQL.AppendLine("  FROM ")
            stbSQL.AppendLine("    T_SHINSEIINFO ")
            stbSQL.AppendLine("  INNER JOIN ")
            stbSQL.AppendLine("    T_STATE_MANAGE ")
            stbSQL.AppendLine("  ON ")
            stbSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            ' The same quote doubling is applied to the ID inside the subquery.
            stbSQL.AppendLine("  WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & Replace(dCertificationID, "'", "''") & "' ")
            stbSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & Replace(clsDefine._strTDFKCode, "'", "''") & "' ")
            stbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            stbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            stbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")
            ' The year is an integer, so it is embedded without quote doubling.
            stbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The processing category is fixed at '01' for this screen.
            stbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '01' ")
            stbSQL.AppendLine(") ")

            ' The completed statement is ready to pass to clsDBCommon.Execute.
            strSQL = stbSQL.ToString

        Catch ex As Exception
            ' Any failure while building the statement is passed to the caller.
            Throw ex

        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_UpdateNoticeDay：終了")
        End Try

        ' The caller executes this statement inside its own open transaction.
        Return strSQL
    End Function

#End Region

End Class
