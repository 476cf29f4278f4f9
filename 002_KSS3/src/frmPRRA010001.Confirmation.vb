' Confirms the screened applications on this form, saves them, writes a CSV export and reloads
' what was saved. btnDecide_Click drives it: after the user agrees, it checks the loaded rows and
' the two document-number boxes, checks the application's state in the database, and calls
' dataInsert. When the insert succeeds it exports, empties the five tables in dstData, reloads
' them with DataSearch, re-derives each row's STATUS with setStatus and rebuilds the grid.
' dstData, iSinseiNo and strSchoolFile are shared by nearly every method here. Each database
' helper opens its own clsDBCommon and closes it in a Finally or by leaving the Using block.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System
Imports System.Text
Imports System.Windows.Forms

Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

    'フォームID、帳票ID

    'テーブル名

#Region "イベント"

    ''' <summary>
    ''' The order of checks matters: cheap input checks come first, and the database checks that can
    ''' change data come last. DuplicateStateManegeSearch may delete and commit state rows before
    ''' dataInsert runs.
    ''' </summary>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click

        Dim dvRow As DataRow
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnDecide_Click：開始", Nothing)

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            ' Only OK goes on. Cancel or closing the dialog skips everything, and the Finally
            ' block still hides the progress bar.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                'チェック「認定状況」 
                If funcCheckFolder(OutputPath) = False Then Exit Sub

                ' A row marked "99" (excluded) needs a reason. The first such row with an empty
                ' REASON stops the save, and the warning names its CERTIFICATION_ID.
                For Each dvRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                    If dvRow("CERTIFICATE_STATUS") = "99" Then '認定状況⇒対象外の場合

                        If dvRow("REASON").ToString = "" Then '事由が未入力だったら

                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("frmPRRA010001", "MSG_019", dvRow("CERTIFICATION_ID").ToString, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Exit Sub

                        End If

                    End If

                Next

                ''認定文書番号が入力してあるか？
                If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then
                    ' The approval and rejection document numbers are both required. Each has its
                    ' own message so the user knows which box is empty.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                '文字数チェック
                If CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    ' The limit of 40 is passed to CheckByteCount and also shown in the message,
                    ' so both values must change together.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                'タブ・改行チェック
                If ContainsVbTabInTextControl(Me, False) Then Exit Sub

                'データ取得済チェック
                If DuplicateStateManegeSearch() = False Then
                    ' Reached when the application is in a closed state, the user cancels, or a
                    ' student check fails. Nothing has been inserted at that point.
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                'ファイル名作成
                funcMakeCSVFileName(strOutCsvName)
                ' Adds the fixed suffix "_A-5" and ".csv" to the base name in strOutCsvName; a
                ' base of "X" gives "X_A-5.csv".
                strCSVFullFileName = strOutCsvName & "_" & "A-5" & ".csv"

                '確定処理
                If dataInsert() Then

                    ' The success message is shown before the CSV export runs, so an export
                    ' exception comes after the user has already seen success.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    'CSVファイル出力
                    arReportsParam(4) = iSinseiNo
                    ' Slot 4 of arReportsParam receives the application number just before the
                    ' export.
                    csvOut()

                    '初期化
                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    ' All five tables are emptied before DataSearch refills them, so the reload
                    ' does not stack on the rows that were just saved.
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()

                    ' Commits the now-empty tables so no pending row states carry over into the
                    ' reload.
                    dstData.AcceptChanges()

                    'データ取得
                    DataSearch(dstData, True)

                    'ステータス 設定
                    setStatus()
                    ' setStatus must run before the grid is built so the STATUS values it assigns
                    ' are the ones displayed.
                    setDataGridView()

                    ' dispParts(False) hides the check column and the first No. column and shows
                    ' column 3, the opposite of subInit's layout. The Decide button is then hidden
                    ' so the same data cannot be confirmed twice.
                    bDispFlg = True

                    'パーツ表示設定
                    dispParts(False)

                    'ボタン非活性
                    btnDecide.Hide()

                Else
                    ' On a failed insert the tables are not cleared or reloaded, and the Print
                    ' button keeps its earlier visibility.
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If


                ' Print is offered only when the reload returned at least one base row.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                    btnPrint.Show()
                Else
                    btnPrint.Hide()
                End If

            End If

        Catch ex As Exception
            ' Exceptions go to the caller. This handler shows no error message of its own.
            Throw ex
        Finally
            ' Runs on every exit, including each Exit Sub above, so the progress bar is always
            ' hidden and the end trace is always written.
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnDecide_Click：終了", Nothing)
        End Try

    End Sub


#End Region

#Region "メソッド"

    ''' <summary>
    ''' チェック(確認)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkParam() As Boolean

        ' Returns True only when both checks pass. The first failure shows its warning and returns
        ' False.
        Try

            'ステータスが変更 or 対象外データが1件でもある
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & clsDefine.enmStatus.Update).Length > 0 _
                Or dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & clsDefine.enmStatus.Fumei).Length > 0 Then

                ' Any base row whose STATUS is Update or Fumei blocks the check. Given setStatus,
                ' only rows with the effective value "2" (Regist) or already marked Delete get
                ' through.
                clsMsgCommon.funcShowMsgWarning( _
                    clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxButtons.OK, _
                    MessageBoxDefaultButton.Button1)

                chkParam = False
                Exit Function

            End If

            'データ取得済チェック
            If DuplicateDataSearch() = False Then

                ' A False from DuplicateDataSearch means at least one loaded CERTIFICATION_ID is
                ' already among the registered records.
                clsMsgCommon.funcShowMsgWarning( _
                    clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxButtons.OK, _
                    MessageBoxDefaultButton.Button1)

                'ステータスバー初期化
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)


                chkParam = False
                Exit Function

            End If

        Catch ex As Exception
            Throw ex
        End Try

        chkParam = True

    End Function
    ''' <summary>
    ''' 更新状況管理テーブルの申請情報の状態がデータ取得済かどうかチェック
    ''' </summary>
    ''' <returns></returns>
    Private Function DuplicateStateManegeSearch() As Boolean

        ' Starts as True, so a missing state row means the confirmation may go ahead with nothing
        ' changed.
        Dim blnRet As Boolean = True
        Dim strStatus As String = ""
        Dim blnFlg As Boolean

        Try

            Using db As New clsDBCommon
                Try

                    db.Open(strSchoolFile)
                    ' The transaction is committed only on the delete path. Every other exit
                    ' leaves it uncommitted when the Finally closes the connection.
                    db.BeginTransaction()

                    Dim Click_dr1 As DataTable = New DataTable
                    db.Fill(CreateSQL_SearchSinseiRenban(iSinseiNo), Click_dr1)

                    ' Only the first returned row is examined, so the SQL built from iSinseiNo
                    ' decides which state record counts.
                    If Click_dr1.Rows.Count > 0 Then
                        'データが存在する場合
                        strStatus = Click_dr1.Rows(0).Item("SYORI_KBN").ToString

                        Select Case strStatus
                            ' Processing codes 08, 09 and 10 are terminal states. The user is
                            ' warned and False is returned without asking anything.
                            Case "08", "09", "10"
                                '審査確定、審査決済、支給確定の場合は、処理しない。
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                                blnRet = False
                            ' Any other code, for example "07", asks whether to replace the
                            ' existing state. OK runs the student check first and deletes the
                            ' state rows only if that check passes.
                            Case Else
                                '取得済状態の場合
                                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                                    '更新状況管理テーブルの状態を削除に更新
                                    blnFlg = StudentShinseiCheck()
                                    ' StudentShinseiCheck uses its own connection, outside this
                                    ' transaction, and has already shown its warning when it
                                    ' returns False.
                                    If blnFlg = False Then
                                        'ステータスバー初期化
                                        subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                                        Return False
                                    End If
                                    ' The delete and the commit happen only after the user
                                    ' confirms and every student check returns zero.
                                    db.Execute(CreateSQL_DeleteStateManegeMax(iSinseiNo))
                                    '更新状況管理テーブルをコミット
                                    db.Commit()
                                Else
                                    'Cancelは支給資格審査画面へ戻る
                                    Return False
                                End If
                        End Select
                    End If

                Catch ex As Exception
                    '更新状況管理テーブルをロールバック
                    db.Rollback()
                    ' On any failure the state-table work is rolled back and the exception is
                    ' passed up.
                    Throw ex
                Finally
                    db.Close()
                End Try

            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' 　該当の申請データは存在している状態をチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StudentShinseiCheck() As Boolean
        ' True when every base row's count is zero or when the base table has no rows.
        Dim blnRet As Boolean = True
        Try
            Using db As New clsDBCommon

                Try
                    db.Open(strSchoolFile)

                    ' One count query per loaded row. The first row with a non-zero count shows a
                    ' single warning and stops the loop.
                    For Each dr1 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        Dim Click_dr1 As DataTable = New DataTable
                        db.Fill(CreateSQL_SearchStudentShinsei(dr1("CERTIFICATION_ID")), Click_dr1)
                        ' Rows(0) is read directly, so the query must always return one row with a
                        ' COUNT column.
                        If Click_dr1.Rows(0)("COUNT") <> 0 Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            blnRet = False
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    Throw ex
                Finally
                    db.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return blnRet
    End Function
    ''' <summary>
    ''' 　該当の申請データがデータ追加に保存されたかどうかチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DuplicateDataSearch() As Boolean

        Try

            ' A separate DataSet is used so the registered rows never mix with the rows on screen.
            Dim dstDataNew As New DataSet
            'テーブル枠作成
            Dim tableschema As DataTable = funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            'ステータスは管理用なので追加
            tableschema.Columns.Add("ROW_ID", Type.GetType("System.Decimal")) 'ローデータＩＤ
            ' The schema is read from the database and given the two extra columns dstData's base
            ' table has, so it has the same shape as dstData's base table.
            tableschema.Columns.Add("STATUS", Type.GetType("System.Decimal")) 'ステータス　0：登録済データ
            dstDataNew.Tables.Add(tableschema)

            Using db As New clsDBCommon
                Try
                    db.Open(strSchoolFile)
                    '処理対象データ情報取得
                    db.Fill(CreateSQL_OldJksData_Search(), dstDataNew.Tables(T_JKSDAITYO_BASE))
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            'データ存在比較
            'データが存在する場合
            For Each dr1 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                ' Compares every loaded CERTIFICATION_ID with every registered one, n times m
                ' comparisons. The first match returns False and an empty table on either side
                ' returns True.
                For Each dr2 As DataRow In dstDataNew.Tables(T_JKSDAITYO_BASE).Rows
                    If dr1("CERTIFICATION_ID") = dr2("CERTIFICATION_ID") Then
                        Return False
                    End If
                Next
            Next

        Catch ex As Exception
            ' subException runs before the rethrow, so the caller also receives the error.
            Call subException(Me, ex)
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]subInit：開始", Nothing)

            ' The master data is chosen by the current school type and course and is kept in
            ' drGendoMaster for later use.
            drGendoMaster = funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            '画面表示フラグ
            Me.WindowState = FormWindowState.Maximized
            'Rowを固定にする
            dgvRegister.Columns(2).Frozen = True 'No.

            lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            dgvInitialize(dgvRegister)

            '認定対象期間 
            txtCBunSyoNoOk.Clear()
            txtCBunSyoNoNg.Clear()
            ' Setting the date pickers' Text to an empty string clears any date left on screen.
            dtpCertificateDay.Text = ""
            dtpNoticeDay.Text = ""

            ' Both action buttons start hidden. Other code must show them once data is loaded.
            btnDecide.Hide()
            btnPrint.Hide()


            'dgv行色設定
            row1.ForeColor = DEF_DGV_DCS_BACK_COLOR_LIST
            ' Setting ForeColor equal to BackColor makes each row control a plain block of its
            ' grid colour.
            row1.BackColor = DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle

            row2.ForeColor = DGV_BACK_COLOR_WARNING
            row2.BackColor = DGV_BACK_COLOR_WARNING
            row2.BorderStyle = BorderStyle.FixedSingle

            row3.ForeColor = DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle

            row4.ForeColor = DGV_BACK_COLOR_ERROR
            row4.BackColor = DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle

            'パーツ表示設定

            ' ボタン等のパーツの表示設定をする

            dgvRegister.Columns(2).Visible = True 'No.
            ' Column 2 shown and column 3 hidden is the opposite of dispParts(False), which
            ' btnDecide_Click applies after a save.
            dgvRegister.Columns(3).Visible = False 'No.#

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 状態を一括設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setStatus()

        For Each drRow As Object In dstData.Tables(T_JKSDAITYO_BASE).Rows
            ' The effective value is SHINSEIINFO_SETVALUE when it is present, otherwise
            ' CERTIFICATE_STATUS. A value of "2" marks the row Regist unless it is already Delete,
            ' so deletions are kept.
            If IIf(IsDBNull(drRow.item("SHINSEIINFO_SETVALUE")), drRow.item("CERTIFICATE_STATUS"), drRow.item("SHINSEIINFO_SETVALUE")) = "2" Then
                If drRow.Item("STATUS") <> clsDefine.enmStatus.Delete Then
                    drRow.Item("STATUS") = clsDefine.enmStatus.Regist
                End If
            Else
                ' "99" becomes Fumei and any other value, such as "1", becomes Update. chkParam
                ' rejects both of those states.
                If IIf(IsDBNull(drRow.item("SHINSEIINFO_SETVALUE")), drRow.item("CERTIFICATE_STATUS"), drRow.item("SHINSEIINFO_SETVALUE")) = "99" Then
                    drRow.Item("STATUS") = clsDefine.enmStatus.Fumei
                Else
                    drRow.Item("STATUS") = clsDefine.enmStatus.Update
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' パーツ表示設定関数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub dispParts(ByVal bFlg As Boolean)

        ' ボタン等のパーツの表示設定をする
        dgvRegister.Columns(1).Visible = bFlg 'チェック
        ' True shows columns 1 and 2 and hides 3. False does the reverse, so exactly one of the
        ' two No. columns is visible.
        dgvRegister.Columns(2).Visible = bFlg 'No.
        dgvRegister.Columns(3).Visible = Not bFlg 'No.

    End Sub

    ''' <summary>
    ''' データ検索
    ''' </summary>
    ''' <param name="dstData">データセット</param>
    ''' <param name="bDisp">表示・非表示フラグ True:非表示</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef dstData As DataSet, Optional ByVal bDisp As Boolean = False)

        Dim strSQL As String

        Try
            'テーブルデータ設定
            Using db As New clsDBCommon
                Try
                    db.Open(strSchoolFile)

                    ' The base table is filled first because whether the other four tables are
                    ' filled depends on its row count.
                    db.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))

                    '申請データ存在する場合更新する
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then

                        ' The four related tables are filled with the same bDisp flag as the base
                        ' query, so all five are filtered the same way.
                        db.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))
                        db.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))
                        db.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))
                        db.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))

                    End If


                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            strSQL = Nothing

        Catch ex As Exception

            Call subException(Me, ex)
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' 印刷時に日付をDBに保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdatePrintData() As Boolean

        ' Stays False unless every row's updates have been committed.
        UpdatePrintData = False

        Using db As New clsDBCommon

            Try

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdatePrintData：開始", Nothing)

                db.Open(strSchoolFile)

                ' One transaction covers every row. A failure on any row rolls back all the
                ' notice-day and document-number updates.
                db.BeginTransaction()

                For Each drMain As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    db.Execute(CreateSQL_UpdateNoticeDay(drMain("CERTIFICATION_ID")))
                    ' The document number is chosen from the same effective status as setStatus:
                    ' SHINSEIINFO_SETVALUE, falling back to CERTIFICATE_STATUS when it is DBNull.
                    db.Execute(CreateSQL_UpdateBunsyoBangou(drMain("CERTIFICATION_ID"), IIf(IsDBNull(drMain("SHINSEIINFO_SETVALUE")), drMain("CERTIFICATE_STATUS"), drMain("SHINSEIINFO_SETVALUE"))))
                Next

                db.Commit()

                ' Set only after Commit returns. Failures leave it False and are rethrown, so a
                ' caller sees an exception rather than False.
                UpdatePrintData = True

            Catch ex As Exception
                db.Rollback()
                Throw ex
            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdatePrintData：終了", Nothing)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' T_38_学校別設定更新処理
    ''' </summary>
    ''' <param name="objData">申請データ</param>
    ''' <remarks></remarks>
    Private Sub UpdateSclSettisya(ByRef objData As Object)

        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdateSclSettisya：開始", Nothing)

                ' Connects with fileName rather than strSchoolFile, so this update can go to a
                ' different database from the screen's data.
                db.Open(fileName)

                'トランザクション Begin
                db.BeginTransaction()

                ' A single statement in its own transaction. A failure rolls it back and rethrows.
                db.Execute(CreateSQL_SclSettisyaUpdate(objData).ToString)

                'トランザクション Commit
                db.Commit()
            Catch ex As Exception
                'トランザクション Rollback
                db.Rollback()
                Throw ex
            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdateSclSettisya：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' T_24_学校更新処理
    ''' </summary>
    ''' <param name="objData">申請データ</param>
    ''' <remarks></remarks>
    Private Sub UpdateSchool(ByRef objData As Object)

        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdateSclSettisya：開始", Nothing)

                ' Uses fileName and the same one-statement transaction pattern as
                ' UpdateSclSettisya.
                db.Open(fileName)

                'トランザクション Begin
                db.BeginTransaction()

                db.Execute(CreateSQL_SchoolUpdate(objData).ToString)

                'トランザクション Commit
                db.Commit()
            Catch ex As Exception
                'トランザクション Rollback
                db.Rollback()
                Throw ex
            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]UpdateSclSettisya：終了", Nothing)
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' 登録済の台帳データを検索するSQLを作成
    ''' </summary>
    ''' <returns>SELECT文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_OldJksData_Search() As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sql As New StringBuilder
            ' The inner join returns only base records that have at least one matching
            ' T_JKSDAITYO_SYUNYU row, and a record with several income rows comes back once per
            ' match.
            sql.AppendLine("SELECT T_JKSDAITYO_BASE.* ")
            sql.AppendLine("FROM T_JKSDAITYO_BASE INNER JOIN T_JKSDAITYO_SYUNYU")
            sql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID")
            ' The delete flag and school filters sit in the ON clause. For an inner join this
            ' filters the same way a WHERE clause would.
            sql.AppendLine("AND T_JKSDAITYO_BASE.DELETE_FLG = 0")
            ' The school type and school code are passed through clsDBCommon.RpKg before being
            ' placed between the quotes.
            sql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sql.AppendLine("ORDER BY  T_JKSDAITYO_BASE.REGISTER_ID")
            sql.AppendLine("")

            Return sql.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：終了", Nothing)
        End Try


    End Function
#End Region

End Class
