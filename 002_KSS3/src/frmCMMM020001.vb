' Maintains the school master records for the code held in _strTDFKCode. On load it fills the type
' and course combos from code master data, fills the founder combo from M_SCL_SETTISYA, and loads
' M_SCHOOL rows joined with code and founder names into dgvMain. Selecting a row copies its cells
' into the detail controls through setDatail. The Update button writes those controls back to
' M_SCHOOL and mirrors them into the grid row, and the Delete button removes the record after
' optional checks against a per-school database. All three actions find the record by the row's
' key cells 15 (TDFK_ID), 17 (SCHOOL_SYU), 0 (SCHOOL_ID) and 18 (COURSE), so lngRowIdx must point
' at a valid row; the founder DataSet and the two code lists are read at the matching combo
' indexes.
Imports System.Text
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDefine
Imports KSS3.clsLogCommon
Imports KSS3.clsMsgCommon

''' <summary>
''' Each handler and helper writes a start and an end trace log tagged with FRM_ID and FRM_NAME.
''' Errors in the button and grid handlers go to subException, while most helpers rethrow to their
''' caller.
''' </summary>
Public Class frmCMMM020001

#Region "定数宣言"

    ' フォームID、フォーム名
    Private Const FRM_ID As String = "frmCMMM020001"
    Private Const FRM_NAME As String = "学校マスタ"
    ''' <summary>
    ''' Passed to ConvCodeMaster to turn SETTISYA_KBN codes into display text for both grid column 2
    ''' and the founder combo items. Both therefore show identical text, which setDatail relies on
    ''' when it matches a row to a combo item.
    ''' </summary>
    Private Const CATEGORY_NAME_SETTISYA_KBN As String = "設置者区分"

    ' ファイル名
    Private Const C_SCHOOL_NAME As String = "School.db"

#End Region

#Region "変数宣言"

    ' カレント行インデックス
    Dim lngRowIdx As Long = -1

    '------------------------------
    'DB接続文字列
    '------------------------------
    Dim strDBFile As String = _strConfDbFolder & "\" & "MASTER.db"

    '------------------------------
    'テーブル名
    '------------------------------
    Dim strTableName As String = "T_TDFK_MASTER"

    '-----------------------------------
    '県データ格納DataSet
    '-----------------------------------
    Dim dstTdfk As DataSet

    '-----------------------------------
    '設置者データ格納DataSet
    '-----------------------------------
    Dim dstSetti As DataSet

    '-----------------------------------
    '学校データ格納DataSet
    '-----------------------------------
    Dim dstSchool As DataSet

    '-----------------------------------
    '学校種別格納ArrayList
    '-----------------------------------
    Dim aryIDSyu As ArrayList = New ArrayList

    '-----------------------------------
    '課程格納ArrayList
    '-----------------------------------
    Dim aryIDCourse As ArrayList = New ArrayList

#End Region

#Region "ボタンクリック"

    ''' <summary>
    ''' 閉じるボタンクリック
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnClose_Click：開始", Nothing)
            Me.Close()
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnClose_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub frmCMMM020001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Order matters here. subInit fills the type and course combos, and settiSearch fills the
        ' founder combo, before schoolkSearch runs. schoolkSearch ends with setDatail, which
        ' selects combo entries by comparing their text against the first row's cells, so the
        ' combos must already hold their items.
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "frmCMMM020001_Load：開始", Nothing)
            '初期化
            Call subInit()

            'フォーム制御共通処理
            Call sysInitialize(Me)

            '設置者データ取得
            Call settiSearch()

            '学校データ取得
            Call schoolkSearch()

            ' schoolkSearch already sets this enabled state, but it catches its own errors and can
            ' return before doing so; repeating the check here covers that case.
            If dgvMain.Rows.Count = 0 Then
                Call FormControlEnabled(False)
            Else
                Call FormControlEnabled(True)
            End If

        Catch ex As Exception
            ' Exceptions rethrown by subInit or settiSearch land here, so the remaining load steps
            ' are skipped.
            Call subException(Me, ex)
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "frmCMMM020001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' セルクリック
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub gdvMain_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMain.CellEnter
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "gdvMain_CellEnter：開始", Nothing)
            ' Only a change of row reloads the detail panel. Moving between cells of the same row
            ' keeps whatever the user has typed into the detail controls.
            If lngRowIdx <> e.RowIndex Then
                ' カレント行インデックスを保持
                lngRowIdx = e.RowIndex
                '詳細情報を作成する
                Call setDatail()
            End If

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "gdvMain_CellEnter：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 更新ボタンクリック
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        Dim strSql As StringBuilder '文字列バッファ
        Dim strSchoolId As String
        Dim strTdfkCode As String
        Dim strSettisyaKbn As String
        Dim strSchoolSyu As String
        Dim strCourse As String

        '入力チェック
        If DataCheck() = False Then
            ' DataCheck has already shown the warning for the first failing field.
            Exit Sub
        End If

        'タブチェック
        If ContainsVbTabInTextControl(Me, False) = True Then
            ' A True result stops the update before the confirmation prompt or any database
            ' access.
            Exit Sub
        End If

        ' 更新メッセージ出力
        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
            ' Only OK proceeds; Button2 makes Cancel the default button.
            Exit Sub
        End If

        'DBアクセスオブジェクトの生成
        Using objDB As New clsDBCommon

            Try
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnUpdate_Click：開始", Nothing)

                ' With no selected row (-1) nothing is written, but the Finally block still closes
                ' the connection and logs.
                If lngRowIdx <> -1 Then
                    '【現在選択されている行の学校コード,県コード、設置者区分、学校種別、課程、を取得】
                    strSchoolId = dgvMain.Rows(lngRowIdx).Cells(0).Value
                    ' The key values are read before any cell is overwritten below. The WHERE
                    ' clause must use these old values, because cells 17 and 18 are replaced with
                    ' the newly chosen type and course while the SET list is built, and the SET
                    ' list can also change SCHOOL_ID itself.
                    strTdfkCode = dgvMain.Rows(lngRowIdx).Cells(15).Value
                    strSettisyaKbn = dgvMain.Rows(lngRowIdx).Cells(16).Value
                    strSchoolSyu = dgvMain.Rows(lngRowIdx).Cells(17).Value
                    strCourse = dgvMain.Rows(lngRowIdx).Cells(18).Value

                    '【SQL文の生成】
                    strSql = New StringBuilder
                    ' Every SET value comes from the detail controls. A changed SCHOOL_ID,
                    ' SCHOOL_SYU or COURSE therefore gives the record a new key.
                    strSql.AppendLine("UPDATE M_SCHOOL ")
                    strSql.AppendLine("SET     SCHOOL_ID    = '" & RpKg(txtSchoolId.Text) & "'")
                    strSql.AppendLine(" ,      SCHOOL_NAME  = '" & RpKg(txtSchoolName.Text) & "'")
                    strSql.AppendLine(" ,      YAKUSYOKU    = '" & RpKg(txtDaihyoYaku.Text) & "'")
                    strSql.AppendLine(" ,      DAIHYOSYA    = '" & RpKg(txtDaihyoSya.Text) & "'")
                    strSql.AppendLine(" ,      ADDRESS1     = '" & RpKg(txtAddress1.Text) & "'")
                    strSql.AppendLine(" ,      ADDRESS2     = '" & RpKg(txtAddress2.Text) & "'")
                    strSql.AppendLine(" ,      ADDRESS3     = '" & RpKg(txtAddress3.Text) & "'")
                    ' The fee values are inserted without quotes, unlike the text columns above;
                    ' whatever funcCnvToDBData returns becomes the SQL literal.
                    strSql.AppendLine(" ,      MONTH_FEES   = " & funcCnvToDBData(txtMonthFees.Text))
                    strSql.AppendLine(" ,      UNIT_FEES    = " & funcCnvToDBData(txtUnitFees.Text))
                    ' Index 0 of cmbSettisya is the blank entry added by settiSearch, so founder
                    ' row n sits at combo index n+1. For example, SelectedIndex 3 reads row 2 of
                    ' T_SCL_SETTISYA_MASTER. Index 0 or -1 writes empty founder columns instead.
                    If cmbSettisya.SelectedIndex > 0 Then
                        strSql.AppendLine(" ,      SETTISYA_ID   = '" & RpKg(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_ID").ToString()) & "'")
                        strSql.AppendLine(" ,      SETTISYA_KBN = '" & RpKg(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_KBN").ToString()) & "'")
                        ' Grid cells 2 to 4 are refreshed from the same founder row, so that
                        ' setDatail can later find this entry again by its kind text and id.
                        dgvMain.Rows(lngRowIdx).Cells(2).Value = ConvCodeMaster(CATEGORY_NAME_SETTISYA_KBN, dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_KBN").ToString())
                        dgvMain.Rows(lngRowIdx).Cells(3).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_ID").ToString()
                        dgvMain.Rows(lngRowIdx).Cells(4).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_NAME").ToString()
                    Else
                        strSql.AppendLine(" ,      SETTISYA_ID   = ''")
                        strSql.AppendLine(" ,      SETTISYA_KBN = ''")
                        dgvMain.Rows(lngRowIdx).Cells(2).Value = ""
                        dgvMain.Rows(lngRowIdx).Cells(3).Value = ""
                        dgvMain.Rows(lngRowIdx).Cells(4).Value = ""
                    End If

                    ' aryIDSyu is read at the combo's selected index, so it serves as a list
                    ' parallel to cmbSchoolSyu's items; subInit builds both with
                    ' MakeComboCodeMaster. Cell 5 receives the shown name and cell 17 the code.
                    If cmbSchoolSyu.SelectedIndex > -1 Then
                        strSql.AppendLine(" ,      SCHOOL_SYU    = '" & RpKg(aryIDSyu(cmbSchoolSyu.SelectedIndex).ToString()) & "'")
                        dgvMain.Rows(lngRowIdx).Cells(5).Value = cmbSchoolSyu.Items(cmbSchoolSyu.SelectedIndex).ToString()
                        dgvMain.Rows(lngRowIdx).Cells(17).Value = aryIDSyu(cmbSchoolSyu.SelectedIndex).ToString()
                    Else
                        strSql.AppendLine(" ,      SCHOOL_SYU     = ''")
                        dgvMain.Rows(lngRowIdx).Cells(5).Value = ""
                        dgvMain.Rows(lngRowIdx).Cells(17).Value = ""
                    End If
                    ' Same pattern for the course: cell 11 shows the name and cell 18 keeps the
                    ' code taken from aryIDCourse.
                    If cmbCourse.SelectedIndex > -1 Then
                        strSql.AppendLine(" ,      COURSE         = '" & RpKg(aryIDCourse(cmbCourse.SelectedIndex).ToString()) & "'")
                        dgvMain.Rows(lngRowIdx).Cells(11).Value = cmbCourse.Items(cmbCourse.SelectedIndex).ToString()
                        dgvMain.Rows(lngRowIdx).Cells(18).Value = aryIDCourse(cmbCourse.SelectedIndex).ToString()
                    Else
                        strSql.AppendLine(" ,      COURSE          = ''")
                        dgvMain.Rows(lngRowIdx).Cells(11).Value = ""
                        dgvMain.Rows(lngRowIdx).Cells(18).Value = ""
                    End If
                    ' The flag is stored as '1' or '0' and shown in cell 14 as 有 or 無, the same
                    ' mapping schoolkSearch and setDatail use when reading it back.
                    If chkSchoolInji.Checked = True Then
                        strSql.AppendLine(" ,      SCHOOL_INJI       = '1'")
                        dgvMain.Rows(lngRowIdx).Cells(14).Value = "有"
                    Else
                        strSql.AppendLine(" ,      SCHOOL_INJI       = '0'")
                        dgvMain.Rows(lngRowIdx).Cells(14).Value = "無"
                    End If

                    ' The WHERE clause uses the four-part key captured before the edits. It
                    ' matches the record as it was loaded into the grid, even when SET changes the
                    ' key columns.
                    strSql.AppendLine("WHERE   TDFK_ID    = '" & RpKg(strTdfkCode) & "'")
                    strSql.AppendLine("AND     SCHOOL_SYU = '" & RpKg(strSchoolSyu) & "'")
                    strSql.AppendLine("AND     SCHOOL_ID  = '" & RpKg(strSchoolId) & "'")
                    strSql.AppendLine("AND     COURSE     = '" & RpKg(strCourse) & "'")


                    'トランザクション開始
                    objDB.Open(strDBFile)
                    ' Open, BeginTransaction, Execute and Commit run in this order inside the Try.
                    ' A failure at any step reaches the Catch, which calls Rollback before
                    ' reporting.
                    objDB.BeginTransaction()

                    'SQL(UPDATE)実行
                    objDB.Execute(strSql.ToString())

                    'コミット
                    objDB.Commit()

                    ' 更新完了メッセージ出力
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The text columns and fees are copied into the grid only after the commit has
                    ' succeeded. Fees pass through convArbchar, as schoolkSearch does when
                    ' loading.
                    dgvMain.Rows(lngRowIdx).Cells(0).Value = txtSchoolId.Text
                    dgvMain.Rows(lngRowIdx).Cells(1).Value = txtSchoolName.Text
                    dgvMain.Rows(lngRowIdx).Cells(6).Value = txtDaihyoYaku.Text
                    dgvMain.Rows(lngRowIdx).Cells(7).Value = txtDaihyoSya.Text
                    dgvMain.Rows(lngRowIdx).Cells(8).Value = txtAddress1.Text
                    dgvMain.Rows(lngRowIdx).Cells(9).Value = txtAddress2.Text
                    dgvMain.Rows(lngRowIdx).Cells(10).Value = txtAddress3.Text
                    dgvMain.Rows(lngRowIdx).Cells(12).Value = convArbchar(txtMonthFees.Text)
                    dgvMain.Rows(lngRowIdx).Cells(13).Value = convArbchar(txtUnitFees.Text)

                End If

            Catch ex As Exception
                'ロールバック
                objDB.Rollback()
                Call subException(Me, ex)
            Finally
                ' Close runs on both success and failure; the Using block then disposes objDB.
                objDB.Close()
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnUpdate_Click：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' 削除ボタンクリック
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        ' Queried with the selected school's key for a DATABASE_NAME, which is the file name of a
        ' database opened from _strConfDbFolder.
        Const strTABLE As String = "M_DATABASE_INFO"  'テーブル名
        Dim dsDatabaseInfo As DataSet '抽出データセット
        ' Stays 0 when there is no database info row or its file is missing. In that case the
        ' second confirmation is skipped.
        Dim lngRowCount As Integer = 0              'RowCount
        ' Only a Cancel on the second confirmation turns this False; otherwise the delete
        ' proceeds.
        Dim bolDelete As Boolean = True
        Dim strDatabaseName As String

        Using objDB As New clsDBCommon

            Try
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDelete_Click：開始", Nothing)

                ' The master database is opened before the first prompt, so a cancel still passes
                ' through the Close in Finally.
                objDB.Open(strDBFile)

                ' 論理削除確認メッセージ出力
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                    dsDatabaseInfo = New DataSet

                    ' データベース情報取得
                    objDB.Fill(CreateSQL_DatabaseInfoSelect(), dsDatabaseInfo, strTABLE)

                    ' With no M_DATABASE_INFO row for this school, the delete goes ahead after the
                    ' first confirmation alone.
                    If dsDatabaseInfo.Tables(strTABLE).Rows.Count > 0 Then

                        'データベース名取得
                        strDatabaseName = dsDatabaseInfo.Tables(strTABLE).Rows(0).Item("DATABASE_NAME").ToString()

                        ' The per-school database is opened only when its file exists, so a
                        ' missing file counts as having no dependent data.
                        If getSchoolDbCheck(strDatabaseName) Then
                            ' Counts T_JKSDAITYO_BASE rows with DELETE_FLG '0' for the same school
                            ' type, id and course inside that database.
                            lngRowCount = getJksDaityoRowCount(strDatabaseName)
                        End If

                        '対象の学校のﾃﾞｰﾀがある場合、確認メッセージ表示
                        If lngRowCount > 0 Then
                            ' A second warning appears when dependent rows exist. For example, a
                            ' count of 5 shows MSG_004, and Cancel leaves M_SCHOOL untouched.
                            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
                                bolDelete = False
                            End If
                        End If
                    End If

                    ' The transaction covers only the DELETE; the lookups above run outside it.
                    If bolDelete = True Then
                        'トランザクション開始
                        objDB.BeginTransaction()

                        'SQL(削除)実行
                        objDB.Execute(CreateSQL_SchoolDelete())

                        'コミット
                        objDB.Commit()

                        'リストをクリアして再作成
                        dgvMain.Rows.Clear()
                        ' schoolkSearch reloads from the database and moves lngRowIdx to the first
                        ' row, or to -1 when none remain. It then refreshes the detail panel and
                        ' disables the controls when the list is empty.
                        Call schoolkSearch()

                        ' 削除完了メッセージ出力
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If

            Catch ex As Exception
                ' ロールバック
                objDB.Rollback()
                Call subException(Me, ex)
            Finally
                objDB.Close()
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "btnDelete_Click：終了", Nothing)
            End Try
        End Using

    End Sub

#End Region

#Region "プライベートメソッド"

    ''' <summary>
    ''' 月額授業料キー入力イベント
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub txtMonthFees_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtMonthFees.KeyPress
        ' Only '0' to '9' and Backspace are accepted from the keyboard; any other character is
        ' swallowed by setting Handled. DataCheck still tests the text with IsNumeric and a range
        ' before saving.
        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' 単位授業料キー入力イベント
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub txtUnitFees_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnitFees.KeyPress
        ' Same key filter as the monthly fee box.
        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "subInit：開始", Nothing)
            '-----------------------------------
            'フォームの最大化
            '-----------------------------------
            Me.WindowState = FormWindowState.Maximized

            'コントロールの初期化
            Call dgvInitialize(dgvMain)
            ' DropDownList limits the combos to their listed entries. SelectedIndex is therefore
            ' either -1 or an index that is also read from the parallel code lists.
            cmbSchoolSyu.DropDownStyle = ComboBoxStyle.DropDownList
            cmbCourse.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSettisya.DropDownStyle = ComboBoxStyle.DropDownList

            ' Rows cannot be removed from the grid by key; removal goes through btnDelete, which
            ' also deletes the database record.
            dgvMain.AllowUserToDeleteRows = False

            ' Column 0 holds the school id, one of the four key parts used in every lookup.
            dgvMain.Columns(0).DefaultCellStyle.BackColor = Color.LightGray

            '学校種別取得
            cmbSchoolSyu.Items.Clear()
            ' MakeComboCodeMaster fills the combo and returns the code list read at each combo
            ' index. The returned list replaces the one created with the field.
            aryIDSyu = MakeComboCodeMaster(cmbSchoolSyu, "学校種別", False)

            '課程取得
            cmbCourse.Items.Clear()
            ' Same for the course combo and aryIDCourse.
            aryIDCourse = MakeComboCodeMaster(cmbCourse, "課程", False)

        Catch ex As Exception
            ' Rethrown to the Load handler, which reports it and skips the rest of the load.
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 学校検索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub schoolkSearch()

        Dim strHogaku As String

        ' The shared strTableName field is repointed here and in settiSearch. It serves only as a
        ' DataSet table name, so whichever method ran last leaves its name behind.
        strTableName = "T_SCHOOL_MASTER"

        Using objDB As New clsDBCommon
            Try
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "schoolkSearch：開始", Nothing)

                objDB.Open(strDBFile)

                'データテーブル及びデータセットの作成
                dstSchool = New DataSet
                ' The previous DataSet is replaced rather than merged, so the grid mirrors exactly
                ' the rows returned for _strTDFKCode.
                objDB.Fill(CreateSQL_SchoolSelect(), dstSchool, strTableName)

                'リストをクリアして再作成
                dgvMain.Rows.Clear()
                ' Reset before refilling, so that an index from the old list never points past the
                ' new row count.
                lngRowIdx = -1

                For i As Integer = 0 To dstSchool.Tables(strTableName).Rows.Count - 1
                    ' SCHOOL_INJI '1' shows as 有; any other value, including empty, shows as 無.
                    strHogaku = "無"
                    If dstSchool.Tables(strTableName).Rows(i).Item("SCHOOL_INJI").ToString() = "1" Then
                        strHogaku = "有"
                    End If
                    ' This column order defines the cell indexes used everywhere else. They are: 0
                    ' id, 1 name, 2 founder kind text, 3 founder id, 4 founder name, 5 type name,
                    ' 6 and 7 representative, 8 to 10 address, 11 course name, 12 and 13 fees, 14
                    ' flag, 15 TDFK_ID, 16 SETTISYA_KBN code, 17 SCHOOL_SYU code and 18 COURSE
                    ' code.
                    dgvMain.Rows.Add(dstSchool.Tables(strTableName).Rows(i).Item("SCHOOL_ID").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("SCHOOL_NAME").ToString(), _
                                         ConvCodeMaster(CATEGORY_NAME_SETTISYA_KBN, dstSchool.Tables(strTableName).Rows(i).Item("SETTISYA_KBN").ToString()), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("SETTISYA_ID").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("T_SETTISYA_NAME").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("SYUBETU").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("YAKUSYOKU").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("DAIHYOSYA").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("ADDRESS1").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("ADDRESS2").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("ADDRESS3").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("KATEI").ToString(), _
                                         convArbchar(dstSchool.Tables(strTableName).Rows(i).Item("MONTH_FEES").ToString()), _
                                         convArbchar(dstSchool.Tables(strTableName).Rows(i).Item("UNIT_FEES").ToString()), _
                                         strHogaku, _
                                         dstSchool.Tables(strTableName).Rows(i).Item("TDFK_ID").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("SETTISYA_KBN").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("SCHOOL_SYU").ToString(), _
                                         dstSchool.Tables(strTableName).Rows(i).Item("COURSE").ToString())
                    '初期表示
                    If i = 0 Then
                        ' The first row becomes the selection, so setDatail below shows it. With
                        ' no rows, lngRowIdx stays -1 and setDatail clears the panel.
                        lngRowIdx = 0
                    End If
                Next
                Call setDatail()

                ' Closed explicitly on success. On an error this Close is skipped, and only the
                ' Using block's Dispose runs.
                objDB.Close()

                '一覧件数0件時
                If dgvMain.Rows.Count = 0 Then
                    Call FormControlEnabled(False)
                Else
                    Call FormControlEnabled(True)
                End If

            Catch ex As Exception
                ' Errors are shown in a message box instead of being rethrown, so the Load handler
                ' continues to its own enable check.
                MsgBox(Err.Description)
            Finally
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "schoolkSearch：終了", Nothing)
            End Try
        End Using

    End Sub

    '設置者検索
    Private Sub settiSearch()

        strTableName = "T_SCL_SETTISYA_MASTER"

        Using objDB As New clsDBCommon
            Try
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "settiSearch：開始", Nothing)

                ' With no code in _strTDFKCode, nothing is loaded: the combo keeps its items and
                ' dstSetti is not assigned. btnUpdate can only pick a founder row if this block
                ' has run.
                If Not IsNothing(_strTDFKCode) AndAlso _strTDFKCode <> "" Then
                    objDB.Open(strDBFile)

                    'データテーブル及びデータセットの作成
                    dstSetti = New DataSet
                    objDB.Fill(CreateSQL_SettiSelect(), dstSetti, strTableName)

                    cmbSettisya.Items.Clear()

                    ' The blank first item lets the user clear the founder. It is also the reason
                    ' btnUpdate subtracts 1 from SelectedIndex.
                    cmbSettisya.Items.Add("")
                    ' Each item has the form 'kind text|id|name'; for example, kind text A, id 01
                    ' and name B give 'A|01|B'. setDatail splits on '|' and matches the first two
                    ' parts against grid cells 2 and 3.
                    For i As Integer = 0 To dstSetti.Tables(strTableName).Rows.Count - 1
                        'コンボボックスにデータを追加
                        cmbSettisya.Items.Add( _
                            ConvCodeMaster(CATEGORY_NAME_SETTISYA_KBN, dstSetti.Tables(strTableName).Rows(i).Item("SETTISYA_KBN").ToString()) _
                            & "|" & dstSetti.Tables(strTableName).Rows(i).Item("SETTISYA_ID").ToString() _
                            & "|" & dstSetti.Tables(strTableName).Rows(i).Item("SETTISYA_NAME").ToString())
                    Next
                End If
                objDB.Close()

            Catch ex As Exception
                ' Rethrown to the Load handler.
                Throw ex
            Finally
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "settiSearch：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' 詳細情報を作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDatail()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "setDatail：開始", Nothing)

            ' -1 means no row is selected, and the Else branch clears every detail control.
            If lngRowIdx <> -1 Then

                txtSchoolId.Text = dgvMain.Rows(lngRowIdx).Cells(0).Value
                txtSchoolName.Text = dgvMain.Rows(lngRowIdx).Cells(1).Value

                ' Each combo is reset to -1 first. A row whose name matches no item then leaves
                ' the combo empty instead of keeping the previous row's choice.
                cmbSchoolSyu.SelectedIndex = -1
                For i = 0 To cmbSchoolSyu.Items.Count - 1
                    ' Matching is by display name (cell 5), not by code, and stops at the first
                    ' equal item.
                    If cmbSchoolSyu.Items(i).ToString() = dgvMain.Rows(lngRowIdx).Cells(5).Value Then
                        cmbSchoolSyu.SelectedIndex = i
                        Exit For
                    End If
                Next

                cmbCourse.SelectedIndex = -1
                For j = 0 To cmbCourse.Items.Count - 1
                    If cmbCourse.Items(j).ToString() = dgvMain.Rows(lngRowIdx).Cells(11).Value Then
                        cmbCourse.SelectedIndex = j
                        Exit For
                    End If
                Next

                cmbSettisya.SelectedIndex = -1
                For k = 0 To cmbSettisya.Items.Count - 1
                    ' The blank first item splits into a single part and is skipped; only items
                    ' with exactly three parts are compared.
                    If Split(cmbSettisya.Items(k).ToString(), "|").Length = 3 Then
                        ' Kind text and id must both match, since a founder is identified by kind
                        ' and id together, as in the M_SCL_SETTISYA join of
                        ' CreateSQL_SchoolSelect. The name part is not compared.
                        If Split(cmbSettisya.Items(k).ToString(), "|")(0) = dgvMain.Rows(lngRowIdx).Cells(2).Value AndAlso Split(cmbSettisya.Items(k).ToString(), "|")(1) = dgvMain.Rows(lngRowIdx).Cells(3).Value Then
                            cmbSettisya.SelectedIndex = k
                            Exit For
                        End If
                    End If
                Next


                txtDaihyoYaku.Text = dgvMain.Rows(lngRowIdx).Cells(6).Value
                txtDaihyoSya.Text = dgvMain.Rows(lngRowIdx).Cells(7).Value
                txtAddress1.Text = dgvMain.Rows(lngRowIdx).Cells(8).Value
                txtAddress2.Text = dgvMain.Rows(lngRowIdx).Cells(9).Value
                txtAddress3.Text = dgvMain.Rows(lngRowIdx).Cells(10).Value
                txtMonthFees.Text = dgvMain.Rows(lngRowIdx).Cells(12).Value
                txtUnitFees.Text = dgvMain.Rows(lngRowIdx).Cells(13).Value
                ' Reverse of the 有/無 mapping; any value other than 有 unchecks the box.
                If dgvMain.Rows(lngRowIdx).Cells(14).Value = "有" Then
                    chkSchoolInji.Checked = True
                Else
                    chkSchoolInji.Checked = False
                End If
            Else
                cmbSchoolSyu.SelectedIndex = -1
                cmbCourse.SelectedIndex = -1
                cmbSettisya.SelectedIndex = -1
                chkSchoolInji.Checked = False
                txtSchoolId.Text = ""
                txtSchoolName.Text = ""
                txtDaihyoYaku.Text = ""
                txtDaihyoSya.Text = ""
                txtAddress1.Text = ""
                txtAddress2.Text = ""
                txtAddress3.Text = ""
                txtMonthFees.Text = ""
                txtUnitFees.Text = ""
            End If
        Catch ex As Exception
            ' Errors are reported here rather than rethrown, so callers such as the CellEnter
            ' handler and schoolkSearch continue.
            Call subException(Me, ex)
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "setDatail：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' フォームコントロールのEnabled制御を行う
    ''' </summary>
    ''' <param name="bolEnabled">True:活性/False:非活性</param>
    ''' <remarks></remarks>
    Private Sub FormControlEnabled(ByVal bolEnabled As Boolean)

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "FormControlEnabled：開始", Nothing)

            ' The id, type and course controls are not in this list and keep their enabled state.
            btnUpdate.Enabled = bolEnabled
            btnDelete.Enabled = bolEnabled

            txtSchoolName.Enabled = bolEnabled
            cmbSettisya.Enabled = bolEnabled
            txtAddress1.Enabled = bolEnabled
            txtAddress2.Enabled = bolEnabled
            txtAddress3.Enabled = bolEnabled
            txtDaihyoYaku.Enabled = bolEnabled
            txtDaihyoSya.Enabled = bolEnabled
            txtMonthFees.Enabled = bolEnabled
            txtUnitFees.Enabled = bolEnabled
            chkSchoolInji.Enabled = bolEnabled

        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "FormControlEnabled：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 学校（都道府県）DBチェック
    ''' </summary>
    ''' <param name="strDbName">学校（都道府県）DB名</param>
    ''' <returns>学校（都道府県）DBが存在すればTrue</returns>
    ''' <remarks></remarks>
    Private Function getSchoolDbCheck(ByVal strDbName As String)

        Dim strFilePath As String = Nothing
        Dim bolSchoolDb As Boolean = False

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "getSchoolDbCheck：開始", Nothing)

            'School.DBが有るかチェック
            strFilePath = _strConfDbFolder & "\" & strDbName
            ' Only the file's existence is tested; it is not opened here. The Function has no As
            ' clause, so the Boolean is returned as Object, and the caller's If converts it back.
            If System.IO.File.Exists(strFilePath) Then
                bolSchoolDb = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "getSchoolDbCheck：終了", Nothing)
        End Try

        Return bolSchoolDb

    End Function

    ''' <summary>
    ''' 学校（都道府県）DB内のデータ件数チェック
    ''' </summary>
    ''' <param name="strDbName">学校（都道府県）DB名</param>
    ''' <returns>データ件数</returns>
    ''' <remarks></remarks>
    Private Function getJksDaityoRowCount(ByVal strDbName As String)
        Dim strFilePath As String = Nothing
        ' This local variable hides the form field of the same name, so the count query leaves the
        ' field unchanged.
        Dim strTableName As String
        Dim dstJksDaityo As DataSet
        Dim lngRowCount As Integer = 0

        Using objDB As New clsDBCommon

            Try
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "getJksDaityoRowCount：開始", Nothing)

                'School.DBのパス
                strFilePath = _strConfDbFolder & "\" & strDbName

                ' Opens the per-school database file rather than MASTER.db; Finally closes it even
                ' when the query fails.
                objDB.Open(strFilePath)

                strTableName = "T_JKSDAITYO_BASE"

                'データテーブル及びデータセットの作成
                dstJksDaityo = New DataSet

                objDB.Fill(CreateSQL_JksDaityoBaseSelect(), dstJksDaityo, strTableName)

                If dstJksDaityo.Tables(strTableName).Rows.Count > 0 Then
                    ' COUNT(*) yields one row, so its COUNT column is the total. For example, 3
                    ' matching rows give 3, and the result is returned without an As clause.
                    lngRowCount = Integer.Parse(dstJksDaityo.Tables(strTableName).Rows(0).Item("COUNT").ToString())
                End If

            Catch ex As Exception
                Throw ex
            Finally
                objDB.Close()
                Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "getJksDaityoRowCount：終了", Nothing)
            End Try
        End Using

        Return lngRowCount

    End Function

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>チェック結果(True:チェックOK／False:チェックNG)</returns>
    ''' <remarks></remarks>
    Private Function DataCheck() As Boolean

        ' The checks run in display order and stop at the first failure, showing one warning.
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "DataCheck：開始", Nothing)

            ' 学校名
            If CheckByteCount(txtSchoolName.Text, 60) = False Then
                ' CheckByteCount limits are 60 bytes for the name, 100 for each address part and
                ' 20 for each representative field. MSG_006 receives the field label and the limit
                ' text.
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "学校名称", "60バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 住所（都道府県）
            If CheckByteCount(txtAddress1.Text, 100) = False Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "住所(都道府県)", "100バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 住所（市区町村）
            If CheckByteCount(txtAddress2.Text, 100) = False Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "住所(市区町村)", "100バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 住所（以下住所）
            If CheckByteCount(txtAddress3.Text, 100) = False Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "住所(以下住所)", "100バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 代表者（役職）
            If CheckByteCount(txtDaihyoYaku.Text, 20) = False Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "代表者(役職)", "20バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 代表者（氏名）
            If CheckByteCount(txtDaihyoSya.Text, 20) = False Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "代表者(氏名)", "20バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 月額授業料
            If CheckSetValue(txtMonthFees.Text) Then
                ' 半角数字チェック
                If IsNumeric(txtMonthFees.Text) = False Then
                    ' The fee checks run only when CheckSetValue accepts the text. The fee is then
                    ' tested with IsNumeric before its range.
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "月額授業料", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' 範囲チェック
                If CheckNumRange(txtMonthFees.Text, 0, 9999999) = False Then
                    ' The monthly fee range is 0 to 9999999 and the unit fee range is 0 to 999999.
                    ' MSG_007 receives the bounds as text.
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_007", "月額授業料", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            ' 単位授業料
            If CheckSetValue(txtUnitFees.Text) Then
                ' 半角数字チェック
                If IsNumeric(txtUnitFees.Text) = False Then
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006", "単位授業料", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' 範囲チェック
                If CheckNumRange(txtUnitFees.Text, 0, 999999) = False Then
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_007", "単位授業料", "0", "999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Any exception counts as a failed check without a message, so btnUpdate stops without
            ' a warning.
            Return False
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "DataCheck：終了", Nothing)
        End Try

        ' Reached only when every check has passed.
        Return True
    End Function

    ''' <summary>
    ''' SELECT文の生成(学校マスタ)
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolSelect() As String

        Dim strSQL As String

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SchoolSelect：開始", Nothing)

            Dim objSQL As New StringBuilder
            objSQL.AppendLine("")
            ' S.* supplies all M_SCHOOL columns. The aliases SYUBETU, KATEI and T_SETTISYA_NAME
            ' are the display names that schoolkSearch reads.
            objSQL.AppendLine("SELECT S.* , C.CODE_NAME AS SYUBETU , K.CODE_NAME AS KATEI  , D.CODE_NAME AS CYCLE ")
            objSQL.AppendLine("           , T.SETTISYA_NAME AS T_SETTISYA_NAME")
            objSQL.AppendLine("FROM   M_SCHOOL S")
            ' The LEFT JOINs keep schools whose codes have no M_CODE or founder match. Their name
            ' columns come back as DBNull, and ToString turns that into empty text.
            objSQL.AppendLine("LEFT JOIN  M_CODE C")
            objSQL.AppendLine("     ON    S.SCHOOL_SYU    = C.CODE_VALUE")
            objSQL.AppendLine("     AND   C.CATEGORY_NAME = '学校種別'")
            objSQL.AppendLine("LEFT JOIN  M_CODE K")
            objSQL.AppendLine("     ON    S.COURSE        = K.CODE_VALUE")
            objSQL.AppendLine("     AND   K.CATEGORY_NAME = '課程'")
            objSQL.AppendLine("LEFT JOIN  M_CODE D")
            objSQL.AppendLine("     ON    S.SCHOOL_CYCLE  = D.CODE_VALUE")
            objSQL.AppendLine("     AND   D.CATEGORY_NAME = '周期'")
            ' The founder is matched on prefecture code, kind and id together.
            objSQL.AppendLine("LEFT JOIN  M_SCL_SETTISYA T")
            objSQL.AppendLine("     ON    S.TDFK_ID  = T.TDFK_ID")
            objSQL.AppendLine("     AND   S.SETTISYA_KBN = T.SETTISYA_KBN")
            objSQL.AppendLine("     AND   S.SETTISYA_ID  = T.SETTISYA_ID")
            ' Rows are limited to _strTDFKCode, and the ORDER BY fixes the grid order by type, id
            ' and course.
            objSQL.AppendLine("WHERE S.TDFK_ID ='" & RpKg(_strTDFKCode) & "'")
            objSQL.AppendLine("ORDER BY S.SCHOOL_SYU , S.SCHOOL_ID , S.COURSE")
            objSQL.AppendLine("")

            strSQL = objSQL.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SchoolSelect：終了", Nothing)
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' SELECT文の生成(設置者マスタ)
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SettiSelect() As String

        Dim strSQL As String

        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SettiSelect：開始", Nothing)

            Dim objSQL As New StringBuilder
            objSQL.AppendLine(" SELECT *")
            objSQL.AppendLine(" FROM M_SCL_SETTISYA")
            ' Same filter as the school query. btnUpdate relies on combo index n+1 matching
            ' DataSet row n, which holds because settiSearch adds the items in DataSet row order.
            objSQL.AppendLine(" WHERE TDFK_ID ='" & RpKg(_strTDFKCode) & "'")
            objSQL.AppendLine(" ORDER BY SETTISYA_KBN , SETTISYA_ID")

            strSQL = objSQL.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SettiSelect：終了", Nothing)
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' データベース情報からの抽出SQL文を返します
    ''' </summary>
    ''' <returns>抽出SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DatabaseInfoSelect() As String
        Dim strSQL As String
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_DatabaseInfoSelect：開始", Nothing)

            Dim objSQL As New StringBuilder

            objSQL.AppendLine(" SELECT DATABASE_NAME")
            objSQL.AppendLine(" FROM     M_DATABASE_INFO")
            ' The key values come from the selected grid row at the time of the call, so lngRowIdx
            ' must be a valid row index when this is built.
            objSQL.AppendLine(" WHERE   TDFK_ID     = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(15).Value) & "'")
            objSQL.AppendLine(" AND     SCHOOL_SYU  = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(17).Value) & "'")
            objSQL.AppendLine(" AND     SCHOOL_ID   = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
            objSQL.AppendLine(" AND     COURSE      = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(18).Value) & "'")

            strSQL = objSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_DatabaseInfoSelect：終了", Nothing)
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' DELETE文の生成(学校マスタ)
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolDelete() As String
        Dim strSQL As String
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SchoolDelete：開始", Nothing)

            Dim objSQL As New StringBuilder
            objSQL.AppendLine(" DELETE FROM M_SCHOOL")
            ' Deletes the M_SCHOOL rows that match the selected row's four-part key, the same key
            ' btnUpdate uses in its WHERE clause.
            objSQL.AppendLine(" WHERE   TDFK_ID     = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(15).Value) & "'")
            objSQL.AppendLine(" AND     SCHOOL_SYU  = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(17).Value) & "'")
            objSQL.AppendLine(" AND     SCHOOL_ID   = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
            objSQL.AppendLine(" AND     COURSE      = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(18).Value) & "'")

            strSQL = objSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_SchoolDelete：終了", Nothing)
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' SELECT文の生成(県の学校の代表者が入力された年度のカウント)
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksDaityoBaseSelect() As String
        Dim strSQL As String
        Try
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_JksDaityoBaseSelect：開始", Nothing)

            Dim objSQL As New StringBuilder
            ' Counts only rows with DELETE_FLG '0'. There is no TDFK_ID condition; the rows
            ' counted are those in the per-school database file that getJksDaityoRowCount opens.
            objSQL.AppendLine(" SELECT COUNT(*) AS COUNT FROM T_JKSDAITYO_BASE")
            objSQL.AppendLine(" WHERE   DELETE_FLG     = '0'")
            ' Like the other key builders, this reads cells 17, 0 and 18 of the row at lngRowIdx
            ' when it is called.
            objSQL.AppendLine(" AND     SCHOOL_SYU  = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(17).Value) & "'")
            objSQL.AppendLine(" AND     SCHOOL_ID   = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
            objSQL.AppendLine(" AND     COURSE      = '" & RpKg(dgvMain.Rows(lngRowIdx).Cells(18).Value) & "'")

            strSQL = objSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            Call writeLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]" & "CreateSQL_JksDaityoBaseSelect：終了", Nothing)
        End Try

        Return strSQL
    End Function

#End Region


End Class
