Option Explicit On

Partial Public Class frmSCSS020002

#Region "定数定義"

    ''' <summary>
    ''' FRM_ID and FRM_NAME appear in every trace log entry from this form, and the constructor also
    ''' sets FRM_NAME as the window title.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCSS020002"      '画面ID
    Private Const FRM_NAME As String = "生徒選択"      '画面名

#End Region

#Region "定数定義(インナークラス)"

    ''' <summary>
    ''' This is the category key passed to clsCommon.ConvCodeMaster to turn a stored
    ''' CERTIFICATE_STATUS code into the text shown in the grid.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"      'ステータス
#End Region

#Region "変数定義"

    '2013/08/22 START
    Private g_dstData As DataSet                  'グリッドセットデータ
    ''' <summary>
    ''' Holds the caller's own ArrayList object, not a copy. btnSelect_Click appends the chosen ID
    ''' to it, and that is how the selection reaches the caller after the dialog closes.
    ''' </summary>
    Private g_alCertificationId As ArrayList      '証明書番号
    '2013/08/22 END

#End Region

#Region "コンストラクタ処理"

    ''' <summary>生徒選択コンストラクタ</summary>
    ''' <param></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef p_dstData As DataSet,
                   ByRef p_alCertificationId As ArrayList)
        ' The grid is filled during construction, so p_dstData must already contain a
        ' T_JKSDAITYO_BASE table with CERTIFICATION_ID, CERTIFICATE_STATUS, NAME and NAME_KANA
        ' columns. Any failure propagates out of New.
        Try

            '画面コントロールに対して初期設定行う関数（デザイナーで弄らない)
            InitializeComponent()

            '初期設定    
            clsCommon.sysInitialize(Me)
            '2013/08/30 Start
            Me.Text = FRM_NAME
            '2013/08/30 End

            'アイコン表示
            clsCommon.getSystemIcon(Me)

            '最大化ボタン無効
            Me.MaximizeBox = False

            'フォームサイズ変更
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            'データグリッドビュー初期設定
            clsCommon.dgvInitialize(dgvList, 3)

            'グリッドセットデータ
            g_dstData = p_dstData

            '証明書番号
            g_alCertificationId = p_alCertificationId

            'データグリッドビュー設定
            Call setDataGridView()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "ボタン押下"

    ''' <summary>
    ''' 機能：選択
    ''' 引数：sender Object : 呼び元オブジェクト  
    '''       e Object      : イベント 
    ''' 機能説明：選択した行の証明書番号を追加し、画面を閉じる処理を行う。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnSelect_Click(sender As System.Object,
                                e As System.EventArgs) Handles btnSelect.Click

        Dim strAddCertificationId As String

        ' Cell 0 of the current row holds CERTIFICATION_ID because setDataGridView adds it first.
        ' If the grid is empty, CurrentRow is Nothing, nothing is added, and the dialog stays
        ' open.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]btnSelect_Click：開始")

            ''プログレス開始
            clsCommon.subScreenProgress(Me, 1)

            '2013/08/30 START
            ''選択した行取得
            strAddCertificationId = dgvList.CurrentRow.Cells(0).Value.ToString

            ''証明書番号
            g_alCertificationId.Add(strAddCertificationId)

            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()
            '2013/08/30 END

        Catch ex As Exception
            ' Errors are reported through subException without closing the form. The Finally block
            ' restores the screen after errors as well, so on success subScreenProgress(Me, 2)
            ' runs twice.
            clsCommon.subException(Me, ex)
        Finally
            ''プログレス終了
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]btnSelect_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 機能：キャンセル
    ''' 引数：sender Object : 呼び元オブジェクト  
    '''           e Object      : イベント 
    ''' 機能説明：画面を閉じる処理を行う。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As System.Object,
                            e As System.EventArgs) Handles btnCancel.Click

        ' Closes without touching g_alCertificationId, so the caller's list keeps its earlier
        ' contents and count.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]btnCancel_Click：開始")

            ''プログレス開始
            clsCommon.subScreenProgress(Me, 1)

            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ''プログレス終了
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]btnCancel_Click：終了")
        End Try

    End Sub

#End Region

#Region "画面起動処理"

    ''' <summary>
    ''' 機能：グリッドをただ一覧を表示する
    ''' 引数：なし
    ''' 機能説明：T_JKSDAITYO_BASEの内容をグリッドに設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        Dim intActCnt As Integer    'インデックス

        ' Clears the grid before refilling it, so calling this again does not duplicate rows. The
        ' four values per row must follow the grid's column order, and btnSelect_Click relies on
        ' the ID being column 0.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]setDataGridView：開始")

            'データグリッドビュークリア
            dgvList.Rows.Clear()

            '********************************************************************************
            ' T_JKSDAITYO_BASE取得
            '********************************************************************************
            With g_dstData.Tables("T_JKSDAITYO_BASE")

                'データグリッドビュー設定
                For intActCnt = 0 To (.Rows.Count - 1)
                    ' ToString turns a DBNull column into an empty string. The status code is
                    ' shown as its code-master text, not the raw code.
                    dgvList.Rows.Add(.Rows(intActCnt).Item("CERTIFICATION_ID").ToString,                          '証明書番号
                                     clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, .Rows(intActCnt).Item("CERTIFICATE_STATUS").ToString),            'ステータス
                                     .Rows(intActCnt).Item("NAME").ToString,                                     '生徒氏名
                                     .Rows(intActCnt).Item("NAME_KANA").ToString)                                '生徒氏名かな
                Next
            End With

        Catch ex As Exception
            ' Rethrown so that the constructor, and through it the code creating this form, sees
            ' the failure.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]setDataGridView：終了")
        End Try

    End Sub

#End Region

End Class
