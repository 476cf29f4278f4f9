''' <summary>
''' 都道府県マスタ
''' </summary>
Public Class frmCMMM010001

    ''' <summary>FORM_ID</summary>
    Private Const FRM_ID As String = "frmCMMM010001"
    ''' <summary>FORM_NAME</summary>
    Private Const FRM_NAME As String = "都道府県マスタ"

    ''' <summary>ダブルクリック行保持</summary>
    Private lngRowIdx As Long = -1
    ''' <summary>
    ''' Both dataSearch and btnUpdate_Click open this database file, so reading and updating go to
    ''' the same file under the configured folder.
    ''' </summary>
    Private strDBFile As String = clsDefine._strConfDbFolder & "\MASTER.db"
    ''' <summary>
    ''' The SQL reads and writes the table M_TDFK. This value is only the name of the DataTable that
    ''' Fill creates inside the DataSet, and dataSearch uses the same name to read the rows back.
    ''' </summary>
    Private strTableName As String = "T_TDFK_MASTER"

    '****************************************************************
    'イベント
    '****************************************************************

    ''' <summary>閉じるボタン押下</summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            Me.Close()

        Catch ex As Exception
            ' Exceptions are handed to subException here and not rethrown, because this is an
            ' event handler and nothing above it would catch them.
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>フォームロード</summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    Private Sub frmCMMM010001_Load(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles MyBase.Load
        ' The order matters: subInit sets up and styles the grid columns before dataSearch adds
        ' rows to them. Both of those methods rethrow, so a failure in either one ends up in this
        ' Catch.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMMM010001_Load：開始", Nothing)

            '初期化
            subInit()
            sysInitialize(Me)
            '都道府県マスタのデータを取得
            dataSearch()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMMM010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>都道府県マスタ一覧選択変更</summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    Private Sub gdvMain_CellEnter(ByVal sender As System.Object, _
                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                  Handles dgvMain.CellEnter
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]gdvMain_CellEnter：開始", Nothing)

            ' CellEnter fires on every cell change, including moves between columns of the same
            ' row. Comparing against lngRowIdx reloads the text boxes only when the row changes,
            ' so unsaved edits survive sideways moves. Because lngRowIdx starts at -1, the first
            ' entry always loads.
            If lngRowIdx <> e.RowIndex Then '別の行が選択された時のみ
                lngRowIdx = e.RowIndex
                ' setDatail reads lngRowIdx, so the index must be stored before the call.
                Call setDatail() '選択された行の内容を表示する
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]gdvMain_CellEnter：終了", Nothing)
        End Try
    End Sub

    ''' <summary>更新ボタン押下場合</summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnUpdate.Click
        'データチェック
        If DataCheck() = False Then Exit Sub
        'タブ文字が含まれている場合、エラー
        If ContainsVbTabInTextControl(Me, False) = True Then Exit Sub

        ' Validation and the tab check run before the confirmation prompt. The default button is
        ' Cancel (Button2), so anything but OK writes nothing. The start trace line is written
        ' only after OK, which means cancelled and invalid attempts leave no btnUpdate_Click
        ' trace.
        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                               MessageBoxIcon.Question, _
                               MessageBoxButtons.OKCancel, _
                               MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.OK Then
            ' The Using block disposes conn even when the Catch path runs, after Finally has
            ' already called Close.
            Using conn As New clsDBCommon
                Try
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：開始", Nothing)

                    ' With no row selected, the block is skipped and the only visible effect is
                    ' that nothing happens.
                    If lngRowIdx <> -1 Then '選択行がある場合
                        conn.Open(strDBFile)
                        conn.BeginTransaction()
                        ' The SQL is built at this moment from the current text box contents and
                        ' from cell 0 of row lngRowIdx. Any edit to the text boxes made before OK
                        ' was pressed is therefore included.
                        conn.Execute(CreateSQL_TdfkUpdate)
                        conn.Commit()
                        ' The success message appears only after Commit has returned.
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_002", "", "", ""), _
                                               MessageBoxIcon.Information, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxDefaultButton.Button1)

                        ' Cells 2 to 8 are written back so the grid matches the database without a
                        ' new query. The indices follow the column order of Rows.Add in
                        ' dataSearch. Cells 0 and 1, the code and the name, are never edited, so
                        ' they are not written.
                        Me.dgvMain.Rows(lngRowIdx).Cells(2).Value = Me.txtTiji.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(3).Value = Me.txtTijiName.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(4).Value = Me.txtKyouikuIinkai.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(5).Value = Me.txtShiritsuTantousha.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(6).Value = Me.txtShiritsuTel.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(7).Value = Me.txtKouritsuTantousha.Text
                        Me.dgvMain.Rows(lngRowIdx).Cells(8).Value = Me.txtKouritsuTel.Text

                    End If
                Catch ex As Exception
                    ' Any failure in open, execute or commit ends here, is rolled back and is
                    ' reported through subException. Because the grid writes come after Commit, the grid keeps its
                    ' old values.
                    conn.Rollback()
                    subException(Me, ex)
                Finally
                    conn.Close()
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：終了", Nothing)
                End Try
            End Using
        End If
    End Sub

    '****************************************************************
    'ファンクション
    '****************************************************************

    ''' <summary>選択された行の内容を表示する</summary>
    Private Sub setDatail()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDatail：開始", Nothing)

            If lngRowIdx <> -1 Then '選択行がある場合
                ' The cells hold strings because dataSearch adds ToString results. A NULL database
                ' column therefore shows here as an empty string, since DBNull.ToString returns
                ' String.Empty.
                Me.txtCode.Text = Me.dgvMain.Rows(lngRowIdx).Cells(0).Value
                Me.txtTDFK.Text = Me.dgvMain.Rows(lngRowIdx).Cells(1).Value
                Me.txtTiji.Text = Me.dgvMain.Rows(lngRowIdx).Cells(2).Value
                Me.txtTijiName.Text = Me.dgvMain.Rows(lngRowIdx).Cells(3).Value
                Me.txtKyouikuIinkai.Text = Me.dgvMain.Rows(lngRowIdx).Cells(4).Value
                Me.txtShiritsuTantousha.Text = Me.dgvMain.Rows(lngRowIdx).Cells(5).Value
                Me.txtShiritsuTel.Text = Me.dgvMain.Rows(lngRowIdx).Cells(6).Value
                Me.txtKouritsuTantousha.Text = Me.dgvMain.Rows(lngRowIdx).Cells(7).Value
                Me.txtKouritsuTel.Text = Me.dgvMain.Rows(lngRowIdx).Cells(8).Value
            End If

        Catch ex As Exception
            ' Errors are reported here and not rethrown. As a result, callers such as
            ' gdvMain_CellEnter and dataSearch continue as though the call had succeeded.
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDatail：終了", Nothing)
        End Try
    End Sub

    ''' <summary>初期化</summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)
            ''ウィンドウ最大化
            Me.WindowState = FormWindowState.Maximized

            ' The column indices 0 and 1 must already exist when this runs, because the styling
            ' below addresses them directly.
            dgvInitialize(dgvMain)
            Me.dgvMain.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgvMain.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' The grey background marks the code and name columns, which this form shows but never
            ' updates.
            Me.dgvMain.Columns(0).DefaultCellStyle.BackColor = Color.LightGray
            Me.dgvMain.Columns(1).DefaultCellStyle.BackColor = Color.LightGray
            ' Rows cannot be deleted from the grid. The form only edits existing master rows and
            ' has no delete path.
            Me.dgvMain.AllowUserToDeleteRows = False

        Catch ex As Exception
            ' Rethrowing passes the failure to frmCMMM010001_Load, which reports it through
            ' subException.
            Throw (ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>都道府県マスタの取得</summary>
    Private Sub dataSearch()
        ' Only the success path reaches the explicit Close. On failure, disposal at End Using is
        ' what releases the connection.
        Using conn As New clsDBCommon
            Dim ds As DataSet

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dataSearch：開始", Nothing)

                conn.Open(strDBFile)

                ds = New DataSet
                ' Fill stores the result under strTableName. Every row read below looks the table
                ' up by that same name.
                conn.Fill(CreateSQL_TdfkSelect(), ds, strTableName)

                '取得データを表示する
                For i As Integer = 0 To ds.Tables(strTableName).Rows.Count - 1

                    '**** 一覧表示 ****
                    With Me.dgvMain
                        ' The order of the arguments defines the cell indices used elsewhere: 0 is
                        ' TDFK_ID (used in the UPDATE WHERE clause), 1 is TDFK_NAME, and 2 to 8
                        ' are the editable fields, which map to txtTiji through txtKouritsuTel.
                        .Rows.Add(ds.Tables(strTableName).Rows(i)("TDFK_ID").ToString, _
                                  ds.Tables(strTableName).Rows(i)("TDFK_NAME").ToString, _
                                  ds.Tables(strTableName).Rows(i)("CHIJI").ToString, _
                                  ds.Tables(strTableName).Rows(i)("CHIJI_NAME").ToString, _
                                  ds.Tables(strTableName).Rows(i)("KYOUIKU_IINKAI_NAME").ToString, _
                                  ds.Tables(strTableName).Rows(i)("SHIRITSU_TANTO_NAME").ToString, _
                                  ds.Tables(strTableName).Rows(i)("SHIRITSU_TEL_NO").ToString, _
                                  ds.Tables(strTableName).Rows(i)("KOURITSU_TANTO_NAME").ToString, _
                                  ds.Tables(strTableName).Rows(i)("KOURITSU_TEL_NO").ToString)
                        ' setDatail fills the text boxes only if lngRowIdx has already been set,
                        ' for example by a CellEnter raised while the first row was added. If
                        ' lngRowIdx is still -1, this call does nothing.
                        If i = 0 Then
                            setDatail()
                        End If
                    End With
                Next

                conn.Close()

                '★取得件数が0件の場合、コントロールを使用不可にする
                If Me.dgvMain.Rows.Count = 0 Then
                    ' With zero rows there is no row for an UPDATE to target, so the button and
                    ' the editable boxes are disabled. txtCode and txtTDFK are not touched here.
                    FormControlEnabled(False)
                Else
                    FormControlEnabled(True)
                End If

            Catch ex As Exception
                ' Rethrown to frmCMMM010001_Load. Rows already added to the grid before the
                ' failure stay in it.
                Throw (ex)
            Finally
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dataSearch：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>フォームのコントロールの使用可否を操作する</summary>
    ''' <param name="bolEnabled">使用可否</param>
    Private Sub FormControlEnabled(ByVal bolEnabled As Boolean)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]FormControlEnabled：開始", Nothing)

            ' Only the update button and the seven editable text boxes are toggled. This matches
            ' the seven fields that DataCheck validates and that the UPDATE writes.
            Me.btnUpdate.Enabled = bolEnabled
            Me.txtTiji.Enabled = bolEnabled
            Me.txtTijiName.Enabled = bolEnabled
            Me.txtKyouikuIinkai.Enabled = bolEnabled
            Me.txtShiritsuTantousha.Enabled = bolEnabled
            Me.txtShiritsuTel.Enabled = bolEnabled
            Me.txtKouritsuTantousha.Enabled = bolEnabled
            Me.txtKouritsuTel.Enabled = bolEnabled

        Catch ex As Exception
            Throw (ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]FormControlEnabled：終了", Nothing)
        End Try
    End Sub

    ''' <summary>登録・更新チェック</summary>
    ''' <returns>結果</returns>
    Private Function DataCheck() As Boolean
        ' The seven checks run in screen order and stop at the first field that fails, which shows
        ' one warning naming that field. True is returned only when every field is within its byte
        ' limit.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataCheck：開始", Nothing)
            '知事
            If CheckByteCount(txtTiji.Text, 100) = False Then
                ' The MSG_003 arguments are the field label and the limit text. The names and the
                ' board field allow 100 bytes.
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "知事", "100バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '知事氏名
            If CheckByteCount(txtTijiName.Text, 100) = False Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "知事氏名", "100バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '教育委員会
            If CheckByteCount(txtKyouikuIinkai.Text, 100) = False Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "教育委員会", "100バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '私立担当
            If CheckByteCount(txtShiritsuTantousha.Text, 100) = False Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "私立担当", "100バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '私立担当電話番号
            If CheckByteCount(txtShiritsuTel.Text, 40) = False Then
                ' The two phone number fields use the smaller limit of 40 bytes. The label and
                ' limit passed to MSG_003 must match the number given to CheckByteCount.
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "私立担当電話番号", "40バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '公立担当
            If CheckByteCount(txtKouritsuTantousha.Text, 100) = False Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "公立担当", "100バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
            '公立担当電話番号
            If CheckByteCount(txtKouritsuTel.Text, 40) = False Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "公立担当電話番号", "40バイト以内", ""), _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            ' An exception during the checks returns False without showing any message, so
            ' btnUpdate_Click exits silently and nothing is written.
            Return False
        Finally
            ' The end trace line is written on every path, including the early Return False exits
            ' inside the Try.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataCheck：終了", Nothing)
        End Try

        ' This line is reached only when no check failed and no exception occurred.
        Return True
    End Function

    '****************************************************************
    'その他Function
    '****************************************************************

    ''' <summary>SQL都道府県マスタ取得を作成</summary>
    Private Function CreateSQL_TdfkSelect() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_TdfkSelect：開始", Nothing)

            Dim sql As New Text.StringBuilder

            ' SELECT * must still return every column name that dataSearch reads. Renaming a
            ' column in M_TDFK breaks the grid load at the first row.
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_TDFK ")
            ' The ordering fixes the grid row order, so row 0 is the lowest TDFK_ID. That is the
            ' row that dataSearch may show first.
            sql.AppendLine("ORDER BY TDFK_ID ")

            Return sql.ToString

        Catch ex As Exception
            Throw (ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_TdfkSelect：終了", Nothing)
        End Try
    End Function

    ''' <summary>SQL都道府県マスタ更新を作成</summary>
    ''' <returns>SQ選択</returns>
    Private Function CreateSQL_TdfkUpdate() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_TdfkUpdate：開始", Nothing)

            Dim sql As New Text.StringBuilder

            sql.AppendLine("UPDATE M_TDFK ")
            ' Each text value passes through clsDBCommon.RpKg before it is placed between single
            ' quotes. All seven SET values and the WHERE key are handled the same way.
            sql.AppendLine("SET     CHIJI                = '" & clsDBCommon.RpKg(Me.txtTiji.Text) & "'")
            sql.AppendLine(" ,      CHIJI_NAME           = '" & clsDBCommon.RpKg(Me.txtTijiName.Text) & "'")
            sql.AppendLine(" ,      KYOUIKU_IINKAI_NAME  = '" & clsDBCommon.RpKg(Me.txtKyouikuIinkai.Text) & "'")
            sql.AppendLine(" ,      SHIRITSU_TANTO_NAME  = '" & clsDBCommon.RpKg(Me.txtShiritsuTantousha.Text) & "'")
            sql.AppendLine(" ,      SHIRITSU_TEL_NO      = '" & clsDBCommon.RpKg(Me.txtShiritsuTel.Text) & "'")
            sql.AppendLine(" ,      KOURITSU_TANTO_NAME  = '" & clsDBCommon.RpKg(Me.txtKouritsuTantousha.Text) & "'")
            sql.AppendLine(" ,      KOURITSU_TEL_NO      = '" & clsDBCommon.RpKg(Me.txtKouritsuTel.Text) & "'")
            ' The key comes from cell 0 of the selected row, not from txtCode. This works only
            ' when lngRowIdx is a valid row, which btnUpdate_Click ensures by calling this method
            ' inside its lngRowIdx <> -1 check.
            sql.AppendLine("WHERE   TDFK_ID              = '" & clsDBCommon.RpKg(CStr(Me.dgvMain.Rows(lngRowIdx).Cells(0).Value)) & "'")

            ' The returned text is a single UPDATE statement that touches at most the one row
            ' whose TDFK_ID matches.
            Return sql.ToString

        Catch ex As Exception
            ' Rethrown into btnUpdate_Click, whose Catch rolls back the transaction that was begun
            ' just before this call.
            Throw (ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_TdfkUpdate：終了", Nothing)
        End Try
    End Function

End Class
