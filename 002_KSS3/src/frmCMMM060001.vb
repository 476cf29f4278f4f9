' Maintains the installer master records shown in a grid, letting the user pick a row and save an
' edited name, representative title and representative name back to the MASTER.db database. On
' load the form sets up the grid, fills the category list and its parallel code list from M_CODE,
' then loads the installer rows and shows the first one in the detail fields. lngRowIdx is the
' shared selected-row state: cell entry, detail display and update all read it, and -1 means no
' row is selected. Grid columns 0 to 5 follow a fixed order that the load, detail and update code
' all index by position.
Imports System.Text

Public Class frmCMMM060001
#Region "定数定義"
    '画面ＩＤ
  Private Const FRM_ID As String = "frmCMMM060001"
  '画面名
  Private Const FRM_NAME As String = "設置者マスタ"
#End Region

#Region "内変数"
  ''' <summary>
  ''' Index of the grid row whose values fill the detail fields; -1 until a row is loaded or
  ''' entered, and the update button does nothing while it is -1.
  ''' </summary>
  Dim lngRowIdx As Long = -1
  'DBファイル
  Private strDBFile As String = clsDefine._strConfDbFolder & "\MASTER.db"
  '対象テーブル名取得
  Private strTableName As String = "T_SCL_SETTISYA_MASTER"
  ''' <summary>
  ''' Holds the category rows loaded by settiSearch; only its table is read, to fill the list box.
  ''' </summary>
  Private dstSetti As DataSet
  ''' <summary>
  ''' Category codes in the same order as the lstKubun items, so index i here is the code of list
  ''' item i; setDatail depends on this pairing.
  ''' </summary>
  Private aryIDSetti As New ArrayList
#End Region

  ''' <summary>
  ''' [btnClose_Click]クリックイベント
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

    Try

      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

      '*****************************
      '画面を閉じる
      '*****************************
      Me.Close()

    Catch ex As Exception
      ' Errors are reported to the user through subExceptionand are not rethrown, so the trace end
      ' log in Finally is still written.
      subException(Me, ex)

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]btnClose_Click：終了", Nothing)

    End Try

  End Sub

  ''' <summary>
  ''' [FormLoad]ロードイベント
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub frmCMMM030001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Order matters: subInit configures the grid before any rows are added, and settiSearch must
    ' fill aryIDSetti before dataSearch, because dataSearch calls setDatail for the first row and
    ' setDatail fills nothing while aryIDSetti is empty.
    Try
      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]frmCMMM030001_Load：開始", Nothing)

      '*****************************
      '初期処理
      '*****************************
      subInit()
      sysInitialize(Me)

      '**********************
      '設置者区分取得処理
      '**********************
      settiSearch()

      '*****************************
      'データ検索
      '*****************************
      dataSearch()

    Catch ex As Exception
      ' Only subInit rethrows, so its failures land here and skip the category and data loading;
      ' settiSearch and dataSearch report their own errors and let loading continue.
      subException(Me, ex)

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]frmCMMM030001_Load：終了", Nothing)

    End Try

  End Sub


  ''' <summary>
  ''' [gdvMain_CellEnter]セル移動イベント
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub gdvMain_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMain.CellEnter

    ' Runs on every cell entry, but the row check below limits the detail refresh to actual row
    ' changes.
    Try
      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]gdvMain_CellEnter：開始", Nothing)

      '*****************************
      '表示項目セット
      '*****************************

      If (lngRowIdx <> e.RowIndex) Then
        ' Store the new index before calling setDatail, which reads lngRowIdx rather than taking a
        ' parameter; moving between cells of the same row leaves unsaved edits in the text boxes
        ' alone.
        lngRowIdx = e.RowIndex
        '*****************************
        '表示項目セット
        '*****************************
        setDatail()

      End If

    Catch ex As Exception
      subException(Me, ex)

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]gdvMain_CellEnter：終了", Nothing)

    End Try

  End Sub

  ''' <summary>
  ''' [btnUpdate_Click]クリックイベント
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

    ' The connection object is scoped to this click and is opened only when a row is selected.
    Using db As New clsDBCommon()

      Try

        '*****************************
        '処理開始ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]btnUpdate_Click：開始", Nothing)

        '行選択の場合
        If lngRowIdx <> -1 Then

          '更新SQL用ビルド
          Dim objSQL As New StringBuilder

          ' Only the three text columns are changed; the record is found by its three key columns.
          objSQL.AppendLine(" UPDATE  M_SCL_SETTISYA ")
          ' Single quotes are doubled for the SQL literal, e.g. a name typed as O'Neil is sent as
          ' 'O''Neil'.
          objSQL.AppendLine(" SET     SETTISYA_NAME = '" & Replace(txtSettisyaName.Text, "'", "''") & "'")
          objSQL.AppendLine("  ,      DAIHYO_YAKU   = '" & Replace(txtDaihyoYaku.Text, "'", "''") & "'")
          objSQL.AppendLine("  ,      DAIHYO_NAME   = '" & Replace(txtDaihyoName.Text, "'", "''") & "'")
          ' The key values come from the selected grid row's cells 0 to 2, not from txtTDFK or
          ' txtSettisyaId, so editing those boxes does not change which record is updated.
          objSQL.AppendLine(" WHERE   TDFK_ID       = '" & Replace(CStr(dgvMain.Rows(lngRowIdx).Cells(0).Value), "'", "''") & "'")
          objSQL.AppendLine(" AND     SETTISYA_KBN  = '" & Replace(CStr(dgvMain.Rows(lngRowIdx).Cells(1).Value), "'", "''") & "'")
          objSQL.AppendLine(" AND     SETTISYA_ID   = '" & Replace(CStr(dgvMain.Rows(lngRowIdx).Cells(2).Value), "'", "''") & "'")


          ' The statement runs in its own transaction, and the catch block rolls it back if
          ' Execute or Commit throws.
          db.Open(strDBFile)
          db.BeginTransaction()
          db.Execute(objSQL.ToString)
          db.Commit()

          ' The grid cells 3 to 5 are updated only after Commit succeeds, keeping the grid in line
          ' with the database.
          dgvMain.Rows(lngRowIdx).Cells(3).Value = txtSettisyaName.Text
          dgvMain.Rows(lngRowIdx).Cells(4).Value = txtDaihyoYaku.Text
          dgvMain.Rows(lngRowIdx).Cells(5).Value = txtDaihyoName.Text
        End If
      Catch ex As Exception
        ' The exception is not rethrown here; the user gets a message and the grid stays
        ' unchanged.
        db.Rollback()
        subException(Me, ex)

      Finally

        ' Close runs on success, on failure and when no row was selected.
        db.Close()
        '*****************************
        '処理終了ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]btnUpdate_Click：終了", Nothing)

      End Try

    End Using

  End Sub

  '------------------------------------------------------------
  '関数名　：setDatail()
  '機能　　：対象データの内容をセット
  '
  '引数　　：なし
  '戻り値　：なし
  '機能説明：処理内容参照
  '補足　　：
  '
  '------------------------------------------------------------
  Private Sub setDatail()

    Try
      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]setDatail：開始", Nothing)


      ' Both conditions are checked; if no row is selected or the category list failed to load,
      ' the detail fields keep their previous contents.
      If lngRowIdx <> -1 And aryIDSetti.Count > 0 Then
        txtTDFK.Text = dgvMain.Rows(lngRowIdx).Cells(0).Value

        ' Clearing the selection first and then taking IndexOf of the row's category code leaves
        ' nothing selected when the code is not in aryIDSetti, since IndexOf then returns -1.
        lstKubun.SelectedIndex = -1
        lstKubun.SelectedIndex = aryIDSetti.IndexOf(CStr(dgvMain.Rows(lngRowIdx).Cells(1).Value))

        ' Walks the list by position and selects the first item whose code in aryIDSetti equals
        ' the row's category cell, relying on both collections having the same order and length.
        For i = 0 To lstKubun.Items.Count - 1
          If aryIDSetti(i).ToString = dgvMain.Rows(lngRowIdx).Cells(1).Value Then
            lstKubun.SelectedIndex = i
            Exit For
          End If
        Next

        ' Cells 2 to 5 map to installer ID, installer name, representative title and
        ' representative name, matching the column order written by dataSearch.
        txtSettisyaId.Text = dgvMain.Rows(lngRowIdx).Cells(2).Value
        txtSettisyaName.Text = dgvMain.Rows(lngRowIdx).Cells(3).Value
        txtDaihyoYaku.Text = dgvMain.Rows(lngRowIdx).Cells(4).Value
        txtDaihyoName.Text = dgvMain.Rows(lngRowIdx).Cells(5).Value

      End If

    Catch ex As Exception
      subException(Me, ex)

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]setDatail：終了", Nothing)

    End Try

  End Sub

  '------------------------------------------------------------
  '関数名　：subInit()
  '機能　　：画面の初期化
  '
  '引数　　：
  '戻り値　：なし
  '機能説明：機能内容説明
  '補足　　：機能詳細
  '
  '------------------------------------------------------------
  Private Sub subInit()

    ' Errors here are rethrown so the load handler reports them and skips the remaining load
    ' steps.
    Try
      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]subInit：開始", Nothing)

      'フォーム初期設定
      Me.WindowState = FormWindowState.Maximized

      'GridView設定
      dgvInitialize(dgvMain)

      ' Column 2 holds the installer ID, one of the key columns used by the update's WHERE clause,
      ' and is shaded to set it apart from the other columns.
      dgvMain.AllowUserToDeleteRows = False
      dgvMain.Columns(2).DefaultCellStyle.BackColor = Color.LightGray

    Catch ex As Exception
      Throw ex

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]subInit：終了", Nothing)

    End Try

  End Sub

  '------------------------------------------------------------
  '関数名　：dataSearch()
  '機能　　：データの検索機能
  '
  '引数　　：なし
  '戻り値　：なし
  '機能説明：処理内容参照
  '補足　　：
  '------------------------------------------------------------
  Private Sub dataSearch()

    Using db As New clsDBCommon()

      ' A new DataSet is built for each search, so the table name used to fill it only has to
      ' match within this method.
      Dim dtsMain As DataSet

      Try
        '*****************************
        '処理開始ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]dataSearch：開始", Nothing)

        'DBオープン
        db.Open(strDBFile)

        'ビルドしたコードを実行
        dtsMain = New DataSet
        ' By the time this runs, settiSearch has already set strTableName to T_CODE_MASTER, so the
        ' rows are filled and read under that name; this does not clash with the category table
        ' because it is a separate DataSet.
        db.Fill(CreateSQL_JksDataSearch(), dtsMain, strTableName)

        For i As Integer = 0 To dtsMain.Tables(strTableName).Rows.Count - 1

          ' Values are added by position in the grid's column order: TDFK_ID, SETTISYA_KBN,
          ' SETTISYA_ID, the name fields and then the postal and address fields. Cells 0 to 5 are
          ' what setDatail and the update read.
          dgvMain.Rows.Add(dtsMain.Tables(strTableName).Rows(i)("TDFK_ID").ToString, dtsMain.Tables(strTableName).Rows(i)("SETTISYA_KBN").ToString, _
                           dtsMain.Tables(strTableName).Rows(i)("SETTISYA_ID").ToString, dtsMain.Tables(strTableName).Rows(i)("SETTISYA_NAME").ToString, _
                           dtsMain.Tables(strTableName).Rows(i)("DAIHYO_YAKU").ToString, dtsMain.Tables(strTableName).Rows(i)("DAIHYO_NAME").ToString, _
                           dtsMain.Tables(strTableName).Rows(i)("POST_NUMBER").ToString, dtsMain.Tables(strTableName).Rows(i)("ADDRESS1").ToString, _
                           dtsMain.Tables(strTableName).Rows(i)("ADDRESS2").ToString, dtsMain.Tables(strTableName).Rows(i)("ADDRESS3").ToString)

          ' The first loaded row becomes the selection and fills the detail fields; with zero rows
          ' lngRowIdx keeps its old value, which is -1 on first load, so the update does nothing.
          If i = 0 Then
            lngRowIdx = 0

            setDatail()
          End If

        Next


      Catch ex As Exception
        '例外を画面に通知する
        subException(Me, ex)
      Finally

        'DB切断
        db.Close()

        '*****************************
        '処理終了ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]dataSearch：終了", Nothing)

      End Try

    End Using

  End Sub

  '------------------------------------------------------------
  '関数名　：CreateSQL_JksDataSearch()
  '機能　　：データの検索SQLをビルドする
  '
  '引数　　：なし
  '戻り値　：SQL文字列
  '機能説明：処理内容参照
  '補足　　：
  '------------------------------------------------------------
  Private Function CreateSQL_JksDataSearch() As String

    Try

      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]CreateSQL_JksDataSearch：開始", Nothing)

      'SQL作成
      Dim strSQL As New StringBuilder


      ' All installer columns are returned so dataSearch can read them by name.
      strSQL.AppendLine("SELECT M.* ")
      strSQL.AppendLine("FROM M_SCL_SETTISYA M")
      ' The inner join hides installer rows whose TDFK_ID has no match in M_TDFK.
      strSQL.AppendLine("INNER JOIN M_TDFK T")
      strSQL.AppendLine("      ON   M.TDFK_ID  = T.TDFK_ID")
      ' Ordered by the same three key columns that the update uses to find a record.
      strSQL.AppendLine("ORDER BY M.TDFK_ID , M.SETTISYA_KBN , M.SETTISYA_ID")

      Return strSQL.ToString

    Catch ex As Exception
      Throw ex

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]CreateSQL_JksDataSearch：終了", Nothing)

    End Try

  End Function

  '------------------------------------------------------------
  '関数名　：settiSearch()
  '機能　　：設置者種別の一覧を表示する
  '
  '引数　　：なし
  '戻り値　：なし
  '機能説明：処理内容参照
  '補足　　：
  '------------------------------------------------------------
  Private Sub settiSearch()

    ' Overwrites the shared table name field; the later dataSearch call reads its results under
    ' this name.
    strTableName = "T_CODE_MASTER"

    Using db As New clsDBCommon

      Try
        '*****************************
        '処理開始ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]courseSearch：開始", Nothing)

        'DBオープン
        db.Open(strDBFile)

        'ビルドしたコードを実行
        dstSetti = New DataSet
        ' Loads the category codes for the list box and the parallel code list.
        db.Fill(CreateSQL_settiSearch(), dstSetti, strTableName)

        ' The list box is cleared before refilling, while aryIDSetti keeps accumulating, so the
        ' pairing by index holds only when this runs once per form.
        lstKubun.Items.Clear()

        For dtb As Integer = 0 To dstSetti.Tables(strTableName).Rows.Count - 1

          ' Each item shows the code and its name joined by a full-width colon; for code 1 the
          ' item reads "1：" followed by the name, and aryIDSetti receives "1" at the same index.
          lstKubun.Items.Add(dstSetti.Tables(strTableName).Rows(dtb)("CODE_VALUE").ToString & "：" & dstSetti.Tables(strTableName).Rows(dtb)("CODE_NAME").ToString)
          aryIDSetti.Add(dstSetti.Tables(strTableName).Rows(dtb)("CODE_VALUE").ToString)

        Next

        'データアダプタークローズ処理
        db.Close()

      Catch ex As Exception
        ' Errors are shown and swallowed, leaving aryIDSetti empty if nothing was loaded, which
        ' stops setDatail from filling the detail fields.
        subException(Me, ex)

      Finally

        '*****************************
        '処理終了ログ
        '*****************************
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]courseSearch：終了", Nothing)

      End Try

    End Using

  End Sub


  '------------------------------------------------------------
  '関数名　：CreateSQL_settiSearch()
  '機能　　：設置者区分を抽出する条件をビルドする
  '
  '引数　　：なし
  '戻り値　：SQL文字列
  '機能説明：処理内容参照
  '補足　　：
  '
  '------------------------------------------------------------
  Private Function CreateSQL_settiSearch() As String

    Try
      '*****************************
      '処理開始ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]CreateSQL_settiSearch：開始", Nothing)

      Dim sbSQL As New System.Text.StringBuilder

      sbSQL.AppendLine("SELECT * ")
      sbSQL.AppendLine("FROM  M_CODE ")
      ' Only codes in the installer-category group are returned.
      sbSQL.AppendLine("WHERE CATEGORY_NAME ='設置者区分'")
      ' Sorting by code fixes both the list box order and the order of aryIDSetti.
      sbSQL.AppendLine("ORDER BY CODE_VALUE")
      Return sbSQL.ToString

    Catch ex As Exception
      Throw ex

    Finally

      '*****************************
      '処理終了ログ
      '*****************************
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM060001][" & FRM_NAME & "]CreateSQL_settiSearch：終了", Nothing)

    End Try

  End Function

End Class
