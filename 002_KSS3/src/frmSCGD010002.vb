''' <summary>
''' Shows one student's record at a time from a DataSet that the caller passes in, and lets the user
''' edit only a remark, which is written back into T_KOJINKOUFUINFO of that same DataSet. getRowData
''' collects the values for the T_JKSDAITYO_BASE row at intBaseIndex from four tables into a 27-slot
''' ArrayList. setDataGridView clears the five grids and refills them from that list in fixed index
''' order. The three decide buttons each call updateDataRow first and then move the index back, move
''' it forward, or close the form. The close button leaves without writing the visible remark back.
''' If the student has no info row yet, updateDataRow adds one through initMakeInfo before it stores
''' the remark.
''' </summary>
Public Class frmSCGD010002

#Region "宣言"
    Const FRM_ID As String = "frmSCGD010002"                '画面ID
    Const FRM_NAME As String = "詳細情報確認・備考入力"    '画面名

    'コードマスターカテゴリー
    Const C_CATEGORY_COURSE As String = "課程"
    Const C_CATEGORY_STATUS As String = "ステータス"
    ''' <summary>
    ''' Category passed to clsCommon.ConvCodeMaster, and only when CREDIT_FLAG equals "1".
    ''' </summary>
    Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"     'T_JKSDAITYO_BASE

    ''' <summary>
    ''' Set to the caller's DataSet in the constructor, so remarks written by updateDataRow land in
    ''' the caller's tables and not in a copy.
    ''' </summary>
    Private dtSet As New DataSet    '集約データセット
    ''' <summary>
    ''' Position of the record on screen within T_JKSDAITYO_BASE. getRowData and updateDataRow both
    ''' read it, so it must only change after the current remark has been saved.
    ''' </summary>
    Private intBaseIndex As Integer = 0 '事由書基本情報DataTableのインデックス
    Private strSchoolFile As String = _
        clsDefine._strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)     'データベースファイル

#End Region
 
#Region "Newイベント"
    ''' <summary>
    ''' Newイベント
    ''' </summary>
    ''' <param name="dstUser">データセット</param>
    ''' <param name="strCerId">表示する認定ID</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef dstUser As DataSet, strCerId As String)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "New：開始", Nothing)
            InitializeComponent()   'デザイナ初期化処理
            ' dtSet must be assigned before getBaseIndex runs, because getBaseIndex scans dtSet
            ' for the requested ID. The grids must be initialised before setDataGridView fills
            ' them.
            dtSet = dstUser         'データセットの設定
            intBaseIndex = getBaseIndex(strCerId)
            subInit()               '画面初期化処理
            setDataGridView()       '情報設定処理
            Me.ActiveControl = btnDecideBack
        Catch ex As Exception
            ' An exception raised here is reported through clsCommon.subException, and
            ' construction then ends without rethrowing, so the form can still be shown with
            ' partly filled grids.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "New：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "イベントプロシージャ"

#Region "反映して戻るボタン押下処理"
    ''' <summary>
    ''' 「反映して戻る」ボタンクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideBack.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideBack_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)      '外部操作による強制描画
            ' Exit Sub inside the Try still runs the Finally block, so the cursor is restored even
            ' when the check stops the save.
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then    'テキストフォーマット文字の置換
                Exit Sub
            End If

            ' The remark is saved for the current index before the index changes. Moving first
            ' would write the remark onto the neighbouring student.
            updateDataRow()

            ' At index 0 the remark is saved but the view stays put. For example, from index 2 one
            ' press shows index 1, and a further press shows index 0, where it stops.
            If intBaseIndex > 0 Then                'インデックスの変更処理
                intBaseIndex = intBaseIndex - 1     'インデックスをマイナス
                setDataGridView()                   '再描画処理呼出
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)      'カーソル制御処理(画面)(2:カーソルを戻す)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映して次へボタン押下処理"
    ''' <summary>
    ''' 「反映して次へ」ボタンクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDecideNext_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideNext.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideNext_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)      '外部操作による強制描画
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then    'テキストフォーマット文字の置換
                Exit Sub
            End If

            updateDataRow()

            ' Moves forward only while a later row exists. With 3 base rows, index 2 is the last:
            ' the remark is saved and nothing is redrawn.
            If intBaseIndex < dtSet.Tables("T_JKSDAITYO_BASE").Rows.Count - 1 Then
                intBaseIndex = intBaseIndex + 1
                setDataGridView()                   '再描画処理呼出
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)      'カーソル制御処理(画面)(2:カーソルを戻す)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映ボタン押下処理"
    ''' <summary>
    ''' 「反映」ボタンクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideEnd_Click：開始", Nothing)
            clsCommon.subScreenProgress(Me, 1)      '外部操作による強制描画
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then    'テキストフォーマット文字の置換
                Exit Sub
            End If

            ' Unlike Back and Next, this path saves and then closes the form without redrawing.
            updateDataRow()
            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)      'カーソル制御処理(画面)(2:カーソルを戻す)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "閉じるボタン押下処理"
    ''' <summary>
    ''' 「閉じる」ボタンクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnClose_Click：開始", Nothing)
            '画面を閉じる
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' Closes without calling updateDataRow, so the remark shown for the current
                ' student is not written back. Remarks already saved by the decide buttons stay in
                ' dtSet. The default button is Cancel, so pressing Enter on the prompt keeps the
                ' form open.
                Me.Close()  'フォームクローズ
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "cellEnter処理"
    ''' <summary>
    ''' cellEnter処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit5.CellEnter

        ' Wired only to dgvEdit5, the remark grid. BeginEdit(True) puts the cell into edit mode
        ' with its text selected, so typing replaces the remark.
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Try
            'セルを編集モードにする
            dgv.BeginEdit(True)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub
#End Region

#End Region

#Region "画面内処理"
#Region "subInit"
    ''' <summary>
    ''' 画面初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "subInit：開始", Nothing)

            ' The shared initialisation runs first, so the grid and column settings below are not
            ' overwritten by it.
            Call clsCommon.sysInitialize(Me)           'トレースログ開始、コントロールを初期状態に設定

            Me.Text = FRM_NAME
            Call clsCommon.getSystemIcon(Me)              'システムアイコン取得処理呼出し

            '画面サイズの設定
            Me.MaximizeBox = False
            Me.FormBorderStyle = FormBorderStyle.FixedSingle

            'DataGridViewの見た目の設定
            Call clsCommon.dgvInitialize(Me.dgvEdit1, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit2, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit4, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit3, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit5, 2)

            ' Columns 0 to 12 of the monthly grid are typed as Long, while setDataGridView fills
            ' them with text from convArbchar and with row labels.
            With Me.dgvEdit4
                .Columns(0).ValueType = GetType(Long)
                .Columns(1).ValueType = GetType(Long)
                .Columns(2).ValueType = GetType(Long)
                .Columns(3).ValueType = GetType(Long)
                .Columns(4).ValueType = GetType(Long)
                .Columns(5).ValueType = GetType(Long)
                .Columns(6).ValueType = GetType(Long)
                .Columns(7).ValueType = GetType(Long)
                .Columns(8).ValueType = GetType(Long)
                .Columns(9).ValueType = GetType(Long)
                .Columns(10).ValueType = GetType(Long)
                .Columns(11).ValueType = GetType(Long)
                .Columns(12).ValueType = GetType(Long)
            End With

            '読み取り専用にする
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 0, True)
            ' Display columns are locked one by one. dgvEdit5 is never made read-only, so the
            ' remark is the only value the user can edit.
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 1, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 2, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 3, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 4, True)

            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 0, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 1, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 2, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 3, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 4, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 5, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 6, True)

            clsCommon.dgvReadOnlyColumn(Me.dgvEdit4, 0, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit4, 1, True)

            clsCommon.dgvReadOnlyColumn(Me.dgvEdit3, 0, True)
            clsCommon.dgvReadOnlyColumn(Me.dgvEdit3, 1, True)
            ' Setting ReadOnly on the whole grid locks every column of dgvEdit4, including those
            ' not locked individually above.
            Me.dgvEdit4.ReadOnly = True
     
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "subInit：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "setGridDataView"
    ''' <summary>
    ''' 表示するデータのセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "setGridDataView：開始", Nothing)

            ' Slot layout of rowData: 0 ID, 1 status, 2 name, 3 course, 4 credit flag, 5 start
            ' month, 6–10 amounts, 11 units, 12 four annual totals, 13–24 one four-value list per
            ' month, 25 grant total, 26 remark.
            Dim rowData As ArrayList = getRowData(dtSet)

            ' Every grid is cleared before filling, so moving between students replaces rows
            ' instead of adding to them.
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit5.Rows.Clear()

            '認定番号・学校種・課程・生徒氏名・単位制フラグの設定
            dgvEdit1.Rows.Add(CStr(rowData(0)), CStr(rowData(1)), CStr(rowData(2)), CStr(rowData(3)), CStr(rowData(4)))

            '登録開始年月、授業料・・・の設定
            dgvEdit2.Rows.Add(CStr(rowData(5)), clsCommon.convArbchar(CLng(rowData(6)).ToString), clsCommon.convArbchar(CLng(rowData(7)).ToString), clsCommon.convArbchar(CLng(rowData(8)).ToString), clsCommon.convArbchar(CLng(rowData(9)).ToString), clsCommon.convArbchar(CLng(rowData(10)).ToString), CStr(rowData(11)))

            ' Builds four rows, one per amount row. i selects the same position in the annual list
            ' and in each month's list.
            For i As Integer = 0 To 3
                '年間から3月・1.5倍・2.0倍・2.5倍で行追加
                dgvEdit4.Rows.Add()
                ' Annual totals come from slot 12. For example, a base amount of 9900 in each of
                ' 12 months appears here as 118800 in row 0.
                dgvEdit4.Rows(i).Cells(1).Value = clsCommon.convArbchar((CType(rowData(12), List(Of Long))(i)).ToString)     '年間
                dgvEdit4.Rows(i).Cells(2).Value = clsCommon.convArbchar(CType(rowData(13), List(Of String))(i))       '4月
                dgvEdit4.Rows(i).Cells(3).Value = clsCommon.convArbchar(CType(rowData(14), List(Of String))(i))       '5月
                dgvEdit4.Rows(i).Cells(4).Value = clsCommon.convArbchar(CType(rowData(15), List(Of String))(i))       '6月
                dgvEdit4.Rows(i).Cells(5).Value = clsCommon.convArbchar(CType(rowData(16), List(Of String))(i))       '7月
                dgvEdit4.Rows(i).Cells(6).Value = clsCommon.convArbchar(CType(rowData(17), List(Of String))(i))       '8月
                dgvEdit4.Rows(i).Cells(7).Value = clsCommon.convArbchar(CType(rowData(18), List(Of String))(i))       '9月
                dgvEdit4.Rows(i).Cells(8).Value = clsCommon.convArbchar(CType(rowData(19), List(Of String))(i))       '10月
                dgvEdit4.Rows(i).Cells(9).Value = clsCommon.convArbchar(CType(rowData(20), List(Of String))(i))       '11月
                dgvEdit4.Rows(i).Cells(10).Value = clsCommon.convArbchar(CType(rowData(21), List(Of String))(i))      '12月
                dgvEdit4.Rows(i).Cells(11).Value = clsCommon.convArbchar(CType(rowData(22), List(Of String))(i))      '1月
                dgvEdit4.Rows(i).Cells(12).Value = clsCommon.convArbchar(CType(rowData(23), List(Of String))(i))      '2月
                dgvEdit4.Rows(i).Cells(13).Value = clsCommon.convArbchar(CType(rowData(24), List(Of String))(i))      '3月
            Next

            '「区分」の列の値を「基準額」、「1.5倍加算」、「2.0倍加算」,「2.5倍加算」へと直接変更
            dgvEdit4.Rows(0).Cells(0).Value = "基準額"
            ' The labels are written after the loop, so column 0 holds these fixed texts and not
            ' any data.
            dgvEdit4.Rows(1).Cells(0).Value = "1.5倍加算"
            dgvEdit4.Rows(2).Cells(0).Value = "2.0倍加算"
            dgvEdit4.Rows(3).Cells(0).Value = "2.5倍加算"

            '交付金額合計(年間)
            dgvEdit3.Rows.Add(clsCommon.convArbchar(CStr(CLng(rowData(25)))), clsCommon.convArbchar(CStr(CLng(rowData(25)))))
            ' The remark goes into row 0, cell 0, which is the exact cell updateDataRow reads
            ' back.
            dgvEdit5.Rows.Add(CStr(rowData(26)))


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "setGridDataView：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "getGridDataArray"
    ''' <summary>
    ''' Gridに出力する1行分のデータを作成し返す
    ''' </summary>
    ''' <param name="dstData">集約データセット</param>
    ''' <returns>Gridに出力する1件分のデータ</returns>
    ''' <remarks></remarks>
    Private Function getRowData(ByRef dstData As DataSet) As ArrayList

        ' Filled strictly in slot order by Add. setDataGridView reads the slots by position, so
        ' inserting or reordering Adds shifts every later slot.
        Dim rowData As New ArrayList            'データ行格納用
        ' Four running totals, one for each amount row, summed over the months.
        Dim arrTygkingk As New List(Of Long)    '対象月金額

        Try

            'キー情報の取得
            Dim strCerId As String                  '認定ID
            ' The ID comes from the row at intBaseIndex, so the four lookups below all refer to
            ' the record currently on screen.
            strCerId = dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString

            '事由書情報を取得
            Dim strFilter As String = "CERTIFICATION_ID='" & strCerId.Replace("'", "''") & "'"
            ' The single quote is doubled for the Select filter. For example, an ID A'1 becomes
            ' CERTIFICATION_ID='A''1'.
            Dim arrBase As DataRow() = dstData.Tables("T_JKSDAITYO_BASE").Select(strFilter)
            Dim arrState As DataRow() = dstData.Tables("T_JKSDAITYO_STATE").Select(strFilter)
            Dim arrKasan As DataRow() = dstData.Tables("T_JKSDAITYO_KASAN").Select(strFilter)
            ' If this is empty, every month stays blank, the annual totals stay 0, the grant total
            ' is 0 and the remark is empty.
            Dim arrStateInfo As DataRow() = dstData.Tables("T_KOJINKOUFUINFO").Select(strFilter)
 
            '行データ設定
            rowData.Add(strCerId)                                               '認定ID
            ' The status code is translated through the code master only when CheckSetValue
            ' accepts it; otherwise the slot is empty.
            If clsCommon.CheckSetValue(arrBase(0).Item("CERTIFICATE_STATUS").ToString) Then
                rowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, arrBase(0).Item("CERTIFICATE_STATUS").ToString)) '認定状況
            Else
                rowData.Add(String.Empty)                                       '認定状況
            End If
            If clsCommon.CheckSetValue(arrBase(0).Item("NAME")) Then
                rowData.Add(arrBase(0).Item("NAME").ToString)                   '生徒氏名
            Else
                rowData.Add("")                                                 '生徒氏名
            End If

            ' Course is read from the base row by index rather than from arrBase, but both are the
            ' same record because the ID came from that row.
            rowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dstData.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("COURSE").ToString))  '課程
            ' Object.Equals compares the stored value with the string "1", so the flag is shown
            ' only when the column holds exactly that string.
            If arrBase(0).Item("CREDIT_FLAG").Equals("1") Then
                rowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, arrBase(0).Item("CREDIT_FLAG").ToString))        '単位制フラグ
            Else
                rowData.Add(String.Empty)                                       '単位制フラグ
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("START_DT")) Then

                ' Shown as the year followed by 年, then the month without a leading zero followed
                ' by 月.
                rowData.Add(Format(arrBase(0).Item("START_DT"), "yyyy年M月"))   '登録開始年月
            Else
                ' A missing start date stores 0, which setDataGridView converts with CStr and
                ' shows as "0".
                rowData.Add(0)                                                  '登録開始年月
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("FEES")) Then
                rowData.Add(CLng(arrBase(0).Item("FEES")))                      '授業料
            Else
                rowData.Add(0)                                                  '授業料
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("REDUCE_AMOUNT")) Then
                rowData.Add(CInt(arrBase(0).Item("REDUCE_AMOUNT")))             '減免額
            Else
                rowData.Add(0)                                                  '減免額
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("PLAN_BASE_AMOUNT")) Then
                rowData.Add(CLng(arrBase(0).Item("PLAN_BASE_AMOUNT")))          '計画基準額
            Else
                rowData.Add(0)                                                  '計画基準額
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("PLAN_ADD_AMOUNT")) Then
                rowData.Add(CLng(arrBase(0).Item("PLAN_ADD_AMOUNT")))           '計画加算額
            Else
                rowData.Add(0)                                                  '計画加算額
            End If

            If clsCommon.CheckSetValue(arrBase(0).Item("PLAN_PAY_AMOUNT")) Then
                rowData.Add(CLng(arrBase(0).Item("PLAN_PAY_AMOUNT")))           '計画支給金額
            Else
                rowData.Add(0)                                                  '計画支給金額
            End If

            '単位制フラグが「ON」の場合のみ単位数を表示
            Dim intUnit As Integer = 0
            ' Units are taken only when the credit flag is "1" and the unit value passes
            ' CheckSetValue.
            If arrBase(0).Item("CREDIT_FLAG").Equals("1") AndAlso clsCommon.CheckSetValue(arrBase(0).Item("CREDIT_REGISTER_UNITS")) Then
                intUnit = CInt(arrBase(0).Item("CREDIT_REGISTER_UNITS"))
            End If

            ' A unit count of 0 or less is shown as blank rather than as a number.
            If intUnit > 0 Then
                rowData.Add(intUnit.ToString)                                    '単位数
            Else
                rowData.Add(String.Empty)                                        '単位数
            End If

            '年間(4行分)
            arrTygkingk.Add(0)
            arrTygkingk.Add(0)
            arrTygkingk.Add(0)
            arrTygkingk.Add(0)
            ' The list is stored by reference, so the += updates made in the month loop are
            ' visible through rowData(12).
            rowData.Add(arrTygkingk)

            '4月から3月
            For j As Integer = 1 To 12
                ' Four empty slots are added before the list goes into rowData. Because the list
                ' is stored by reference, filling it afterwards is still seen at its slot, 12 + j.
                Dim strRowData As New List(Of String)
                strRowData.Add(Nothing)
                strRowData.Add(Nothing)
                strRowData.Add(Nothing)
                strRowData.Add(Nothing)
                rowData.Add(strRowData)

                ' Months are filled only when an info row exists. Reading arrState(0) then
                ' requires a T_JKSDAITYO_STATE row for the same ID.
                If arrStateInfo.Length > 0 Then
                    ' Column suffixes 1 to 12 map to the display months April to March: j = 1 goes
                    ' to slot 13, which is the 4月 column.
                    Dim strState As String = CStr(arrState(0).Item("JUKYU_STATE_" & j.ToString))  '受給状態
                    Dim strKasan As String = ""
                    ' Without an addition row the addition code stays "" for every month.
                    If arrKasan.Length > 0 Then
                        strKasan = arrKasan(0).Item("KASAN_KBN_" & CStr(j)).ToString        '加算区分
                    End If
                    Dim strKingk As String = ""

                    ' The base row passes empty strings as the addition arguments. The three
                    ' addition rows below pass the month's addition code together with "3", "4" or
                    ' "5".
                    strKingk = clsCommon.ConvNullToZeroByJukyuStatus(strState, arrStateInfo(0).Item("BASE_" & j.ToString).ToString, "", "")
                    If clsCommon.CheckSetValue(strKingk) Then
                        ' Only values that pass CheckSetValue are shown and added. For example,
                        ' "9900" in twelve months leaves 118800 in arrTygkingk(0).
                        strRowData(0) = CInt(strKingk).ToString
                        arrTygkingk(0) += CInt(strKingk)
                    End If

                    strKingk = clsCommon.ConvNullToZeroByJukyuStatus(strState, arrStateInfo(0).Item("ADDA_" & j.ToString).ToString, strKasan, "3")
                    If clsCommon.CheckSetValue(strKingk) Then
                        strRowData(1) = CInt(strKingk).ToString
                        arrTygkingk(1) += CInt(strKingk)
                    End If

                    strKingk = clsCommon.ConvNullToZeroByJukyuStatus(strState, arrStateInfo(0).Item("ADDB_" & j.ToString).ToString, strKasan, "4")
                    If clsCommon.CheckSetValue(strKingk) Then
                        strRowData(2) = CInt(strKingk).ToString
                        arrTygkingk(2) += CInt(strKingk)
                    End If

                    strKingk = clsCommon.ConvNullToZeroByJukyuStatus(strState, arrStateInfo(0).Item("ADDC_" & j.ToString).ToString, strKasan, "5")
                    If clsCommon.CheckSetValue(strKingk) Then
                        strRowData(3) = CInt(strKingk).ToString
                        arrTygkingk(3) += CInt(strKingk)
                    End If
                End If
            Next
            rowData(12) = arrTygkingk
            '交付金額合計
            Dim lngKbnTotal As Long = 0
            Dim lngDecideSum As Long
            ' All three conditions must hold: a row exists, the value is set, and it parses as
            ' Long. For example, "118800" gives 118800, while "abc" leaves the total at 0.
            If arrStateInfo.Length > 0 AndAlso clsCommon.CheckSetValue(arrStateInfo(0).Item("DECIDE_SUM")) AndAlso Long.TryParse(CStr(arrStateInfo(0).Item("DECIDE_SUM")), lngDecideSum) Then
                lngKbnTotal = lngDecideSum
            End If
            rowData.Add(lngKbnTotal) '交付金額累計

            rowData.Add(String.Empty) '備考
            If arrStateInfo.Length > 0 Then
                If clsCommon.CheckSetValue(arrStateInfo(0).Item("BIKOU")) Then
                    ' Replaces the empty placeholder at slot 26 added just above.
                    rowData(26) = arrStateInfo(0).Item("BIKOU").ToString
                End If
            End If

            Return rowData  'データ行格納用
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "updateDataRow"
    ''' <summary>
    ''' データの更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDataRow()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "updateDataRow：開始", Nothing)

            Dim intInfoIndex As Integer                         'T_KOJINKOUFUINFOインデックス

            '入力結果をDataTableに反映
            Dim strCerIdInfo As String = dtSet.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString
            ' A new info row is created only when T_KOJINKOUFUINFO holds no row for this student.
            If dtSet.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerIdInfo & "'").Length = 0 Then
                '個人交付情報新規作成
                initMakeInfo(strCerIdInfo)
            End If
            ' Looked up after the possible insert, so a newly created info row is found. If no row
            ' matches, getInfoIndex falls back to 0.
            intInfoIndex = getInfoIndex(dtSet.Tables("T_JKSDAITYO_BASE").Rows(intBaseIndex).Item("CERTIFICATION_ID").ToString)
            ' Copies the grid cell into BIKOU of the caller's DataSet. This is the only value this
            ' form writes back.
            dtSet.Tables("T_KOJINKOUFUINFO").Rows(intInfoIndex).Item("BIKOU") = dgvEdit5.Rows(0).Cells(0).Value
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "updateDataRow：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "個人交付情報作成"
    ''' <summary>
    ''' 個人交付情報作成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <remarks></remarks>
    Private Sub initMakeInfo(strCerId As String)
        Try
            'T_KOJINKOUFUテーブル
            dtSet.Tables("T_KOJINKOUFUINFO").Rows.Add()
            ' The last row is the row just added.
            With dtSet.Tables("T_KOJINKOUFUINFO").Rows(dtSet.Tables("T_KOJINKOUFUINFO").Rows.Count - 1)
                ' The new row gets the current student's ID and the school and year values from
                ' clsDefine. Columns not set here keep their DataTable defaults.
                .Item("CERTIFICATION_ID") = strCerId
                .Item("TARGET_YEAR") = clsDefine._intShoriNendo
                ' A new info row always starts with APPLY_TIMES 1 and DELETE_FLG 0.
                .Item("APPLY_TIMES") = 1
                .Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                .Item("SCHOOL_ID") = clsDefine._strSchoolCode
                .Item("COURSE") = clsDefine._strSchoolCource
                .Item("DELETE_FLG") = 0
            End With
            ' AcceptChanges commits pending changes in every table of the shared DataSet, so all
            ' rows, including the one just added, then report the Unchanged state.
            dtSet.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "getBaseIndex"
    ''' <summary>
    ''' Returns the position of the first base row whose CERTIFICATION_ID equals the given ID.
    ''' </summary>
    Private Function getBaseIndex(strCerId As String) As Integer
        '事由書基本情報DataTableのインデックスを返す
        Dim intIndex As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "getBaseIndex：開始", Nothing)

            For i As Integer = 0 To dtSet.Tables("T_JKSDAITYO_BASE").Rows.Count - 1
                If dtSet.Tables("T_JKSDAITYO_BASE").Rows(i).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    intIndex = i
                    ' GoTo leaves the Try block on the first match, and the Finally block still
                    ' writes the end log.
                    GoTo EndRtn
                End If
            Next
            
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "getBaseIndex：終了", Nothing)
        End Try
EndRtn:
        ' If no row matches, or the table is empty, the result stays 0 and the form opens on the
        ' first student.
        getBaseIndex = intIndex
    End Function
#End Region

#Region "getInfoIndex"
    ''' <summary>
    ''' Returns the position of the first info row whose CERTIFICATION_ID equals the given ID,
    ''' comparing with Object.Equals.
    ''' </summary>
    Private Function getInfoIndex(strCerId As String) As Integer
        '個人交付情報DataTableのインデックスを返す
        Dim intIndex As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "getInfoIndex：開始", Nothing)

            For i As Integer = 0 To dtSet.Tables("T_KOJINKOUFUINFO").Rows.Count - 1
                If dtSet.Tables("T_KOJINKOUFUINFO").Rows(i).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    intIndex = i
                    GoTo EndRtn
                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "getInfoIndex：終了", Nothing)
        End Try
EndRtn:
        ' If there is no match the result is 0, so callers must make sure the row exists first, as
        ' updateDataRow does through initMakeInfo.
        getInfoIndex = intIndex
    End Function
#End Region
#End Region

End Class
