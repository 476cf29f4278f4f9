' Lists the rows of the M_TDFK table from a SQLite file in dgvMain and lets the user edit the
' selected row in text boxes. On load, subInit styles the grid, then dataSearch reads every row
' into it. Entering a cell on another row makes setDatail copy that row's nine cells into the
' boxes; lngRowIdx records which row is being worked on. btnUpdate_Click writes seven of the
' fields back with an UPDATE keyed on column 0 and then copies them into the grid, so the grid
' matches the table without a re-query.
Imports System.Text
Imports System.Data.SQLite

Public Class frmCMMM040001

    '------------------------------------------------------------/
    '   変数定義
    '
    Private Const FRM_ID As String = "frmCMMM040001"   'フォーム名
    Private Const FRM_NAME As String = "都道府県マスタ"
    ''' <summary>データグリッドビューの作業行インデックス</summary>
    Private lngRowIdx As Long = -1
    ''' <summary>データベースファイル</summary>
    Private strDBFile As String = _strConfDbFolder & "\MASTER.db"
    ''' <summary>テーブル名 </summary>
    Private strTableName As String = "T_TDFK_MASTER"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始")

            '自分を閉じる
            Me.Close()

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the grid columns are styled before rows are added. Exceptions rethrown by
    ''' subInit and dataSearch end up in this Catch.
    ''' </summary>
    Private Sub frmCMMM010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMMM010001_Load：開始")
            'ウィンドウ初期化
            Call subInit()
            Call sysInitialize(Me)
            'データ検索
            Call dataSearch()

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMMM010001_Load：終了")
        End Try
    End Sub

    Private Sub gdvMain_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMain.CellEnter

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]gdvMain_CellEnter：開始")

            ' Details reload only when the row changes. Moving between cells of the same row keeps
            ' text already typed in the boxes; moving to another row overwrites unsaved edits.
            If lngRowIdx <> e.RowIndex Then
                lngRowIdx = e.RowIndex
                Call setDatail()
            End If

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]gdvMain_CellEnter：終了")
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim strMsg As String

        ' Button2 (Cancel) is the default, and any answer other than OK leaves before the database
        ' is opened.
        strMsg = clsMsgCommon.GetMessage(FRM_ID, "MSG_001")
        If (clsMsgCommon.funcShowMsgQuestion(strMsg, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        Using db As New clsDBCommon
            Try
                Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：開始")

                ' With no row chosen the database is never opened, but Finally still calls
                ' db.Close.
                If lngRowIdx <> -1 Then

                    Dim sb As New StringBuilder()

                    sb.AppendLine("UPDATE M_TDFK ")
                    ' Each value has its single quotes doubled before it goes into a quoted
                    ' literal, e.g. O'Brien becomes O''Brien.
                    sb.AppendLine("SET     CHIJI ='" & funcSqlEscape(txtTiji.Text) & "'")
                    sb.AppendLine(" ,      CHIJI_NAME = '" & funcSqlEscape(txtTijiName.Text) & "'")
                    sb.AppendLine(" ,      KYOUIKU_IINKAI_NAME = '" & funcSqlEscape(txtKyouikuIinkai.Text) & "'")
                    sb.AppendLine(" ,      SHIRITSU_TANTO_NAME = '" & funcSqlEscape(txtShiritsuTantousha.Text) & "'")
                    sb.AppendLine(" ,      SHIRITSU_TEL_NO = '" & funcSqlEscape(txtShiritsuTel.Text) & "'")
                    sb.AppendLine(" ,      KOURITSU_TANTO_NAME = '" & funcSqlEscape(txtKouritsuTantousha.Text) & "'")
                    sb.AppendLine(" ,      KOURITSU_TEL_NO = '" & funcSqlEscape(txtKouritsuTel.Text) & "'")
                    ' The row is found by the code in grid column 0, which the user cannot edit
                    ' through this form.
                    sb.AppendLine("WHERE   TDFK_ID = '" & funcSqlEscape(CStr(dgvMain.Rows(lngRowIdx).Cells(0).Value)) & "'")

                    db.Open(strDBFile)
                    ' Execute and Commit share one transaction; if either throws, the Catch rolls
                    ' it back and reports the error.
                    db.BeginTransaction()
                    db.Execute(sb.ToString())
                    db.Commit()

                    ' These assignments run only after Commit succeeds. They copy the saved values
                    ' into columns 2 to 8, using the same column order as dataSearch.
                    dgvMain.Rows(lngRowIdx).Cells(2).Value = txtTiji.Text
                    dgvMain.Rows(lngRowIdx).Cells(3).Value = txtTijiName.Text
                    dgvMain.Rows(lngRowIdx).Cells(4).Value = txtKyouikuIinkai.Text
                    dgvMain.Rows(lngRowIdx).Cells(5).Value = txtShiritsuTantousha.Text
                    dgvMain.Rows(lngRowIdx).Cells(6).Value = txtShiritsuTel.Text
                    dgvMain.Rows(lngRowIdx).Cells(7).Value = txtKouritsuTantousha.Text
                    dgvMain.Rows(lngRowIdx).Cells(8).Value = txtKouritsuTel.Text

                End If

            Catch ex As Exception
                db.Rollback()
                Call subException(Me, ex)
            Finally
                db.Close()
                Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnUpdate_Click：終了")
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に引用符をエスケープします。
    ''' </summary>
    Private Function funcSqlEscape(ByVal strValue As String) As String
        ' Doubling a quote keeps it literal inside a single-quoted SQL string, e.g. a'b becomes
        ' a''b.
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' 詳細データの設定を行います。
    ''' </summary>
    Private Sub setDatail()

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDatail：開始")

            If lngRowIdx <> -1 Then

                ' The cell indexes follow the column order built in dataSearch: 0 code, 1 name,
                ' then the seven editable fields in the same order as the update.
                txtCode.Text = dgvMain.Rows(lngRowIdx).Cells(0).Value
                txtTDFK.Text = dgvMain.Rows(lngRowIdx).Cells(1).Value
                txtTiji.Text = dgvMain.Rows(lngRowIdx).Cells(2).Value
                txtTijiName.Text = dgvMain.Rows(lngRowIdx).Cells(3).Value
                txtKyouikuIinkai.Text = dgvMain.Rows(lngRowIdx).Cells(4).Value
                txtShiritsuTantousha.Text = dgvMain.Rows(lngRowIdx).Cells(5).Value
                txtShiritsuTel.Text = dgvMain.Rows(lngRowIdx).Cells(6).Value
                txtKouritsuTantousha.Text = dgvMain.Rows(lngRowIdx).Cells(7).Value
                txtKouritsuTel.Text = dgvMain.Rows(lngRowIdx).Cells(8).Value

            End If

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDatail：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理を行います。
    ''' </summary>
    Private Sub subInit()

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始")

            '画面状態の設定
            Me.WindowState = FormWindowState.Maximized

            ' datagridiew 列幅設定
            Call clsCommon.dgvInitialize(Me.dgvMain)

            ' The code and name columns are centered and grayed, which sets them apart from the
            ' columns the update writes.
            Me.dgvMain.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgvMain.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Me.dgvMain.Columns(0).DefaultCellStyle.BackColor = Color.LightGray
            Me.dgvMain.Columns(1).DefaultCellStyle.BackColor = Color.LightGray

            ' ユーザによる行の削除を無効
            Me.dgvMain.AllowUserToDeleteRows = False

        Catch ex As Exception
            ' Rethrown so the Load handler reports the error through subException.
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 初期データセット
    ''' </summary>
    Private Sub dataSearch()

        ' Fills the grid with every row of M_TDFK, sorted by TDFK_ID.
        Using db As New clsDBCommon
            Try
                Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dataSearch：開始")

                Dim i As Integer

                'DBオープン
                db.Open(strDBFile)

                'SELECT文の発行
                Dim ds As New DataSet
                ' Runs the query and loads its result into a DataTable named strTableName.
                db.Fill(CreateSQL_JksDataSearch(), ds, strTableName)

                'テーブルにデータがあればデータグリッドビューに展開
                For i = 0 To ds.Tables(strTableName).Rows.Count - 1
                    ' The order of this array fixes each grid column index, and setDatail and
                    ' btnUpdate_Click depend on it. ToString turns DBNull into an empty string.
                    dgvMain.Rows.Add(New Object() _
                                     {ds.Tables(strTableName).Rows(i).Item("TDFK_ID").ToString(), _
                                      ds.Tables(strTableName).Rows(i).Item("TDFK_NAME").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("CHIJI").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("CHIJI_NAME").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("KYOUIKU_IINKAI_NAME").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("SHIRITSU_TANTO_NAME").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("SHIRITSU_TEL_NO").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("KOURITSU_TANTO_NAME").ToString, _
                                      ds.Tables(strTableName).Rows(i).Item("KOURITSU_TEL_NO").ToString})
                    ' setDatail does nothing while lngRowIdx is still -1, so the boxes are filled
                    ' here only if the row index was already set by then.
                    If i = 0 Then
                        setDatail()
                    End If
                Next

                ' Reached only on success; the Using block disposes db on both paths.
                db.Close()

            Catch ex As Exception
                ' Rethrown to the Load handler, which reports the error.
                Throw ex
            Finally
                Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dataSearch：終了")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' データ抽出のためのSQL文を構築します。
    ''' </summary>
    ''' <returns>SQLステートメント</returns>
    Private Function CreateSQL_JksDataSearch() As String

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_JksDataSearch：開始")

            Dim sbSelSql As New StringBuilder()

            ' SELECT * returns every column, but dataSearch reads only nine named ones, and a
            ' missing one throws there. ORDER BY TDFK_ID fixes the row order in the grid.
            sbSelSql.AppendLine("SELECT * ")
            sbSelSql.AppendLine("FROM M_TDFK ")
            sbSelSql.AppendLine("ORDER BY TDFK_ID ")

            Return sbSelSql.ToString()

        Catch ex As Exception
            ' Rethrown so the caller's handler receives the error.
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

End Class
