''' <summary>
''' Shows one certificate at a time from a shared DataSet, lets the user edit a single remark, and
''' writes that remark back into the personal grant-info table before moving to another certificate.
''' The constructor stores the caller's three DataSets, finds the starting row by certification ID,
''' and loads limit-master rows. It then calls SubInit to set up the five grids and setDataGridView
''' to fill them from the positional ArrayList built by getRowData. The back, next and apply buttons
''' each run the tab check and then UpdateDataRow, which creates a personal-info row through
''' InitMakeInfo when none exists and finds it with getInfoIndex; back and next then shift
''' intBaseIndex and redraw. intBaseIndex is the shared cursor that every load and save reads, so it
''' must always point at the certificate on screen.
''' </summary>
Public Class frmSCPR010002

#Region "定数定義"
    ''' <summary>
    ''' FRM_ID tags every trace log line and is the key used to look up MSG_001 in btnClose_Click.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCPR010002"               '画面名
    Private Const FRM_NAME As String = "詳細情報確認・備考入力"         '画面名
    ''' <summary>
    ''' These three category keys are passed to clsCommon.ConvCodeMaster in getRowData to turn
    ''' stored course, status and credit-flag codes into display text.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_STATUS As String = "ステータス"          '認定書ステータス  
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"     '認定書単位制フラグ

#End Region

    '一覧表示用データセット
    Private g_dstData As New DataSet
    '業者決定データ
    Private g_dstDecide As New DataSet
    '現在位置Index
    Private intBaseIndex As New Integer
    '上限額マスタ抽出データ
    Private drGendoMaster() As DataRow

    '授業料支給停止実績データセット格納
    Private g_dstTeishiInfo As New DataSet

#Region "sub Form_Initialize"
    ''' <summary>
    ''' フォームの初期設定を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef p_dstData As DataSet, ByRef p_dstDecide As DataSet, ByRef p_dstTeishiInfo As DataSet, ByVal strCerId As String)
        ' Any exception during setup is caught here and handed to clsCommon.subException with this
        ' form, instead of leaving the constructor.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始", Nothing)

            'フォーム初期化
            InitializeComponent()

            '中断等データテーブル格納
            Me.g_dstData = p_dstData
            ' The DataSets are kept as references, not copies, so remarks written by UpdateDataRow
            ' land in the caller's p_dstData.
            Me.g_dstDecide = p_dstDecide
            Me.g_dstTeishiInfo = p_dstTeishiInfo

            'セル位置初期化
            Me.intBaseIndex = Me.getBaseIndex(strCerId)

            '上限額マスタから該当（学校種、課程）の情報取得
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            'コントロール初期化処理
            Call Me.SubInit()

            '初期データセット
            Call Me.setDataGridView()

            'フォーカス設定
            Me.ActiveControl = Me.btnDecideBack

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映して戻るボタン押下処理"
    ''' <summary>
    ''' 反映して戻るボタン押下処理（Button -> btnDecideBack.Click）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始", Nothing)

            ' subScreenProgress is called with 1 here and with 2 in Finally, so the second call
            ' runs on every exit path, including the early Exit Sub after the tab check.
            clsCommon.subScreenProgress(Me, 1)

            'ローカルテキストボックスコントロールの改行コード（vbTab）が含まれる検索
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                ' If a text control contains a tab character, the click stops here, before
                ' anything is saved or the index moves.
                Exit Sub
            End If

            'データセット更新
            Me.UpdateDataRow()

            '前のセルへ
            If Me.intBaseIndex > 0 Then
                ' The remark is saved first because UpdateDataRow reads intBaseIndex; moving first
                ' would write the text into the previous certificate. At index 0 the save still
                ' happens but the view stays put.
                Me.intBaseIndex = Me.intBaseIndex - 1
                '再表示
                Try
                    Call Me.setDataGridView()
                Catch
                    ' If redrawing fails, the index is restored to the certificate just saved and
                    ' the exception goes to the outer handler. For example, a move from 3 to 2
                    ' that fails leaves the index at 3.
                    Me.intBaseIndex = Me.intBaseIndex + 1
                    Throw
                End Try
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "反映して次へボタン押下処理"
    ''' <summary>
    ''' 反映して次へボタン押下処理（Button -> btnDecideNext.Click）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideNext.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始", Nothing)

            clsCommon.subScreenProgress(Me, 1)

            'ローカルテキストボックスコントロールの改行コード（vbTab）が含まれる検索
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            'データセット更新
            Me.UpdateDataRow()

            '次のセルへ
            If Me.intBaseIndex < (Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1) Then
                ' The upper bound is Rows.Count - 1. With 5 base rows, index 4 is the last, so a
                ' click there saves without moving.
                Me.intBaseIndex = Me.intBaseIndex + 1
                '再表示
                Try
                    Call Me.setDataGridView()
                Catch
                    ' Restores the index on a failed redraw, mirroring the back button.
                    Me.intBaseIndex = Me.intBaseIndex - 1
                    Throw
                End Try
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映ボタン押下処理"
    ''' <summary>
    ''' 反映ボタン押下処理（Button -> btnDecideEnd.Click）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始", Nothing)

            clsCommon.subScreenProgress(Me, 1)

            'ローカルテキストボックスコントロールの改行コード（vbTab）が含まれる検索
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            'データセット更新
            Me.UpdateDataRow()
            '画面を閉じる（無効のままのフォームは閉じない環境があるため先に戻す）
            clsCommon.subScreenProgress(Me, 2)
            ' The form closes only after UpdateDataRow succeeds; if the save throws, the form
            ' stays open. On success, subScreenProgress(Me, 2) runs here and again in Finally.
            Me.Close()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "閉じるボタン押下処理"
    ''' <summary>
    ''' 閉じるボタン押下処理（Button -> btnClose.Click）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            ' Closes without calling UpdateDataRow, so text typed for the current certificate is
            ' not written to the DataSet; rows saved earlier by back or next stay saved. Cancel is
            ' the default button, so pressing Enter keeps the form open.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "セル入力開始イベント"
    ''' <summary>
    '''セル入力開始
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub dgvEdit_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles _
    dgvEdit5.CellEnter

        Dim dgv As System.Windows.Forms.DataGridView = CType(sender, System.Windows.Forms.DataGridView)

        Try

            ' Entering any cell of the remark grid starts editing at once with its contents
            ' selected, so the user can type without a double-click.
            dgv.BeginEdit(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub
#End Region

#Region "sub SubInit コントロール初期化処理"
    ''' <summary>
    ''' コントロール初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubInit()
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]SubInit：開始", Nothing)
            'システム日付の設定
            Call clsCommon.sysInitialize(Me)

            'タイトル
            Me.Text = FRM_NAME
            'アイコン設定
            Call clsCommon.getSystemIcon(Me)
            'マキシマイズを無効化
            Me.MaximizeBox = False
            'サイズ変更非表示
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            '各データグリッドの初期化
            Call clsCommon.dgvInitialize(Me.dgvEdit1, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit2, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit3, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit4, 2)
            Call clsCommon.dgvInitialize(Me.dgvEdit5, 2)

            ' Columns 0 to 12 of the amount grid get an Integer value type; column 13, which
            ' setDataGridView also fills, is not set here.
            With Me.dgvEdit4
                .Columns(0).ValueType = GetType(Integer)
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(3).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
                .Columns(6).ValueType = GetType(Integer)
                .Columns(7).ValueType = GetType(Integer)
                .Columns(8).ValueType = GetType(Integer)
                .Columns(9).ValueType = GetType(Integer)
                .Columns(10).ValueType = GetType(Integer)
                .Columns(11).ValueType = GetType(Integer)
                .Columns(12).ValueType = GetType(Integer)
            End With

            '必要のないカラムの編集不可
            '認定番号
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 0, True)
            'ステータス
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 1, True)
            '生徒氏名
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 2, True)
            '学校種・課程等
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 3, True)
            '単位制
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit1, 4, True)

            '登録開始年月
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 0, True)
            '授業料(月額)
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 1, True)
            '減免額(月額)
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 2, True)
            '限度額(月額)
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 3, True)
            '支給予定額(月額)
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 4, True)
            '残支給期間
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 5, True)
            '残支給単位
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit2, 6, True)

            '実績額
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit3, 0, True)
            '交付決定額
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit3, 1, True)
            '不足額（不要額）
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit3, 2, True)

            '上限額マスタのため、入力項目なし
            Call clsCommon.dgvReadOnlyColumn(Me.dgvEdit4, 0, True)
            ' Making the whole grid ReadOnly covers every column of the amount grid. dgvEdit5 gets
            ' no read-only call in this method, so the remark cell is the only input.
            Me.dgvEdit4.ReadOnly = True

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]SubInit：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "sub SetDataGridView 一覧表示セット処理"
    ''' <summary>
    ''' 一覧表示セット処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        ' getRowData is called before any grid is cleared, so if building the values throws, the
        ' grids keep showing the previous certificate.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：開始", Nothing)

            '一覧の項目設定
            Dim arrSetData As ArrayList = Me.getRowData(Me.g_dstData, Me.g_dstDecide)

            '現在表示している一覧をクリア
            Me.dgvEdit1.Rows.Clear()
            Me.dgvEdit2.Rows.Clear()
            Me.dgvEdit3.Rows.Clear()
            Me.dgvEdit4.Rows.Clear()
            Me.dgvEdit5.Rows.Clear()

            '一覧の項目設定
            Me.dgvEdit1.Rows.Add(CStr(arrSetData(0)), CStr(arrSetData(1)), CStr(arrSetData(2)), CStr(arrSetData(3)), CStr(arrSetData(4)))
            ' The ArrayList is read by fixed position: 0–4 fill the header grid, 5–11 the fee
            ' grid, 12–24 the addition grid, 25–27 the amounts grid and 28 the remark. Amounts go
            ' through CInt and then convArbchar; for example, a fee of 9900 becomes the string
            ' "9900" before conversion.
            Me.dgvEdit2.Rows.Add(CStr(arrSetData(5)), clsCommon.convArbchar(CInt(arrSetData(6)).ToString), clsCommon.convArbchar(CInt(arrSetData(7)).ToString), clsCommon.convArbchar(CInt(arrSetData(8)).ToString), clsCommon.convArbchar(CInt(arrSetData(9)).ToString), CStr(arrSetData(10)), CStr(arrSetData(11)))
            ' Indexes 25 and 27 hold Long values, and CInt here needs them to fit in Integer
            ' range.
            Me.dgvEdit3.Rows.Add(clsCommon.convArbchar(CInt(arrSetData(25)).ToString), clsCommon.convArbchar(CInt(arrSetData(26)).ToString), clsCommon.convArbchar(CInt(arrSetData(27)).ToString))
            '増減額行追加
            For idx As Integer = 0 To 3
                ' Four rows are built, one per list position 0–3. Index 12 supplies the totals in
                ' column 1, and the twelve monthly lists at 13–24 fill columns 2–13. A monthly
                ' entry left as Nothing is passed to convArbchar unchanged.
                Me.dgvEdit4.Rows.Add()
                Me.dgvEdit4.Rows(idx).Cells(1).Value = clsCommon.convArbchar(CType(arrSetData(12), List(Of Integer))(idx).ToString)
                Me.dgvEdit4.Rows(idx).Cells(2).Value = clsCommon.convArbchar(CType(arrSetData(13), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(3).Value = clsCommon.convArbchar(CType(arrSetData(14), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(4).Value = clsCommon.convArbchar(CType(arrSetData(15), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(5).Value = clsCommon.convArbchar(CType(arrSetData(16), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(6).Value = clsCommon.convArbchar(CType(arrSetData(17), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(7).Value = clsCommon.convArbchar(CType(arrSetData(18), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(8).Value = clsCommon.convArbchar(CType(arrSetData(19), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(9).Value = clsCommon.convArbchar(CType(arrSetData(20), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(10).Value = clsCommon.convArbchar(CType(arrSetData(21), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(11).Value = clsCommon.convArbchar(CType(arrSetData(22), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(12).Value = clsCommon.convArbchar(CType(arrSetData(23), List(Of String))(idx))
                Me.dgvEdit4.Rows(idx).Cells(13).Value = clsCommon.convArbchar(CType(arrSetData(24), List(Of String))(idx))
            Next
            ' Labels are written after the loop. Rows 0–3 match list positions 0–3, which
            ' getRowData fills from the BASE_, ADDA_, ADDB_ and ADDC_ columns in that order.
            Me.dgvEdit4.Rows(0).Cells(0).Value = "基準額"
            Me.dgvEdit4.Rows(1).Cells(0).Value = "1.5倍加算"
            Me.dgvEdit4.Rows(2).Cells(0).Value = "2.0倍加算"
            Me.dgvEdit4.Rows(3).Cells(0).Value = "2.5倍加算"

            ' The remark grid has a single row and cell, and UpdateDataRow reads Rows(0).Cells(0)
            ' back, so this one-row shape must stay.
            Me.dgvEdit5.Rows.Add(CStr(arrSetData(28)))

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "func getRowData 一覧行データ生成処理"
    ''' <summary>
    ''' 一覧行データ生成処理
    ''' </summary>
    ''' <param name="dstData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getRowData(ByRef dstData As DataSet, ByRef dstDecide As DataSet) As ArrayList

        ' Builds a 29-entry ArrayList for the certificate at intBaseIndex. setDataGridView reads
        ' it by position, so adding or reordering an entry shifts every later index.
        Dim retStr As New ArrayList
        '単位計（１２カ月分）　行の配列
        Dim lstTanniKei As New List(Of Integer)
        Dim drBase() As DataRow
        Dim drState() As DataRow
        Dim drKasan() As DataRow
        Dim drKojin() As DataRow
        Dim drDecideKojin() As DataRow
        Dim jiStartDate As Date
        Dim decideSum As Integer
        Dim zankikan As Integer
        Dim zantanni As Integer
        Dim decideSum2 As Long

        Try

            ' The ID is read by position from the base table and used to filter every other table;
            ' only the first match of each Select is used below.
            Dim strCerId As String = dstData.Tables("T_JKSDAITYO_BASE").Rows(Me.intBaseIndex).Item("CERTIFICATION_ID").ToString

            ' drBase(0) and drState(0) are read without a length check, so a base and state row
            ' must exist for the current ID.
            drBase = dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCerId & "'")
            drState = dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCerId & "'")
            ' The kasan, personal-info and decide rows may be missing, and each use below checks
            ' Length before reading element 0.
            drKasan = dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCerId & "'")
            drKojin = dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'")
            drDecideKojin = dstDecide.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'")

            '認定番号
            retStr.Add(strCerId)

            'ステータス
            If clsCommon.CheckSetValue(drBase(0).Item("CERTIFICATE_STATUS").ToString) Then
                ' Status text comes from the code master only when CheckSetValue accepts the
                ' stored code; otherwise index 1 is empty.
                retStr.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drBase(0).Item("CERTIFICATE_STATUS").ToString))
            Else
                retStr.Add(String.Empty)
            End If

            '生徒氏名
            If Not IsDBNull(drBase(0).Item("NAME")) Then
                retStr.Add(drBase(0).Item("NAME").ToString)
            Else
                retStr.Add("")
            End If

            '学校種・課程等
            retStr.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dstData.Tables("T_JKSDAITYO_BASE").Rows(Me.intBaseIndex).Item("COURSE").ToString))

            '単位制フラグ
            If drBase(0).Item("CREDIT_FLAG").Equals("1") Then
                ' Credit-flag text appears only when the stored flag equals the string "1"; any
                ' other value, including DBNull, gives an empty cell. The same test below decides
                ' whether remaining credits are computed.
                retStr.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drBase(0).Item("CREDIT_FLAG").ToString))
            Else
                retStr.Add(String.Empty)
            End If

            '登録開始年月
            If clsCommon.CheckSetValue(drBase(0).Item("START_DT")) Then
                ' START_DT is formatted with the pattern yyyy年M月. When it is unset, the integer 0
                ' is stored instead and shows as "0" after CStr.
                retStr.Add(Format(drBase(0).Item("START_DT"), "yyyy年M月"))
            Else
                retStr.Add(0)
            End If

            '授業料(月額)
            If Not IsDBNull(drBase(0).Item("FEES")) Then
                ' FEES, REDUCE_AMOUNT and PLAN_PAY_AMOUNT each fall back to 0 when DBNull.
                retStr.Add(CInt(drBase(0).Item("FEES")))
            Else
                retStr.Add(0)
            End If

            '減免額(月額)
            If Not IsDBNull(drBase(0).Item("REDUCE_AMOUNT")) Then
                retStr.Add(CInt(drBase(0).Item("REDUCE_AMOUNT")))
            Else
                retStr.Add(0)
            End If

            '限度額(月額)
            retStr.Add(CInt(drGendoMaster(0).Item("MONTH_GENDO")))

            '支給予定額
            If Not IsDBNull(drBase(0).Item("PLAN_PAY_AMOUNT")) Then
                ' Index 8, added just above, is the monthly limit from the first limit-master row
                ' fetched in the constructor, so that lookup must return at least one row.
                retStr.Add(CInt(drBase(0).Item("PLAN_PAY_AMOUNT")))
            Else
                retStr.Add(0)
            End If

            ' The period start is April 1 of the processing year, parsed from the string
            ' year/04/01. Both remaining-period calculations below use it.
            jiStartDate = Date.Parse(CStr(clsDefine._intShoriNendo) & "/04/01")
            zankikan = 0
            zantanni = 0

            ' Remaining months come from funcGetZankikan, which uses the base table and the
            ' suspension-record table passed to the constructor. The result is stored as a string
            ' at index 10.
            zankikan = CInt(clsCalcCommon.funcGetZankikan(strCerId, jiStartDate, Me.g_dstData.Tables("T_JKSDAITYO_BASE"), Me.g_dstTeishiInfo.Tables("T_JKSDAITYO_TEISHI")))
            retStr.Add(zankikan.ToString)
            '単位制なら
            If drBase(0).Item("CREDIT_FLAG") = "1" Then
                '残支給単位
                zantanni = CInt(clsCalcCommon.funcGetZanTanni(strCerId, jiStartDate, Me.g_dstData.Tables("T_JKSDAITYO_BASE"), Me.g_dstData.Tables("T_GROUP_INFO")))
                ' Remaining credits use T_GROUP_INFO from the same DataSet and go to index 11 as a
                ' string; certificates not flagged "1" get an empty string there.
                retStr.Add(zantanni.ToString)
            Else
                retStr.Add("")
            End If
            ' Four running totals start at zero, one per amount row, and the list becomes index 12
            ' before the monthly loop. The loop updates this same list object.
            lstTanniKei.Add(0)
            lstTanniKei.Add(0)
            lstTanniKei.Add(0)
            lstTanniKei.Add(0)
            retStr.Add(lstTanniKei)

            ' Each of the twelve months adds one four-entry list, filling indexes 13 to 24, from
            ' that month's BASE_n, ADDA_n, ADDB_n and ADDC_n columns. An entry stays Nothing when
            ' CheckSetValue rejects the converted value.
            For intKyuCnt As Integer = 1 To 12
                Dim kyuList As New List(Of String)
                kyuList.Add(Nothing)
                kyuList.Add(Nothing)
                kyuList.Add(Nothing)
                kyuList.Add(Nothing)
                retStr.Add(kyuList)

                Dim JukyuStatus As String = drState(0).Item("JUKYU_STATE_" & intKyuCnt.ToString)
                Dim KasanKbn As String = ""
                ' Without a kasan row, the month's classification stays an empty string and is
                ' passed on as such.
                If drKasan.Length > 0 Then
                    KasanKbn = drKasan(0).Item("KASAN_KBN_" & intKyuCnt).ToString
                End If

                Dim NormalValue As String = ""

                ' The base amount passes empty strings for the classification and its code, while
                ' the three addition columns pass KasanKbn with "3", "4" and "5". How those
                ' arguments change the result is decided inside ConvNullToZeroByJukyuStatus.
                NormalValue = clsCommon.ConvNullToZeroByJukyuStatus(JukyuStatus, _
                                                                    If(drKojin.Length > 0, drKojin(0).Item("BASE_" & intKyuCnt.ToString).ToString, ""), _
                                                                    "", "")

                If clsCommon.CheckSetValue(NormalValue) Then
                    kyuList(0) = CInt(NormalValue).ToString
                    ' For example, a base value of 9900 in two months and none elsewhere gives
                    ' "9900" in those months' lists and 19800 in lstTanniKei(0).
                    lstTanniKei(0) = lstTanniKei(0) + CInt(NormalValue)
                End If

                NormalValue = clsCommon.ConvNullToZeroByJukyuStatus(JukyuStatus, _
                                                                    If(drKojin.Length > 0, drKojin(0).Item("ADDA_" & intKyuCnt.ToString).ToString, ""), _
                                                                    KasanKbn, "3")

                If clsCommon.CheckSetValue(NormalValue) Then
                    kyuList(1) = CInt(NormalValue).ToString
                    lstTanniKei(1) = lstTanniKei(1) + CInt(NormalValue)
                End If

                NormalValue = clsCommon.ConvNullToZeroByJukyuStatus(JukyuStatus, _
                                                                    If(drKojin.Length > 0, drKojin(0).Item("ADDB_" & intKyuCnt.ToString).ToString, ""), _
                                                                    KasanKbn, "4")

                If clsCommon.CheckSetValue(NormalValue) Then
                    kyuList(2) = CInt(NormalValue).ToString
                    lstTanniKei(2) = lstTanniKei(2) + CInt(NormalValue)
                End If

                NormalValue = clsCommon.ConvNullToZeroByJukyuStatus(JukyuStatus, _
                                                                    If(drKojin.Length > 0, drKojin(0).Item("ADDC_" & intKyuCnt.ToString).ToString, ""), _
                                                                    KasanKbn, "5")

                If clsCommon.CheckSetValue(NormalValue) Then
                    kyuList(3) = CInt(NormalValue).ToString
                    lstTanniKei(3) = lstTanniKei(3) + CInt(NormalValue)
                End If
            Next

            ' This is the same list object added earlier, so index 12 keeps the totals built by
            ' the loop.
            retStr(12) = lstTanniKei

            '交付決定額
            decideSum2 = 0
            ' The grant amount at index 25 comes from the personal-info row's DECIDE_SUM. If that
            ' row is absent, the value is unset, or it does not parse as a number, 0 is used.
            If drKojin.Length > 0 AndAlso clsCommon.CheckSetValue(drKojin(0).Item("DECIDE_SUM")) Then
                Dim decideString As String = CType(drKojin(0).Item("DECIDE_SUM"), String)
                If Long.TryParse(decideString, decideSum) Then
                    decideSum2 = CType(decideSum, Long)
                End If
            End If
            retStr.Add(CType(decideSum2, Long))

            '決定額
            decideSum = 0
            ' The decision amount at index 26 comes from the separate decide DataSet and defaults
            ' to 0 when no matching row or value exists.
            If drDecideKojin.Length > 0 AndAlso clsCommon.CheckSetValue(drDecideKojin(0).Item("DECIDE_SUM")) Then
                decideSum = CInt(drDecideKojin(0).Item("DECIDE_SUM"))
            End If
            ' Index 27, added next, is the grant minus the decision. For example, 120000 and
            ' 100000 give 20000, and a decision larger than the grant gives a negative number.
            retStr.Add(decideSum)

            '差額
            retStr.Add(decideSum2 - decideSum)

            '備考
            '別の年度の情報をかぶせてはいけないので、処理年度のみの情報を表示
            retStr.Add(String.Empty)
            ' Index 28 starts empty and is replaced only when the personal-info row has a set
            ' BIKOU, so a certificate without that row shows a blank remark.
            If drKojin.Length > 0 AndAlso clsCommon.CheckSetValue(drKojin(0).Item("BIKOU").ToString) Then
                retStr(28) = drKojin(0).Item("BIKOU").ToString
            End If

            Return retStr
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "sub UpdateDataRow データセット更新処理"
    ''' <summary>
    ''' データセット更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateDataRow()
        ' Writes the remark cell back into T_KOJINKOUFUINFO for the certificate at intBaseIndex,
        ' so callers must save before changing that index.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDataRow：開始", Nothing)

            Dim intInfoIndex As Integer
            '備考の更新
            Dim strCerId As String = Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows(Me.intBaseIndex).Item("CERTIFICATION_ID").ToString
            '個人交付情報テーブルに当該データがない場合はここで作成する
            If Me.g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'").Length = 0 Then
                ' Creation happens when no row carries the current ID. getInfoIndex then decides
                ' which row receives the remark.
                Me.InitMakeInfo(strCerId)
            End If
            ' getInfoIndex returns the first row whose ID matches; right after InitMakeInfo, that
            ' is the only matching row, the one just appended.
            intInfoIndex = Me.getInfoIndex(strCerId)
            ' The value is taken directly from the single remark cell that setDataGridView
            ' created.
            Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows(intInfoIndex).Item("BIKOU") = Me.dgvEdit5.Rows(0).Cells(0).Value

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDataRow：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "sub InitMakerInfo 個人交付情報作成処理"
    ''' <summary>
    ''' 個人交付情報テーブルに当該データがない場合はここで作成する
    ''' </summary>
    ''' <param name="strCerId">認定ID</param>
    ''' <remarks></remarks>
    Private Sub InitMakeInfo(ByVal strCerId As String)

        Try
            ' The new row gets the ID plus the processing year, school type, school code and
            ' course from clsDefine, with APPLY_TIMES 1 and DELETE_FLG 0; columns not set here
            ' keep their defaults.
            Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add()
            ' The last row is the new row because Rows.Add appends at the end.
            With Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows(Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count - 1)
                .Item("CERTIFICATION_ID") = strCerId
                .Item("TARGET_YEAR") = clsDefine._intShoriNendo
                .Item("APPLY_TIMES") = 1
                .Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                .Item("SCHOOL_ID") = clsDefine._strSchoolCode
                .Item("COURSE") = clsDefine._strSchoolCource
                .Item("DELETE_FLG") = 0
            End With
            ' AcceptChanges on the whole DataSet marks every pending change in all its tables as
            ' unchanged, so later change tracking sees the new row as an existing row, not an
            ' added one.
            Me.g_dstData.AcceptChanges()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "func getBaseIndex 認定書基本情報索引取得処理"
    ''' <summary>
    ''' 認定書基本情報索引取得処理
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getBaseIndex(ByVal strCerId As String) As Integer
        Dim retInt As Integer = 0
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getBaseIndex：開始", Nothing)

            ' A linear scan returns the first row whose ID equals strCerId; Equals compares the
            ' boxed column value with the string, so the column must hold a String. With no match
            ' the result stays 0, so the form opens on the first certificate.
            For Ind As Integer = 0 To Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1
                If Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows(Ind).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    retInt = Ind
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getBaseIndex：終了", Nothing)
        End Try
        Return retInt
    End Function
#End Region

#Region "func getInfoIndex 個人交付情報索引取得処理"
    ''' <summary>
    ''' 個人交付情報索引取得処理
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getInfoIndex(ByVal strCerId As String) As Integer
        Dim retInt As Integer = 0
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getInfoIndex：開始", Nothing)

            ' Uses the same first-match scan over personal-info rows, returning 0 when nothing
            ' matches. UpdateDataRow creates the row beforehand, so a match exists there.
            For Ind As Integer = 0 To Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count - 1
                If Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows(Ind).Item("CERTIFICATION_ID").Equals(strCerId) Then
                    retInt = Ind
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getInfoIndex：終了", Nothing)
        End Try

        Return retInt
    End Function
#End Region

End Class
