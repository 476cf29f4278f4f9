Option Explicit On

Imports System.Windows.Forms.DataGridViewSelectionMode

Imports CASTCommon
Imports CAstFormat
Imports CAstBaseForm

Imports KSS3.clsCommon

Partial Public Class frmPRSS010002

#Region "　定数"
    'フォームID
    Private Const FRM_ID As String = "frmPRSS010002"
    '画面名
    Private Const FRM_NAME As String = "生徒選択"

    '区分
    Private Const C_CATEGORY_STATUS As String = "ステータス"
#End Region

#Region "　変数"
    ''' <summary>
    ''' Shows a dialog that lists the rows of the T_JKSDAITYO_BASE table from a DataSet supplied by
    ''' the caller. The chosen certification ID is returned by appending it to an ArrayList the
    ''' caller passed in. The constructor keeps both references and fills the grid. Select adds the
    ''' current row's ID and closes; Cancel closes without touching the list, so an unchanged list
    ''' tells the caller that nothing was chosen.
    ''' </summary>
    Private g_dstData As Data.DataSet
    ''' <summary>
    ''' This is the caller's own ArrayList instance, so an Add made here is visible to the caller
    ''' after the dialog closes.
    ''' </summary>
    Private g_alCertificationId As ArrayList
#End Region

#Region "　イベント"

    ''' <summary>
    ''' 画面を開いた時のイベント
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef p_dstData As Data.DataSet, ByRef p_alCertificationId As ArrayList)

        Try
            ' 共通コンポーネント初期化
            InitializeComponent()

            '初期化
            clsCommon.sysInitialize(Me)

            'タイトル表示
            Me.Text = FRM_NAME

            'iconの設定
            clsCommon.getSystemIcon(Me)

            '最大化ボタンの有効/無効
            MaximizeBox = False

            'FormBorderStyleプロパティの変更
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            '複数行の場合
            clsCommon.dgvInitialize(dgvList, 3)

            ' Only references are stored. The grid is filled from this DataSet immediately after,
            ' so the caller must have loaded T_JKSDAITYO_BASE first.
            g_dstData = p_dstData
            g_alCertificationId = p_alCertificationId

            setDataGridView()

        Catch ex As Exception
            ' Errors during construction go to the code that creates the dialog instead of being
            ' shown on this form.
            Throw ex
        End Try
    End Sub
#End Region

#Region "　ボタンイベント"

    ''' <summary>
    ''' 「選択」ボタンイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]btnSelect_Click：開始", Nothing)

            '画面の状態　処理中
            subScreenProgress(Me, 1)

            Dim id As String

            ' Column 0 holds the certification ID placed by setDataGridView. With no current row,
            ' CurrentRow is Nothing and the exception goes to subException; the form then stays
            ' open and the list is unchanged.
            id = dgvList.CurrentRow.Cells(0).Value.ToString
            ' Exactly one ID is added for each successful click.
            g_alCertificationId.Add(id)
            subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()
        Catch ex As Exception
            '例外エラー
            subException(Me, ex)
        Finally
            '画面の状態　初期状態
            subScreenProgress(Me, 2)

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]btnSelect_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタンイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]btnCancel_Click：開始", Nothing)

            '画面の状態　処理中
            subScreenProgress(Me, 1)

            subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            ' Closes without adding anything, which is how the caller tells cancellation apart
            ' from a selection.
            Me.Close()
        Catch ex As Exception
            '例外エラー
            subException(Me, ex)
        Finally
            '画面の状態　初期状態
            subScreenProgress(Me, 2)

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]btnCancel_Click：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "　メソッド"

#Region "　初期表示"
    ''' <summary>
    ''' 複数行のデータグリッドビュー初期表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]setDataGridView：開始", Nothing)

            ' Clearing first stops rows from being listed twice if this method runs again.
            dgvList.Rows.Clear()
            Dim dt As Data.DataTable = g_dstData.Tables("T_JKSDAITYO_BASE")

            'データグリッドビューに反映
            For nCount As Integer = 0 To dt.Rows.Count - 1
                ' Cells are added in column order: ID, status text converted from its code by
                ' ConvCodeMaster under the status category, name, then kana. btnSelect_Click
                ' depends on the ID being first.
                dgvList.Rows.Add(dt.Rows.Item(nCount).Item("CERTIFICATION_ID").ToString, _
                            clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, dt.Rows.Item(nCount).Item("CERTIFICATE_STATUS").ToString), _
                            dt.Rows.Item(nCount).Item("NAME").ToString, _
                            dt.Rows.Item(nCount).Item("NAME_KANA").ToString)

            Next

            ' This releases only the local reference; the table itself stays in g_dstData.
            dt = Nothing

        Catch ex As Exception
            Throw ex
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010002][生徒選択]setDataGridView：終了", Nothing)
        End Try

    End Sub

#End Region

#End Region

End Class
