' Lets the user pick rows from two settings lists, school founders and schools, and register them
' into the matching master tables of MASTER.db. On load, both grids are cleared and then filled
' from a LEFT JOIN of each settings table with its master table, so every grid row carries the
' master's key columns and DELETE_FLG. Rows already active in the master (key present, flag "0")
' come up checked and locked. The update button runs one transaction that writes the checked rows,
' commits, empties both grids and reloads them. The search methods fill rows by index from 0, so
' they must run only after subDataGridViewInit has emptied the grids.
Option Strict Off
Option Explicit On

Imports System.Text

Public Class frmCMMG010001

#Region " 定数定義 "
    Private Const FRM_ID As String = "frmCMMG010001"
    Private Const FRM_NAME As String = "環境設定"
#End Region

#Region " インスタンス変数宣言 "
    Private lngRowIdx As Long = -1                        'DGVの行IDX変数...初期化必須
    ''' <summary>
    ''' Single database path shared by the load searches and the update, each of which opens its own
    ''' connection to it.
    ''' </summary>
    Private strDBFile As String = clsDefine._strConfDbFolder + "\" + "MASTER.db"
    ''' <summary>
    ''' Used only as the DataSet table name for the founder query's Fill and the later Tables()
    ''' lookup; the query itself reads M_SCL_SETTISYA_SETTEI joined with M_SCL_SETTISYA.
    ''' </summary>
    Private strTableNameSclSettisya As String = "M_SCL_SETTISYA"
    ''' <summary>
    ''' DataSet table name for the school query result, which reads M_SCHOOL_SETTEI joined with
    ''' M_SCHOOL.
    ''' </summary>
    Private strTableNameSchool As String = "M_SCHOOL"

#End Region
#Region " イベント "

    ''' <summary>
    ''' 閉じるボタン押下処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Every method in this form writes a start trace here and an end trace in Finally, so
            ' each start has a matching end even when an exception escapes.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnClose_Click：開始", Nothing)
            '画面を閉じる
            Me.Close()
        Catch ex As Exception
            ' Event handlers are where exceptions finally stop: the helper methods rethrow, and
            ' clsCommon.subException handles them with this form as context.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnClose_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmCMMG010001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]frmCMMG010001_Load：開始", Nothing)
            ' subInit must run first because it clears the grids; the two searches then append
            ' rows starting at index 0.
            Call subInit()                                 '画面初期化
            Call clsCommon.sysInitialize(Me)               'システムコントロール初期化
            Call subSclSettiDataSearch()                   '学校設置者にデータを表示する
            Call subSchoolDataSearch()                     '学校にデータを表示する
            ' Update stays enabled if either grid has rows, e.g. 0 founder rows and 3 school rows
            ' still enables it; it is disabled only when both are empty.
            If Me.dgvSclSettisya.Rows.Count = 0 AndAlso Me.dgvSchool.Rows.Count = 0 Then
                Me.btnUpdate.Enabled = False
            Else
                Me.btnUpdate.Enabled = True
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]frmCMMG010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 更新ボタンを押下する際
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        ' Each flag records whether its grid has any rows, so an empty grid's loop is skipped
        ' entirely.
        Dim blnSclSettiPrc As Boolean = False
        Dim blnSchoolPrc As Boolean = False
        ' Counts grid rows written, not SQL statements, so a delete-plus-insert row adds 1, not 2.
        Dim intDataCount As Integer = 0                           'データ処理件数
        If Me.dgvSclSettisya.Rows.Count > 0 Then
            blnSclSettiPrc = True
        End If
        If Me.dgvSchool.Rows.Count > 0 Then
            blnSchoolPrc = True
        End If
        ' Cancelling returns before the Try, so no trace lines are written and no connection is
        ' opened.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        ' The connection lives only for this click; Using disposes it after Finally has closed it.
        Using DBCmn As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnUpdate_Click：開始", Nothing)

                'DB接続
                Call DBCmn.Open(strDBFile)
                ''トランザクション開始
                Call DBCmn.BeginTransaction()
                '更新・挿入処理
                If blnSclSettiPrc Then
                    For Each dgvRow As DataGridViewRow In Me.dgvSclSettisya.Rows
                        ' A checked row whose master key came back blank has no master record yet
                        ' (the LEFT JOIN found no match), so it is inserted. With Option Strict
                        ' Off, a checkbox cell that was never ticked holds Nothing, which converts
                        ' to False here.
                        If dgvRow.Cells("chkSettiSelect").Value AndAlso Trim(dgvRow.Cells("M_TDFK_ID").Value) = "" Then
                            Call DBCmn.Execute(CreateSQL_SclSettiInsert(dgvRow))
                            intDataCount += 1
                        ElseIf dgvRow.Cells("chkSettiSelect").Value AndAlso dgvRow.Cells("M_DELETE_FLG").Value = "1" Then
                            Call DBCmn.Execute(CreateSQL_SclSettiDelete(dgvRow))
                            Call DBCmn.Execute(CreateSQL_SclSettiInsert(dgvRow))
                            intDataCount += 1
                        End If
                    Next
                End If

                ' School rows follow the same two cases, but read the _S-suffixed master columns
                ' so they do not collide with the founder grid's column names.
                If blnSchoolPrc Then
                    For Each dgvRow As DataGridViewRow In Me.dgvSchool.Rows
                        If dgvRow.Cells("chkSclSelect").Value AndAlso Trim(dgvRow.Cells("M_TDFK_ID_S").Value) = "" Then
                            Call DBCmn.Execute(CreateSQL_SchoolInsert(dgvRow))
                            intDataCount += 1
                        ElseIf dgvRow.Cells("chkSclSelect").Value AndAlso dgvRow.Cells("M_DELETE_FLG_S").Value = "1" Then
                            Call DBCmn.Execute(CreateSQL_SchoolDelete(dgvRow))
                            Call DBCmn.Execute(CreateSQL_SchoolInsert(dgvRow))
                            intDataCount += 1
                        End If
                    Next
                End If

                'コミット
                Call DBCmn.Commit()

                ' The message depends only on the row count, e.g. 2 inserted founders and 0
                ' schools gives the success message, while all-skipped rows give the zero-rows
                ' message.
                If intDataCount > 0 Then
                    '更新成功しました
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    '更新データは０件です。
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                ' The grids must be emptied before the re-search, because the search methods write
                ' cells by index from 0. Without this, the old rows would be overwritten and the
                ' new rows would be appended blank.
                Me.subDataGridViewInit()
                '再検索
                Call subSclSettiDataSearch()                   '学校設置者にデータを表示する
                Call subSchoolDataSearch()                     '学校にデータを表示する

            Catch ex As Exception
                'ロールバック
                Call DBCmn.Rollback()
                ' Rollback runs before the error is shown, so the database is restored before the
                ' user sees the message.
                clsCommon.subException(Me, ex)
            Finally
                'DB切断
                Call DBCmn.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnUpdate_Click：終了", Nothing)
            End Try
        End Using
    End Sub

#End Region
#Region "処理"

    ''' <summary>
    ''' 画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subInit：開始", Nothing)

            ' The window is maximized on every open, whatever size it had before.
            Me.WindowState = FormWindowState.Maximized
            Me.tabSclSetting.BackColor = Color.FromArgb(255, 255, 238)
            'データグリッドビューを初期化する
            Call subDataGridViewInit()
        Catch ex As Exception
            ' Rethrows to the calling event handler, which is the only place exceptions are
            ' reported.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドビューの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subDataGridViewInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subDataGridViewInit：開始", Nothing)
            Dim intCnt As Integer
            ' Removes all data rows; the search methods rely on starting from an empty grid.
            dgvSclSettisya.Rows.Clear()
            dgvSchool.Rows.Clear()
            Call clsCommon.dgvInitialize(dgvSclSettisya, 1)
            Call clsCommon.dgvInitialize(dgvSchool, 1)

            ' The grid stays editable as a whole, while every column from index 1 on is made
            ' read-only below. This leaves only column 0, the selection checkbox, for the user to
            ' change.
            dgvSclSettisya.ReadOnly = False
            dgvSchool.ReadOnly = False
            ' Starts at 1 to skip column 0. subSetDgvCheckBox also addresses the checkbox as
            ' Cells(0), so chkSettiSelect and chkSclSelect must stay the first columns.
            For intCnt = 1 To dgvSclSettisya.Columns.Count - 1
                dgvSclSettisya.Columns(intCnt).ReadOnly = True
            Next
            For intCnt = 1 To dgvSchool.Columns.Count - 1
                dgvSchool.Columns(intCnt).ReadOnly = True
            Next
            dgvSclSettisya.Columns("chkSettiSelect").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvSchool.Columns("chkSclSelect").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subDataGridViewInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 学校設置者検索の処理データグリッドビュー表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSclSettiDataSearch()
        ' Index of the row just added. It equals the grid row count only because the grid was
        ' cleared beforehand.
        Dim intDGV As Integer = 0                       ' データグリッドビューのカウント
        Using DBCmn As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSclSettiDataSearch：開始", Nothing)

                'DB接続
                Call DBCmn.Open(strDBFile)

                Dim DataSet As New DataSet
                ' Runs the LEFT JOIN query and stores the result under strTableNameSclSettisya,
                ' the same name the loop below reads back.
                Call DBCmn.Fill(CreateSQL_SclSettiSetteiSelect(), DataSet, strTableNameSclSettisya)
                For Each drRow As DataRow In DataSet.Tables(strTableNameSclSettisya).Rows
                    ' Adds a blank row, then fills it cell by cell through intDGV.
                    Me.dgvSclSettisya.Rows.Add()

                    ' For a settings row with no master match, the joined M_ columns are DBNull.
                    ' DBNull's ToString gives an empty string, and that empty M_TDFK_ID is what
                    ' the update treats as "not yet registered".
                    Me.dgvSclSettisya.Rows(intDGV).Cells("TDFK_ID").Value = drRow("TDFK_ID").ToString()

                    ' The displayed text is converted through the code master, while the raw code
                    ' is kept separately in SETTISYA_KBN for the INSERT and DELETE statements.
                    Me.dgvSclSettisya.Rows(intDGV).Cells("SETTISYA_KBN_CNV").Value = clsCommon.ConvCodeMaster("設置者区分", drRow("SETTISYA_KBN").ToString())
                    Me.dgvSclSettisya.Rows(intDGV).Cells("SETTISYA_ID").Value = drRow("SETTISYA_ID").ToString()
                    Me.dgvSclSettisya.Rows(intDGV).Cells("SETTISYA_NAME").Value = drRow("SETTISYA_NAME").ToString()

                    Me.dgvSclSettisya.Rows(intDGV).Cells("M_TDFK_ID").Value = drRow("M_TDFK_ID").ToString()
                    Me.dgvSclSettisya.Rows(intDGV).Cells("M_SETTISYA_KBN").Value = drRow("M_SETTISYA_KBN").ToString()
                    Me.dgvSclSettisya.Rows(intDGV).Cells("M_SETTISYA_ID").Value = drRow("M_SETTISYA_ID").ToString()

                    Me.dgvSclSettisya.Rows(intDGV).Cells("M_DELETE_FLG").Value = drRow("M_DELETE_FLG").ToString()
                    ' Raw division code, which the SQL builders read instead of the converted
                    ' display text.
                    Me.dgvSclSettisya.Rows(intDGV).Cells("SETTISYA_KBN").Value = drRow("SETTISYA_KBN").ToString()
                    'Datagritview Checkboxを設定処理
                    subSetDgvCheckBox(dgvSclSettisya.Rows(intDGV), drRow("M_TDFK_ID").ToString(), drRow("M_DELETE_FLG").ToString())
                    intDGV = intDGV + 1
                Next

            Catch ex As Exception
                Throw ex
            Finally
                'DB切断
                Call DBCmn.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSclSettiDataSearch：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 学校検索の処理データグリッドビュー表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSchoolDataSearch()
        Dim intDGV As Integer = 0                       ' データグリッドビューのカウント
        Using DBCmn As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSchoolDataSearch：開始", Nothing)

                'DB接続
                Call DBCmn.Open(strDBFile)
                Dim DataSet As New DataSet
                ' The school query matches on four keys including COURSE, so the same school with
                ' a different course is a separate row.
                Call DBCmn.Fill(CreateSQL_SchoolSetteiSelect(), DataSet, strTableNameSchool)
                For Each drRow As DataRow In DataSet.Tables(strTableNameSchool).Rows
                    Me.dgvSchool.Rows.Add()

                    ' School grid columns carry an _S suffix where they share a name with founder
                    ' grid columns, and the SQL aliases match those names.
                    Me.dgvSchool.Rows(intDGV).Cells("TDFK_ID_S").Value = drRow("TDFK_ID").ToString() '' 都道府県コード

                    Me.dgvSchool.Rows(intDGV).Cells("SCHOOL_SYU_CNV").Value = clsCommon.ConvCodeMaster("学校種別", drRow("SCHOOL_SYU").ToString()) '' 学校種別
                    Me.dgvSchool.Rows(intDGV).Cells("SCHOOL_ID").Value = drRow("SCHOOL_ID").ToString() '' 学校コード
                    ' COURSE is shown converted through the code master, and the raw value is kept
                    ' in the COURSE cell for the key-based SQL.
                    Me.dgvSchool.Rows(intDGV).Cells("COURSE_CNV").Value = clsCommon.ConvCodeMaster("課程", drRow("COURSE").ToString()) '' 課程
                    Me.dgvSchool.Rows(intDGV).Cells("SCHOOL_NAME").Value = drRow("SCHOOL_NAME").ToString() '' 学校名

                    ' Empty when the LEFT JOIN found no master school, which marks the row for
                    ' insertion on update.
                    Me.dgvSchool.Rows(intDGV).Cells("M_TDFK_ID_S").Value = drRow("M_TDFK_ID_S").ToString()
                    Me.dgvSchool.Rows(intDGV).Cells("M_SCHOOL_SYU").Value = drRow("M_SCHOOL_SYU").ToString()
                    Me.dgvSchool.Rows(intDGV).Cells("M_SCHOOL_ID").Value = drRow("M_SCHOOL_ID").ToString()
                    Me.dgvSchool.Rows(intDGV).Cells("M_DELETE_FLG_S").Value = drRow("M_DELETE_FLG_S").ToString()
                    Me.dgvSchool.Rows(intDGV).Cells("SCHOOL_SYU").Value = drRow("SCHOOL_SYU").ToString() '' 学校種
                    ' Raw course value. It is needed because the INSERT and DELETE statements
                    ' match on all four keys.
                    Me.dgvSchool.Rows(intDGV).Cells("COURSE").Value = drRow("COURSE").ToString() '' 課程
                    'Datagritview Checkboxを設定処理
                    subSetDgvCheckBox(dgvSchool.Rows(intDGV), drRow("M_TDFK_ID_S").ToString(), drRow("M_DELETE_FLG_S").ToString())
                    intDGV = intDGV + 1
                Next
            Catch ex As Exception
                Throw ex
            Finally
                'DB切断
                Call DBCmn.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSchoolDataSearch：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Datagritview Checkboxを設定処理
    ''' </summary>
    ''' <param name="dgvRow">「データグリッドビュー行」</param>
    ''' <param name="strKey">「マスタのキー」</param>
    ''' <param name="strDelFlg">「削除フラグ」</param>
    ''' <remarks></remarks>
    Private Sub subSetDgvCheckBox(ByRef dgvRow As DataGridViewRow, ByVal strKey As String, strDelFlg As String)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSetDgvCheckBox：開始", Nothing)
            ' The row is locked only when both conditions hold. For example, key "13" with flag
            ' "0" is checked and locked, key "13" with flag "1" stays editable for
            ' re-registration, and an empty key stays editable for first registration.
            If Trim(strKey) <> "" AndAlso Trim(strDelFlg) = "0" Then
                dgvRow.Cells(0).Value = True
                ' Making the checkbox read-only stops an already active record from being
                ' unticked. Such rows are skipped by the update loops anyway.
                dgvRow.Cells(0).ReadOnly = True
                With dgvRow
                    .DefaultCellStyle.BackColor = clsCommon.DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.ForeColor = clsCommon.DGV_DCS_FORE_COLOR_READ_ONLY
                    ' Selection colors are set equal to the normal read-only colors, so selecting
                    ' a locked row does not highlight it as if it could be changed.
                    .DefaultCellStyle.SelectionBackColor = clsCommon.DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.SelectionForeColor = clsCommon.DGV_DCS_FORE_COLOR_READ_ONLY
                End With
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subSetDgvCheckBox：終了", Nothing)
        End Try
    End Sub


#End Region
#Region "SQL"

    ''' <summary>
    ''' Builds the founder grid query. The LEFT JOIN keeps every settings row even when the master
    ''' has no matching record.
    ''' </summary>
    Private Function CreateSQL_SclSettiSetteiSelect() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiSetteiSelect：開始", Nothing)
            Dim sql As New StringBuilder
            sql.AppendLine(" SELECT S.* ,")
            ' Master columns get an M_ prefix so they do not clash with the S.* columns of the
            ' same name, and the grid load reads them by these aliases.
            sql.AppendLine(" M.TDFK_ID       AS M_TDFK_ID        ,")
            sql.AppendLine(" M.SETTISYA_KBN  AS M_SETTISYA_KBN   ,")
            sql.AppendLine(" M.SETTISYA_ID   AS M_SETTISYA_ID    ,")
            sql.AppendLine(" M.DELETE_FLG    AS M_DELETE_FLG      ")
            sql.AppendLine(" FROM   M_SCL_SETTISYA_SETTEI S")
            sql.AppendLine(" LEFT JOIN  M_SCL_SETTISYA M")
            sql.AppendLine("     ON    S.TDFK_ID         = M.TDFK_ID     ")
            sql.AppendLine("     AND   S.SETTISYA_KBN    = M.SETTISYA_KBN")
            sql.AppendLine("     AND   S.SETTISYA_ID     = M.SETTISYA_ID ")
            ' This ordering fixes the grid's row order, because rows are added in result order.
            sql.AppendLine(" ORDER BY S.TDFK_ID , S.SETTISYA_KBN , S.SETTISYA_ID")

            Return sql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiSetteiSelect：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 学校設置者登録SQL作成
    ''' </summary>
    ''' <param name="dgvRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SclSettiInsert(ByRef dgvRow As DataGridViewRow) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiInsert：開始", Nothing)


            Dim sql As New StringBuilder
            ' DELETE_FLG is not in the column list, so its value comes from whatever the table
            ' provides.
            sql.AppendLine("INSERT INTO M_SCL_SETTISYA")
            sql.AppendLine("(")
            sql.AppendLine("   TDFK_ID ")
            sql.AppendLine(" , SETTISYA_KBN ")
            sql.AppendLine(" , SETTISYA_ID ")
            sql.AppendLine(" , SETTISYA_NAME ")
            sql.AppendLine(" ) VALUES ( ")
            ' Key values are taken from the hidden raw-code cells, and each single quote is
            ' doubled so the value stays inside its SQL string literal.
            sql.AppendLine("   '" + Replace(CStr(dgvRow.Cells("TDFK_ID").Value), "'", "''") + "' ")
            sql.AppendLine(" , '" + Replace(CStr(dgvRow.Cells("SETTISYA_KBN").Value), "'", "''") + "' ")
            sql.AppendLine(" , '" + Replace(CStr(dgvRow.Cells("SETTISYA_ID").Value), "'", "''") + "' ")
            ' The name goes through clsDBCommon.RpKg instead of the quote replacement used for the
            ' key columns.
            sql.AppendLine(" , '" + clsDBCommon.RpKg(dgvRow.Cells("SETTISYA_NAME").Value) + "' ")
            sql.AppendLine(" ) ")
            Return sql.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiInsert：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' 学校設置者削除SQL作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SclSettiDelete(ByRef dgvRow As DataGridViewRow) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiDelete：開始", Nothing)

            Dim sql As New StringBuilder
            ' Removes the master record matched on all three key columns. It runs only for rows
            ' flagged "1", just before the same row is inserted again.
            sql.AppendLine("DELETE FROM M_SCL_SETTISYA")
            sql.AppendLine(" WHERE")
            sql.AppendLine("      TDFK_ID        = '" + Replace(CStr(dgvRow.Cells("TDFK_ID").Value), "'", "''") + "'")
            sql.AppendLine(" AND SETTISYA_KBN    = '" + Replace(CStr(dgvRow.Cells("SETTISYA_KBN").Value), "'", "''") + "'")
            sql.AppendLine(" AND SETTISYA_ID     = '" + Replace(CStr(dgvRow.Cells("SETTISYA_ID").Value), "'", "''") + "' ")
            Return sql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SclSettiDelete：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Builds the school grid query with a LEFT JOIN on four keys, keeping every settings row.
    ''' </summary>
    Private Function CreateSQL_SchoolSetteiSelect() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolSetteiSelect：開始", Nothing)
            Dim sql As New StringBuilder
            sql.AppendLine(" SELECT S.* ,")
            ' Aliases end in _S where the founder query uses the same names, matching the school
            ' grid's column names. M_COURSE is selected, but the grid load does not copy it.
            sql.AppendLine(" M.TDFK_ID       AS M_TDFK_ID_S      ,")
            sql.AppendLine(" M.SCHOOL_SYU    AS M_SCHOOL_SYU     ,")
            sql.AppendLine(" M.SCHOOL_ID     AS M_SCHOOL_ID      ,")
            sql.AppendLine(" M.COURSE        AS M_COURSE         ,")
            sql.AppendLine(" M.DELETE_FLG    AS M_DELETE_FLG_S    ")
            sql.AppendLine(" FROM   M_SCHOOL_SETTEI S")
            sql.AppendLine(" LEFT JOIN  M_SCHOOL M")
            sql.AppendLine("     ON    S.TDFK_ID     = M.TDFK_ID     ")
            sql.AppendLine("     AND   S.SCHOOL_SYU  = M.SCHOOL_SYU  ")
            sql.AppendLine("     AND   S.SCHOOL_ID   = M.SCHOOL_ID   ")
            sql.AppendLine("     AND   S.COURSE      = M.COURSE      ")

            ' Rows reach the grid in this order.
            sql.AppendLine(" ORDER BY S.TDFK_ID , S.SCHOOL_SYU , S.SCHOOL_ID , S.COURSE")

            Return sql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolSetteiSelect：終了", Nothing)
        End Try
    End Function


    ''' <summary>
    ''' 学校登録SQL作成
    ''' </summary>
    ''' <param name="dgvRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolInsert(ByRef dgvRow As DataGridViewRow) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolInsert：開始", Nothing)
            Dim sql As New StringBuilder
            ' The column list mirrors the four key columns used by the join and the delete, plus
            ' the name.
            sql.AppendLine("INSERT INTO M_SCHOOL")
            sql.AppendLine("(")
            sql.AppendLine("   TDFK_ID ")
            sql.AppendLine(" , SCHOOL_SYU ")
            sql.AppendLine(" , SCHOOL_ID ")
            sql.AppendLine(" , COURSE ")
            sql.AppendLine(" , SCHOOL_NAME ")
            sql.AppendLine(" ) VALUES ( ")
            sql.AppendLine("   '" + Replace(CStr(dgvRow.Cells("TDFK_ID_S").Value), "'", "''") + "' ")
            sql.AppendLine(" , '" + Replace(CStr(dgvRow.Cells("SCHOOL_SYU").Value), "'", "''") + "' ")
            sql.AppendLine(" , '" + Replace(CStr(dgvRow.Cells("SCHOOL_ID").Value), "'", "''") + "' ")
            sql.AppendLine(" , '" + Replace(CStr(dgvRow.Cells("COURSE").Value), "'", "''") + "' ")
            ' The school name goes through the same RpKg helper as the founder name, while the
            ' keys use quote doubling.
            sql.AppendLine(" , '" + clsDBCommon.RpKg(dgvRow.Cells("SCHOOL_NAME").Value) + "' ")

            sql.AppendLine(" ) ")
            Return sql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolInsert：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' 学校削除SQL作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolDelete(ByRef dgvRow As DataGridViewRow) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolDelete：開始", Nothing)

            Dim sql As New StringBuilder
            ' Deletes exactly one logical school key, including COURSE, so other courses of the
            ' same school are left untouched.
            sql.AppendLine("DELETE FROM M_SCHOOL")
            sql.AppendLine(" WHERE")
            sql.AppendLine("      TDFK_ID    = '" + Replace(CStr(dgvRow.Cells("TDFK_ID_S").Value), "'", "''") + "'")
            sql.AppendLine(" AND SCHOOL_SYU  = '" + Replace(CStr(dgvRow.Cells("SCHOOL_SYU").Value), "'", "''") + "'")
            sql.AppendLine(" AND SCHOOL_ID   = '" + Replace(CStr(dgvRow.Cells("SCHOOL_ID").Value), "'", "''") + "' ")
            sql.AppendLine(" AND COURSE      = '" + Replace(CStr(dgvRow.Cells("COURSE").Value), "'", "''") + "' ")

            Return sql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]CreateSQL_SchoolDelete：終了", Nothing)
        End Try
    End Function

#End Region
End Class
