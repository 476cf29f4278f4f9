''' <summary>
''' 詳細情報確認・備考入力画面クラス
''' </summary>
''' <remarks></remarks>
Public Class frmSCGD020002

#Region "定数宣言"

    ''' <summary>帳票ID</summary>
    ''' <remarks></remarks>
    Private Const FRM_ID As String = "frmSCGD020002"
    ''' <summary>帳票名称</summary>
    ''' <remarks></remarks>
    Private Const FRM_NAME As String = "詳細情報確認・備考入力"

    ''' <summary>カテゴリ課程</summary>
    ''' <remarks></remarks>
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>カテゴリステータス</summary>
    ''' <remarks></remarks>
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    ''' <summary>カテゴリ単位制フラグ</summary>
    ''' <remarks></remarks>
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

#End Region

#Region "フィールド"

    ''' <summary>メインとなるデータテーブル</summary>
    ''' <remarks></remarks>
    Private g_dstData As New DataSet

    ''' <summary>決定額データ</summary>
    ''' <remarks></remarks>
    Private g_dtGokeiInfo As New DataTable

    ''' <summary>表示基準となるインデックス</summary>
    ''' <remarks></remarks>
    Private intBaseIndex As Integer = 0

    ''' <summary>データベース接続用文字列(課程DB)</summary>
    ''' <remarks></remarks>
    Private strSchoolFile As String = clsDefine._strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef dstUser As DataSet, ByVal dtKojinKoufuGokeiInfo As DataTable, ByVal strCerId As String)

        ' Order matters here: intBaseIndex must be set from strCerId before subInit and
        ' setDataGridView run, because getRowData reads the base row at that index. Any exception
        ' from these steps is reported by clsCommon.subException inside this constructor, so the
        ' form object is still created even when loading fails.
        Try
            ' 処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始")

            '画面項目の初期化
            InitializeComponent()

            '受け取ったデータを保持
            g_dstData = dstUser
            ' Both objects are kept by reference, not copied. Remarks written by updateDataRow and
            ' rows added by initMakeInfo therefore land in the same DataSet the caller passed.
            ' g_dtGokeiInfo is read only by getRowData, for the already decided amount.
            g_dtGokeiInfo = dtKojinKoufuGokeiInfo

            ' Position of strCerId in T_JKSDAITYO_BASE. getBaseIndex falls back to 0 when no row
            ' matches, so the first student is shown in that case.
            intBaseIndex = getBaseIndex(strCerId)

            '画面の初期処理
            subInit()

            'データの読み込み
            setDataGridView()

            '初期表示時のフォーカスを戻るボタンに
            Me.ActiveControl = btnDecideBack

        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了")
        End Try
    End Sub

#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' 反映して戻るボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click
        ' Back, Next and Reflect share one sequence: start the progress display, run the check on
        ' the form's text controls, write the remarks with updateDataRow, then move or close. The
        ' Finally block ends the progress display on every path, including the early Exit Sub.
        Try
            ' 処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始")

            ' プログレス表示
            clsCommon.subScreenProgress(Me, 1)

            ' 改行チェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                ' Leaving here skips updateDataRow, so the remarks typed for the current student
                ' are not written and intBaseIndex is unchanged.
                Exit Sub
            End If

            'データに反映
            updateDataRow()

            '1行戻る
            If intBaseIndex > 0 Then
                ' Reached only when intBaseIndex > 0. On the first row the remarks are still saved
                ' above, but nothing is reloaded, so the button has no visible effect there.
                intBaseIndex = intBaseIndex - 1
                ' Reloads all five grids for the new index. This also replaces the remarks cell
                ' with the stored BIKOU of the newly shown student, which is why the save has to
                ' happen first.
                setDataGridView()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        Finally
            ' プログレス表示終了
            clsCommon.subScreenProgress(Me, 2)

            ' 処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 反映して次へボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideNext.Click
        ' Mirror of the Back handler. The index only moves forward while a later row exists in
        ' T_JKSDAITYO_BASE.
        Try
            ' 処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始")

            ' プログレス表示
            clsCommon.subScreenProgress(Me, 1)

            ' 改行チェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            'データに反映
            updateDataRow()

            '1行送る
            If intBaseIndex < g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1 Then
                ' With 3 base rows the index runs 0, 1, 2. At index 2 Next only saves the remarks
                ' and leaves the display as it is.
                intBaseIndex = intBaseIndex + 1
                setDataGridView()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        Finally
            ' プログレス表示終了
            clsCommon.subScreenProgress(Me, 2)

            ' 処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 反映ボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click

        ' Unlike Back and Next, this handler saves the current remarks and then closes the form
        ' without reloading any grid.
        Try
            ' 処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始")

            ' プログレス表示
            clsCommon.subScreenProgress(Me, 1)

            ' 改行チェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            'データに反映
            updateDataRow()

            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            ' Because the Finally block also calls subScreenProgress(Me, 2), the progress end runs
            ' twice on this path.
            Close()
        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        Finally
            ' プログレス表示終了
            clsCommon.subScreenProgress(Me, 2)

            ' 処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 終了ボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closes without calling updateDataRow. Remarks edited since the last Back, Next or
        ' Reflect press are not written, while earlier saves stay in the shared DataSet.
        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始")

            ' Cancel (Button2) is the default button, so pressing Enter on the prompt keeps the
            ' form open. Only OK closes it.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Close()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了")
        End Try
    End Sub

#End Region

#Region "DataGridViewイベント"

    ''' <summary>
    ''' 入力制限を行う列に来た際に再度入力モードを有効にする処理
    ''' </summary>
    ''' <param name="sender">データグリッドビュー</param>
    ''' <param name="e">イベント発生情報</param>
    ''' <remarks>入力制限でなければイベントは発生しない</remarks>
    Private Sub dgvEdit_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit5.CellEnter

        ' The cast sits outside the Try, and the Handles clause ties this handler to dgvEdit5
        ' alone, the grid holding the remarks cell.
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Try

            ' BeginEdit(True) opens the cell editor with its text selected, so typing starts
            ' editing the remark at once without a click or F2.
            dgv.BeginEdit(True)

        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)

        End Try

    End Sub

#End Region

#Region "画面の初期処理"

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        ' Errors here are rethrown to the constructor, which reports them. The grids must be set
        ' up before setDataGridView adds rows to them.
        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始")

            '初期処理
            clsCommon.sysInitialize(Me)

            ' The window caption is the screen name constant rather than the designer text.
            Me.Text = FRM_NAME
            clsCommon.getSystemIcon(Me)

            Me.MaximizeBox = False
            ' Together with MaximizeBox = False, the window can be neither maximized nor resized
            ' by dragging its border.
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            ' DataGridView初期化
            '学校種・課程別
            clsCommon.dgvInitialize(dgvEdit1, 2)
            '個人状況
            clsCommon.dgvInitialize(dgvEdit2, 2)
            '決定額表示
            clsCommon.dgvInitialize(dgvEdit4, 2)
            ' dgvEdit3 holds the changed amount and the difference, filled as one row by
            ' setDataGridView.
            clsCommon.dgvInitialize(dgvEdit3, 2)
            '変更交付金額
            clsCommon.dgvInitialize(dgvEdit5, 2)


            ' Columns 0 to 12 of the monthly tier grid get Int64 as their value type. The whole
            ' grid is set read-only at the end of this method.
            With dgvEdit4
                .Columns(0).ValueType = GetType(System.Int64)
                .Columns(1).ValueType = GetType(System.Int64)
                .Columns(2).ValueType = GetType(System.Int64)
                .Columns(3).ValueType = GetType(System.Int64)
                .Columns(4).ValueType = GetType(System.Int64)
                .Columns(5).ValueType = GetType(System.Int64)
                .Columns(6).ValueType = GetType(System.Int64)
                .Columns(7).ValueType = GetType(System.Int64)
                .Columns(8).ValueType = GetType(System.Int64)
                .Columns(9).ValueType = GetType(System.Int64)
                .Columns(10).ValueType = GetType(System.Int64)
                .Columns(11).ValueType = GetType(System.Int64)
                .Columns(12).ValueType = GetType(System.Int64)
            End With

            '学校種・課程別
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, True)
            ' All five columns of dgvEdit1 and all eight columns of dgvEdit2 are made read-only.
            ' dgvEdit5 receives no read-only call here.
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 2, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 3, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 4, True)
            '個人状況
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 0, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 1, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 2, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 3, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 4, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 5, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 6, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 7, True)
            '決定額表示
            clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, True)
            ' Only columns 0 and 1 are listed for dgvEdit3 and dgvEdit4. dgvEdit4 is additionally
            ' locked as a whole just below.
            clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, True)

            'クリックできないように変更
            dgvEdit4.ReadOnly = True

        Catch ex As Exception
            '例外が発生した時の処理
            Throw ex

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了")
        End Try
    End Sub
#End Region

#Region "データ表示処理"

    ''' <summary>
    ''' DataGridView表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' Clears and refills every grid from one getRowData result. That gives one row each in
        ' dgvEdit1, dgvEdit2, dgvEdit3 and dgvEdit5, and four tier rows in dgvEdit4.
        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：開始")


            ' The index order of the returned list is fixed. Entries 0 to 4 are ID, status, name,
            ' course and credit label. Entry 5 is the start month, and 6 to 10 are fee, reduction,
            ' base, addition and pay. Entry 11 is units and 12 is the already decided sum. Entry
            ' 13 holds the four tier totals and 14 to 25 the month lists. Entries 26 to 28 are
            ' changed amount, difference and remarks. Every index used below depends on this
            ' order.
            Dim aryGridData As ArrayList = getRowData(g_dstData, g_dtGokeiInfo)

            '一覧をクリア
            Me.dgvEdit1.Rows.Clear()
            ' Each grid is cleared before refilling because later code addresses fixed rows, such
            ' as dgvEdit5.Rows(0) in updateDataRow. Items 6 to 10 and 12 go through CLng; item 5
            ' is passed as text and shows "0" when START_DT was not set.
            Me.dgvEdit2.Rows.Clear()
            Me.dgvEdit4.Rows.Clear()
            Me.dgvEdit3.Rows.Clear()
            Me.dgvEdit5.Rows.Clear()

            '学校種・課程等データ格納
            Me.dgvEdit1.Rows.Add(CStr(aryGridData(0)), CStr(aryGridData(1)), CStr(aryGridData(2)), CStr(aryGridData(3)), CStr(aryGridData(4)))

            '生徒データ格納
            dgvEdit2.Rows.Add(CStr(aryGridData(5)), _
                              clsCommon.convArbchar(CLng(aryGridData(6)).ToString()), _
                              clsCommon.convArbchar(CLng(aryGridData(7)).ToString()), _
                              clsCommon.convArbchar(CLng(aryGridData(8)).ToString()), _
                              clsCommon.convArbchar(CLng(aryGridData(9)).ToString()), _
                              clsCommon.convArbchar(CLng(aryGridData(10)).ToString()), _
                              CStr(aryGridData(11)), _
                              clsCommon.convArbchar(CLng(aryGridData(12)).ToString()))

            '決定額表示データ格納
            For i As Integer = 0 To 3
                ' Row i is tier i: 0 is the base, then the 1.5x, 2.0x and 2.5x additions. Cell 1
                ' takes element i of the totals at index 13. Cells 2 to 13 take element i of the
                ' month lists at indices 14 to 25, i.e. months 1 to 12 in getRowData's loop order.
                dgvEdit4.Rows.Add()
                dgvEdit4.Rows(i).Cells(1).Value() = clsCommon.convArbchar(DirectCast(aryGridData(13), List(Of Long))(i).ToString())
                dgvEdit4.Rows(i).Cells(2).Value() = clsCommon.convArbchar(DirectCast(aryGridData(14), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(3).Value() = clsCommon.convArbchar(DirectCast(aryGridData(15), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(4).Value() = clsCommon.convArbchar(DirectCast(aryGridData(16), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(5).Value() = clsCommon.convArbchar(DirectCast(aryGridData(17), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(6).Value() = clsCommon.convArbchar(DirectCast(aryGridData(18), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(7).Value() = clsCommon.convArbchar(DirectCast(aryGridData(19), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(8).Value() = clsCommon.convArbchar(DirectCast(aryGridData(20), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(9).Value() = clsCommon.convArbchar(DirectCast(aryGridData(21), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(10).Value() = clsCommon.convArbchar(DirectCast(aryGridData(22), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(11).Value() = clsCommon.convArbchar(DirectCast(aryGridData(23), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(12).Value() = clsCommon.convArbchar(DirectCast(aryGridData(24), List(Of String))(i))
                dgvEdit4.Rows(i).Cells(13).Value() = clsCommon.convArbchar(DirectCast(aryGridData(25), List(Of String))(i))
            Next

            ' Labels go into column 0 only after the loop above has created all four rows.
            dgvEdit4.Rows(0).Cells(0).Value() = "基準額"
            dgvEdit4.Rows(1).Cells(0).Value() = "1.5倍加算"
            dgvEdit4.Rows(2).Cells(0).Value() = "2.0倍加算"
            dgvEdit4.Rows(3).Cells(0).Value() = "2.5倍加算"

            '決定額データ格納
            Me.dgvEdit3.Rows.Add(clsCommon.convArbchar(CStr(CLng(aryGridData(26)))), clsCommon.convArbchar(CStr(CLng(aryGridData(27)))))
            ' The remarks at index 28 become the single row that updateDataRow later reads back
            ' into BIKOU. The line above puts indices 26 and 27, the changed amount and its
            ' difference, into dgvEdit3.
            Me.dgvEdit5.Rows.Add(CStr(aryGridData(28)))

        Catch ex As Exception
            '例外が発生した時の処理
            Throw ex

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データセットから認定番号または保護者番号の最初のデータを取得
    ''' </summary>
    ''' <param name="dstData">データセット</param>
    ''' <param name="dtGokeiInfo">決定額用データ</param>
    ''' <remarks></remarks>
    Private Function getRowData(ByRef dstData As DataSet, ByVal dtGokeiInfo As DataTable) As ArrayList

        'データセットから表示対象の一行を取得し、値を見て表示する

        Dim ReturnAry As New ArrayList
        ' dtAryTemp accumulates four running totals (base, 1.5x, 2.0x, 2.5x) across the twelve
        ' months. The same List object is placed at index 13.
        Dim dtAryTemp As New List(Of Long)
        Dim lngParseTemp As Long
        Dim LongTemp As Long

        Try
            ' The row at intBaseIndex selects the student. An index outside the table raises here
            ' and is rethrown through setDataGridView to the constructor.
            Dim strCertificationId As String = dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString

            ' drBase contains at least the row the ID was just read from, so drBase(0) is used
            ' below without a length check. drKasan, drKojinKoufu and drGokei are length-checked
            ' before use.
            Dim drBase() As DataRow = dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim drState() As DataRow = dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim drKasan() As DataRow = dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim drKojinKoufu() As DataRow = dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim drGokei() As DataRow = dtGokeiInfo.Select("CERTIFICATION_ID='" & strCertificationId & "'")

            '上段格納一
            '認定番号を格納
            ReturnAry.Add(strCertificationId)

            'ステータスを格納
            If clsCommon.CheckSetValue(drBase(0).Item("CERTIFICATE_STATUS").ToString) Then
                ' A set status is turned into display text through the code master under the
                ' status category. An unset status gives an empty cell.
                ReturnAry.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drBase(0).Item("CERTIFICATE_STATUS").ToString))
            Else
                ReturnAry.Add(String.Empty)
            End If

            'データセットから生徒氏名を取得してaryGridData(2)に格納する
            If clsCommon.CheckSetValue(drBase(0).Item("NAME")) Then
                ReturnAry.Add(drBase(0).Item("NAME").ToString)
            Else
                ReturnAry.Add("")
            End If

            '学校種・課程等を格納
            ReturnAry.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("COURSE").ToString))

            '単位制を格納
            If drBase(0).Item("CREDIT_FLAG").Equals("1") Then
                ' The test uses Object.Equals against the String "1", so it is true only when the
                ' stored value is that string. Any other value leaves the credit label empty.
                ReturnAry.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drBase(0).Item("CREDIT_FLAG").ToString))
            Else
                ReturnAry.Add(String.Empty)
            End If

            '上段格納二
            '登録開始年月を格納
            If clsCommon.CheckSetValue(drBase(0).Item("START_DT")) Then
                ' VB Format renders START_DT as the year, then 年, then the month without a leading
                ' zero, then 月. When START_DT is not set, Integer 0 is stored instead of a string.
                ReturnAry.Add(Format(drBase(0).Item("START_DT"), "yyyy年M月"))
            Else
                ReturnAry.Add(0)
            End If

            '授業料(月額)を格納
            If clsCommon.CheckSetValue(drBase(0).Item("FEES")) Then
                ' Each monthly amount is stored as a Long when set and as Integer 0 when not.
                ' setDataGridView passes all of them through CLng, so both forms display as
                ' numbers.
                ReturnAry.Add(CLng(drBase(0).Item("FEES")))
            Else
                ReturnAry.Add(0)
            End If

            '減免額(月額)を格納 
            If clsCommon.CheckSetValue(drBase(0).Item("REDUCE_AMOUNT")) Then
                ReturnAry.Add(CLng(drBase(0).Item("REDUCE_AMOUNT")))
            Else
                ReturnAry.Add(0)
            End If

            '基準額(月額)を格納
            If clsCommon.CheckSetValue(drBase(0).Item("PLAN_BASE_AMOUNT")) Then
                ReturnAry.Add(CLng(drBase(0).Item("PLAN_BASE_AMOUNT")))
            Else
                ReturnAry.Add(0)
            End If

            '加算額を格納
            If clsCommon.CheckSetValue(drBase(0).Item("PLAN_ADD_AMOUNT")) Then
                ReturnAry.Add(CLng(drBase(0).Item("PLAN_ADD_AMOUNT")))
            Else
                ReturnAry.Add(0)
            End If

            '支給額(月額)を格納
            If clsCommon.CheckSetValue(drBase(0).Item("PLAN_PAY_AMOUNT")) Then
                ReturnAry.Add(CLng(drBase(0).Item("PLAN_PAY_AMOUNT")))
            Else
                ReturnAry.Add(0)
            End If

            '単位数
            Dim intTanniCnt As Integer = 0
            ' Units are read only for students whose credit flag is "1". A value of 0 or an unset
            ' value leaves the cell empty, so 74 units shows "74" while 0 shows nothing.
            If drBase(0).Item("CREDIT_FLAG").Equals("1") Then
                If clsCommon.CheckSetValue(drBase(0).Item("CREDIT_REGISTER_UNITS")) Then
                    intTanniCnt = CInt(drBase(0).Item("CREDIT_REGISTER_UNITS"))
                End If
            End If
            If intTanniCnt > 0 Then
                ReturnAry.Add(intTanniCnt.ToString())
            Else
                ReturnAry.Add(String.Empty)
            End If


            '既交付決定額(個人)を格納
            Dim lngSumTemp As Long = 0
            ' drGokei comes from the table passed to the constructor. With no matching row, or an
            ' unset DECIDE_SUM, the already decided amount is 0.
            If drGokei.Length > 0 Then
                If clsCommon.CheckSetValue(drGokei(0).Item("DECIDE_SUM")) Then
                    lngSumTemp = CLng(drGokei(0).Item("DECIDE_SUM"))
                End If
            End If
            ReturnAry.Add(lngSumTemp)

            '決定額を格納
            dtAryTemp.Add(0)
            dtAryTemp.Add(0)
            dtAryTemp.Add(0)
            dtAryTemp.Add(0)

            ReturnAry.Add(dtAryTemp)

            '月別の金額を格納
            For i As Integer = 1 To 12
                ' Each month gets a fresh four-slot list with every slot Nothing. A slot keeps
                ' Nothing whenever its tier value is not accepted below.
                Dim liSubTemp As New List(Of String)

                liSubTemp.Add(Nothing)
                liSubTemp.Add(Nothing)
                liSubTemp.Add(Nothing)
                liSubTemp.Add(Nothing)
                ' The list is added before it is filled. Because it is a reference, the slots set
                ' later are visible through ReturnAry, which holds month i at index 13 + i.
                ReturnAry.Add(liSubTemp)

                If drKojinKoufu.Length > 0 Then

                    ' Reads the month's JUKYU_STATE_n column, with n equal to i. KASAN_KBN_n gives
                    ' the addition type, which stays empty when no T_JKSDAITYO_KASAN row matches.
                    Dim strJukyuStatus As String = CStr(drState(0).Item("JUKYU_STATE_" & i.ToString()))
                    Dim strKasanType As String = ""
                    If drKasan.Length > 0 Then
                        strKasanType = drKasan(0).Item("KASAN_KBN_" & CStr(i)).ToString()
                    End If
                    Dim strWork = ""

                    '基準額
                    strWork = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuStatus, drKojinKoufu(0).Item("BASE_" & i.ToString()).ToString, "", "")
                    If clsCommon.CheckSetValue(strWork) Then
                        ' CInt needs a numeric value within Int32 range, or it throws up to the
                        ' caller. For example, base values of 1000 in months 1 and 2, unset
                        ' elsewhere, give slot texts "1000" twice and a base total of 2000.
                        liSubTemp(0) = CInt(strWork).ToString
                        dtAryTemp(0) += CInt(strWork)
                    End If

                    '1.5倍加算
                    strWork = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuStatus, drKojinKoufu(0).Item("ADDA_" & i.ToString()).ToString, strKasanType, "3")
                    If clsCommon.CheckSetValue(strWork) Then
                        ' Same pattern for slot 1. For example, 1.5x values of 300 in four months
                        ' add 1200 to total element 1.
                        liSubTemp(1) = CInt(strWork).ToString
                        dtAryTemp(1) += CInt(strWork)
                    End If

                    '2.0倍加算
                    strWork = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuStatus, drKojinKoufu(0).Item("ADDB_" & i.ToString()).ToString, strKasanType, "4")
                    If clsCommon.CheckSetValue(strWork) Then
                        liSubTemp(2) = CInt(strWork).ToString
                        dtAryTemp(2) += CInt(strWork)
                    End If

                    '2.5倍加算
                    strWork = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuStatus, drKojinKoufu(0).Item("ADDC_" & i.ToString()).ToString, strKasanType, "5")
                    If clsCommon.CheckSetValue(strWork) Then
                        liSubTemp(3) = CInt(strWork).ToString
                        dtAryTemp(3) += CInt(strWork)
                    End If
                End If

            Next

            '決定額を再度格納
            ReturnAry(13) = dtAryTemp

            '変更交付金額
            LongTemp = 0
            ' The changed amount comes from DECIDE_SUM of T_KOJINKOUFUINFO, not from the monthly
            ' totals. A value Long.TryParse cannot read leaves it at 0.
            If drKojinKoufu.Length > 0 AndAlso clsCommon.CheckSetValue(drKojinKoufu(0).Item("DECIDE_SUM")) Then
                If Long.TryParse(CStr(drKojinKoufu(0).Item("DECIDE_SUM")), lngParseTemp) Then
                    LongTemp = lngParseTemp
                End If
            End If
            ' Stored at index 26. Index 27 is this amount minus the already decided sum, e.g.
            ' 120000 − 100000 = 20000, and negative when the changed amount is smaller.
            ReturnAry.Add(LongTemp)

            '差額
            ReturnAry.Add(LongTemp - lngSumTemp)

            '備考
            ReturnAry.Add(String.Empty)
            ' Index 28 starts empty and is replaced only when BIKOU is set. A missing row or a
            ' blank remark therefore shows an empty cell.
            If drKojinKoufu.Length > 0 Then
                If clsCommon.CheckSetValue(drKojinKoufu(0).Item("BIKOU").ToString()) Then
                    ReturnAry(28) = drKojinKoufu(0).Item("BIKOU").ToString()
                End If
            End If

            ' Every branch above adds exactly one entry and the month loop adds twelve, so the
            ' list always has 29 entries, matching setDataGridView's indices.
            Return ReturnAry

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "データ更新処理"

    ''' <summary>
    ''' データセットに更新を加える処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDataRow()

        '現在データグリッドビューに表示されているデータをデータセットに反映する

        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始")

            ' Writes only the remarks cell back to the DataSet; every other value on screen is
            ' display only.
            Dim intTargetIndex As Integer
            ' Uses the same intBaseIndex as the grids. Back and Next call this before moving the
            ' index, so the remarks go to the student whose data is on screen.
            Dim strCerId As String = g_dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString

            '該当データが無ければデータ作成
            If g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'").Length = 0 Then
                ' A row is created only when T_KOJINKOUFUINFO has no row for this student.
                initMakeInfo(strCerId)
            End If

            'データ取得
            intTargetIndex = getInfoIndex(g_dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString)

            '備考
            g_dstData.Tables("T_KOJINKOUFUINFO").Rows(intTargetIndex).Item("BIKOU") = dgvEdit5.Rows(0).Cells(0).Value

        Catch ex As Exception
            '例外が発生した時の処理
            Throw ex

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 詳細個人交付情報作成処理（初期作成）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initMakeInfo(ByVal strCerId As String)

        ' Fills the key and school columns from clsDefine, with APPLY_TIMES 1 and DELETE_FLG 0.
        ' All other columns keep their column defaults.
        Try

            ' The new row is added at the end of the table.
            Dim drNew As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add()

            With drNew
                .Item("CERTIFICATION_ID") = strCerId               '認定ID
                .Item("TARGET_YEAR") = clsDefine._intShoriNendo          '対象年度
                .Item("APPLY_TIMES") = 1                           '申請回数
                .Item("SCHOOL_SYU") = clsDefine._strSchoolShu            '学校種
                .Item("SCHOOL_ID") = clsDefine._strSchoolCode            '課程コード
                .Item("COURSE") = clsDefine._strSchoolCource             '課程名
                .Item("DELETE_FLG") = 0                          '削除フラグ
            End With

            ' DataSet.AcceptChanges commits every table, so this new row and any other pending
            ' change in g_dstData become Unchanged. The BIKOU assignment that follows then marks
            ' this row Modified.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' 認定番号から表示基準となる行の位置を取得する処理
    ''' </summary>
    ''' <returns>intBaseの取得位置</returns>
    ''' <remarks></remarks>
    Private Function getBaseIndex(ByVal strCerId As String) As Integer

        ' Starting at 0 means an unmatched ID yields the first row rather than -1.
        Dim TempInt As Integer = 0

        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getBaseIndex：開始")

            For i As Integer = 0 To g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1
                ' Object.Equals against a String matches only a stored String with the same text.
                ' The first match wins, so a duplicate ID later in the table is never chosen.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows(i).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    TempInt = i
                    Exit For
                End If
            Next

        Catch ex As Exception
            '例外が発生した時の処理
            Throw ex

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getBaseIndex：終了")
        End Try

        Return TempInt
    End Function

    ''' <summary>
    ''' 詳細個人交付情報データ取得処理
    ''' </summary>
    ''' <returns>詳細個人交付情報の取得位置</returns>
    ''' <remarks></remarks>
    Private Function getInfoIndex(ByVal strCerId As String) As Integer

        ' Same fallback as getBaseIndex: when nothing matches, 0 is returned, and row 0 is the row
        ' updateDataRow writes to.
        Dim TempInt As Integer = 0

        Try
            '処理開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getInfoIndex：開始")

            For i As Integer = 0 To g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count - 1
                ' First match wins here too, so only the earliest row with this ID ever receives
                ' the remarks.
                If g_dstData.Tables("T_KOJINKOUFUINFO").Rows(i).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    TempInt = i
                    Exit For
                End If
            Next

        Catch ex As Exception
            '例外が発生した時の処理
            Throw ex

        Finally
            '処理終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getInfoIndex：終了")
        End Try

        Return TempInt
    End Function

#End Region

End Class
