Option Explicit On
Imports System.Text

''' <summary>
''' frmCMLG010001 ログイン画面
''' </summary>
''' <remarks></remarks>
Public Class frmCMLG010001

    ''' <summary>画面ＩＤ</summary>
    Private Const FRM_ID As String = "frmCMLG010001"
    ''' <summary>画面名</summary>
    Private Const FRM_NAME As String = "ログイン画面"

#Region "イベント"

    ''' <summary>
    ''' ログイン画面表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmCMLG010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is set up before it is shown: subInit sets the title, version, password mask
        ' and empty fields, and then the shared clsCommon.sysInitialize runs on this form. Any
        ' exception goes to clsCommon.subException, so a failed setup does not stop the form from
        ' loading.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMLG010001_Load：開始", Nothing)

            '初期処理
            subInit()

            ' 初期化
            clsCommon.sysInitialize(Me)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMLG010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ログイン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnLogin_Click：開始", Nothing)

            ' Setup runs only after a successful login and a passing folder check, in this order:
            ' patch the database, import the first data, back up the database, load the prefecture
            ' values, then set the Japanese era master. If any step throws, control jumps to the
            ' Catch block and no menu form is opened.
            If funcLogin() Then
                ' フォルダチェック
                If clsCommon.funcCheckFolder("") Then
                    '1stデータ取り込み処理
                    'データベースにパッチ処理
                    clsDBCommon.ApplyPatchToDB()
                    ' 1stデータ取り込み
                    cls1stDataCommon.get1stCsv()
                    ' DBのバックアップ
                    clsDBCommon.AutoBackUpDatabase()
                    'マスタ系データ取得
                    setTdfkData()
                    '和暦マスタセット
                    clsCommon.setWarekiMaster()

                    ' メニュー画面へ遷移（ユーザー区分により変わる）
                    If clsDefine._intConfSystemMode = 1 Then
                        ' In system mode 1, user kinds 1 and 3 get the menu. In mode 2, kinds 2
                        ' and 3 get it. Kind 3 is therefore accepted in both modes. Any other
                        ' combination, or any other mode, shows MSG_001 instead of a menu.
                        If clsDefine._strUserKbn = 1 OrElse clsDefine._strUserKbn = 3 Then
                            ' The menu form shares this form's MDI parent, so it opens beside the
                            ' login form inside the same container. This handler does not close
                            ' the login form.
                            Dim frm As New frmCMSR010001
                            frm.MdiParent = Me.MdiParent
                            frm.Show()
                        Else
                            'メッセージ表示
                            'メッセージ設定
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""),
                                                           MessageBoxIcon.Exclamation,
                                                           MessageBoxButtons.OK,
                                                           MessageBoxDefaultButton.Button1)
                        End If
                    ElseIf clsDefine._intConfSystemMode = 2 Then
                        If clsDefine._strUserKbn = 2 OrElse clsDefine._strUserKbn = 3 Then
                            ' This is the mode 2 counterpart of the menu opened at the mode 1
                            ' branch. It is attached to the same MDI parent in the same way.
                            Dim frm As New frmCMSR020001
                            frm.MdiParent = Me.MdiParent
                            frm.Show()
                        Else
                            'メッセージ表示
                            'メッセージ設定
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""),
                                                           MessageBoxIcon.Exclamation,
                                                           MessageBoxButtons.OK,
                                                           MessageBoxDefaultButton.Button1)
                        End If
                    Else

                        'メッセージ表示
                        'メッセージ設定
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""),
                                                       MessageBoxIcon.Exclamation,
                                                       MessageBoxButtons.OK,
                                                       MessageBoxDefaultButton.Button1)
                    End If
                End If


            End If

        Catch ex As Exception
            ' The Finally block runs on every path, whether the login succeeded, failed validation
            ' or threw. It deletes the log first and then writes the end trace, so that closing
            ' trace line is written after the deletion.
            clsCommon.subException(Me, ex)
        Finally
            '作成したログを削除
            clsLogCommon.DeleteLog()
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnLogin_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' クリア処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clearing only empties the two text boxes. Any user kind or ID already stored in
        ' clsDefine by an earlier login stays as it is.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClear_Click：開始", Nothing)
            '入力内容クリア
            txtUserId.Clear()
            txtPassword.Clear()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClear_Click：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Unlike the event handlers, this routine rethrows its errors. A failure here is therefore
        ' reported by the Load handler's own Catch block.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '最大化
            Me.WindowState = FormWindowState.Maximized
            'システム名
            lblFrmName.Text = clsDefine._strConfSystemName
            '学校用の場合
            If clsDefine._intConfSystemMode = 1 Then
                ' Mode 1 appends a school suffix in full-width brackets with a trailing space, and
                ' mode 2 appends a prefecture suffix in half-width brackets. Any other mode keeps
                ' the plain system name set just above. For example, with the system name "X" and
                ' mode 2, the label reads "X(都道府県用)".
                lblFrmName.Text = clsDefine._strConfSystemName & "（学校用） "
                '都道府県用の場合
            ElseIf clsDefine._intConfSystemMode = 2 Then
                lblFrmName.Text = clsDefine._strConfSystemName & "(都道府県用)"
            End If



            ' システムバージョン
            lblVersion.Text = "Ver" & clsDefine._strConfSystemVersion

            'パスワード欄はマスク
            txtPassword.PasswordChar = "*"c

            'ユーザーID・パスワードクリア
            txtUserId.Clear()
            ' Both fields start empty, so funcChkInput will report MSG_003 if the user presses
            ' login at once.
            txtPassword.Clear()

        Catch ex As Exception
            ' Throw
            Throw ex
        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "ファンクション"

    ''' <summary>
    ''' ログイン処理
    ''' </summary>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Private Function funcLogin() As Boolean

        'return値初期化
        funcLogin = False

        ' The progress display is shown before validation and hidden in the Finally block. Because
        ' of that, the early Exit Function paths and thrown exceptions also hide it. The result
        ' stays False unless the user lookup finds exactly one matching row.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcLogin：開始", Nothing)

            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'ログイン画面の入力チェック
            If Not funcChkInput() Then
                ' No message is shown here, because funcChkInput has already displayed its own
                ' warning and moved the focus.
                Exit Function
            End If


            'ユーザ区分のチェック
            If Not funcChkLogin() Then
                'メッセージ表示
                'メッセージ設定
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""),
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxButtons.OK,
                                               MessageBoxDefaultButton.Button1)
                ' MSG_002 covers the case where no row matched the entered credentials, and also
                ' the case where more than one row matched.
                Exit Function
            Else
                ' Only this branch sets True. The caller then relies on the user kind that
                ' funcChkLogin has just stored in clsDefine.
                funcLogin = True
            End If


        Catch ex As Exception
            ' Throw
            Throw ex
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcLogin：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>チェック結果</returns>
    ''' <remarks></remarks>
    Private Function funcChkInput() As Boolean

        ' 初期化
        funcChkInput = True

        ' The fields are checked in order, user ID first and then password, and only the first
        ' empty one is reported. For example, if both are empty, only MSG_003 appears and the
        ' focus goes to the user ID box. The test is for an exactly empty string, so input made
        ' only of spaces passes.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcChkInput：開始", Nothing)

            '入力必須チェック
            If txtUserId.Text = String.Empty Then
                'メッセージ表示
                'メッセージ設定
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""),
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxButtons.OK,
                                               MessageBoxDefaultButton.Button1)
                ' Returning False here makes funcLogin stop before it queries the database.
                funcChkInput = False
                txtUserId.Focus()
                Exit Function
            End If
            If txtPassword.Text = String.Empty Then
                'メッセージ表示
                'メッセージ設定
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""),
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxButtons.OK,
                                               MessageBoxDefaultButton.Button1)
                funcChkInput = False
                ' The cursor is moved to the missing field so the user can type into it straight
                ' away after the warning.
                txtPassword.Focus()
                Exit Function
            End If

        Catch ex As Exception

            ' Throw
            Throw ex

        Finally

            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcChkInput：終了", Nothing)

        End Try

    End Function

    ''' <summary>
    ''' ユーザ区分取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function funcChkLogin()

        ' 初期化
        funcChkLogin = False

        ' The function has no declared return type, so it returns an Object holding a Boolean.
        ' funcLogin uses that value in a Not test.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcChkLogin：開始", Nothing)

            Dim strsql As String

            'マスタ用データベースパス取得
            Dim strMstDbPath As String = clsDefine._strConfDbFolder & "\MASTER.db"
            'テーブル名
            Dim strTableName_Jpn As String = "M_USER"

            ' DBアクセスクラスのインスタンス作成
            Using clsDa As New clsDBCommon

                'データセット生成
                Dim ds As New DataSet

                ' The inner Try closes the connection before rethrowing with a plain Throw. The
                ' Using block then disposes clsDa on every path.
                Try
                    'OPEN
                    clsDa.Open(strMstDbPath)

                    ' The query is built from the current text box values. This call must
                    ' therefore come after funcChkInput has confirmed that both fields are filled.
                    strsql = CreateSQL_UserSelect()
                    'SQL実行
                    clsDa.Fill(strsql, ds, strTableName_Jpn)
                    'CLOSE
                    clsDa.Close()

                    'データが取得できていた場合
                    If ds.Tables(strTableName_Jpn).Rows.Count = 1 Then
                        ' A match is accepted only when exactly one row comes back. The row's user
                        ' kind, ID and password are copied into shared clsDefine fields, and
                        ' btnLogin_Click reads the kind next to choose the menu.
                        funcChkLogin = True
                        With ds.Tables(strTableName_Jpn)
                            clsDefine._strUserKbn = .Rows(0).Item("USER_KBN").ToString
                            clsDefine._strUserID = .Rows(0).Item("USER_ID").ToString
                            clsDefine._strPassWord = .Rows(0).Item("USER_PASSWORD").ToString
                        End With
                    End If
                Catch ex As Exception
                    ' The connection is closed even when Open or Fill throws. The exception then
                    ' travels on to the outer Catch and up to btnLogin_Click.
                    clsDa.Close()
                    Throw
                End Try

            End Using

        Catch ex As Exception
            ' Throw
            Throw ex
        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]funcChkLogin：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 府県/高校区分のデータをM_TDFKから取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setTdfkData()
        ' This routine is called after login setup, and it fills the shared prefecture code and
        ' name that later screens can read from clsDefine.
        Try
            ' ログ出力開始
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setTdfkData：開始", Nothing)

            'マスタ用データベースパス取得
            Dim strDbPath As String = System.IO.Path.Combine(clsDefine._strConfDbFolder, "MASTER.db")

            ' The same name labels the DataSet table for Fill and is used again to read the rows
            ' back.
            Dim strTableName As String = "M_TDFK"

            Dim strSQL As String

            ' DBアクセスクラスのインスタンス作成
            Using clsDa As New clsDBCommon

                '初期化
                Dim ds As New DataSet

                Try
                    'OPEN
                    clsDa.Open(strDbPath)
                    ' The query uses LIMIT 1, so at most one row returns. The Rows.Count = 1 test
                    ' below passes whenever M_TDFK is not empty. If the table is empty, the
                    ' clsDefine values are left unchanged.
                    strSQL = CreateSQL_TdfkSelect()
                    'SQL実行
                    clsDa.Fill(strSQL, ds, strTableName)
                    'CLOSE
                    clsDa.Close()

                    'データが取得できていた場合
                    If ds.Tables(strTableName).Rows.Count = 1 Then
                        With ds.Tables(strTableName)
                            clsDefine._strTDFKCode = .Rows(0).Item("TDFK_ID").ToString
                            clsDefine._strTDFKName = .Rows(0).Item("TDFK_NAME").ToString
                        End With
                    End If
                Catch ex As Exception
                    clsDa.Close()
                    Throw
                End Try

            End Using 'clsDa

        Catch ex As Exception
            ' Throw
            Throw ex
        Finally
            ' ログ出力終了
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setTdfkData：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "SQL文定義"

    ''' <summary>
    ''' ユーザー区分抽出用SQL
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_UserSelect()

        ' The function has no declared return type, so the SQL string comes back as an Object. It
        ' is passed to Fill as a string.
        Dim strSQL As String

        Try
            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT * ")
            sbSQL.AppendLine("FROM M_USER ")
            ' Both input values pass through clsDBCommon.RpKg before being placed inside single
            ' quotes. AppendLine puts each clause on its own line. For example, the input "abc"
            ' (if left unchanged by RpKg) gives a line reading WHERE USER_ID = 'abc' followed by a
            ' line break.
            sbSQL.AppendLine("WHERE USER_ID = '" & clsDBCommon.RpKg(txtUserId.Text) & "' ")
            ' Matching on both columns means a wrong password returns zero rows, and that leads to
            ' MSG_002.
            sbSQL.AppendLine("AND USER_PASSWORD = '" & clsDBCommon.RpKg(txtPassword.Text) & "' ")

            strSQL = sbSQL.ToString()

        Catch ex As Exception

            Throw ex

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' 府県区分抽出SQL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_TdfkSelect() As String

        Dim strSQL As String

        Try
            Dim sbSQL As New Text.StringBuilder
            ' SQL文作成
            sbSQL.AppendLine(" SELECT")
            sbSQL.AppendLine(" TDFK_ID     ,")
            sbSQL.AppendLine(" TDFK_NAME    ")
            sbSQL.AppendLine(" FROM M_TDFK")
            ' LIMIT is SQLite syntax, in line with the .db file opened through clsDBCommon. It
            ' caps the result at the first row the database returns.
            sbSQL.AppendLine(" LIMIT 1")
            strSQL = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
        Return strSQL
    End Function

#End Region


End Class
