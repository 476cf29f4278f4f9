' Lets the user search the school master in MASTER.db, pick a school, and open that school's menu
' after preparing its own database file. It also opens the application-form menu, the master
' maintenance screens, and the backup and configuration screens as children of the same MDI
' parent. On load, subInitialize sets up the controls, dataInitialView fills the combos, and
' dataSearch fills dstUser and dgvSchoolList from one query, so grid row n and table row n
' describe the same school. Choosing a school copies that row into the shared globals and loads
' the masters. setSchoolDB then registers and, if needed, creates the school's database file, and
' table checks decide whether the menu opens.
Imports KSS3.clsDefine

Public Class frmCMSR010001
    Private Const FRM_ID As String = "frmCMSR010001"    '画面ID
    Private Const FRM_NAME As String = "学校選択画面"   '画面名
    '添付用のDBファイル名を定数で定義。
    Private Const C_SCHOOL_NAME As String = "School.db" 'ひな形DBファイル名
    ''' <summary>
    ''' Name of the DataTable inside dstUser that dataSearch fills and btnSelect_Click reads back by
    ''' row index; both places must use this same name.
    ''' </summary>
    Private Const C_T_SCHOOL_MASTER As String = "T_SCHOOL_MASTER"       '学校マスタ
    Private Const C_T_CODE_MASTER As String = "T_CODE_MASTER"           'コードマスタ

    ' コードマスタのマスタ区分
    Private Const C_CATEGORY_NAME_COURSE As String = "課程"
    Private Const C_CATEGORY_NAME_SCHOOL_SYU As String = "学校種別"

    ''' <summary>
    ''' The shared master database that is both searched by dataSearch and written by InsertDbInfo;
    ''' it is built once from the configured DB folder when the form is created.
    ''' </summary>
    Private strDBFile = _strConfDbFolder & "\MASTER.db"          'DB格納path

    ''' <summary>
    ''' Holds the last search result; it is replaced on every dataSearch, and btnSelect_Click reads
    ''' it by the grid's current row index, so it must stay in step with the grid contents.
    ''' </summary>
    Private dstUser As DataSet                      'Dataset


    ''' <summary>
    ''' The order matters: controls and styles are set up first, then the combos are filled, and
    ''' only then is the search run, because the search SQL reads the course combo's selected index
    ''' and Tag.
    ''' </summary>
    Private Sub frmCMSR010001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]frmCMSR010001_Load：開始")

            '初期処理
            subInitialize()

            'データ初期表示
            dataInitialView()

            '検索一覧クリア
            dgvSchoolList.Rows.Clear()

            'データの検索
            dataSearch()

        Catch ex As Exception
            ' Load errors are reported through clsCommon.subException rather than rethrown, so the
            ' form can still appear when loading fails.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]frmCMSR010001_Load：終了")
        End Try
    End Sub


    '--------------------------------
    ' 検索ボタンクリックイベント
    '--------------------------------
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The grid is cleared before the search because dataSearch only appends rows; without the
        ' clear, old rows would no longer line up by index with the fresh dstUser table.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSearch_Click：開始")

            '検索一覧クリア
            dgvSchoolList.Rows.Clear()

            'データの検索
            dataSearch()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSearch_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' クリアボタンクリックイベント
    '--------------------------------
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Resets the conditions and the list, but leaves dstUser as it was; with the grid empty,
        ' btnSelect_Click finds no current cell and shows the warning.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnClear_Click：開始")

            '検索条件クリア
            txtSchoolCode.Clear()                   '学校コード
            txtSchoolName.Clear()                   '学校名
            ' Index 0 is the first entry that dataInitialView loaded into the course combo, which
            ' is also the entry selected at start-up.
            cmbSchoolCourse.SelectedIndex = 0       '課程・学校種等

            '検索一覧クリア
            dgvSchoolList.Rows.Clear()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnClear_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' 学校選択ボタンクリックイベント
    '--------------------------------
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Opens the school menu only after every step succeeds: a row is picked, the shared info
        ' is set, the masters are loaded, setSchoolDB returns True, and both table checks pass.
        Dim FormMenu As frmCMCM010001     '学校メニュー画面

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSelect_Click：開始")

            '選択行のチェック
            If IsNothing(dgvSchoolList.CurrentCell) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            'メニューへ移動
            Dim intCurRow As Integer                '選択行番号
            '選択されている行番号の取得
            intCurRow = dgvSchoolList.CurrentCell.RowIndex
            '行が選択されている
            If intCurRow <> -1 Then

                'グローバル項目の初期化
                _strShoriNendo = String.Empty               '処理年度　（'9/26 3.1.0開発対応）
                _strTDFKCode = String.Empty                 '都道府県コード
                _strSchoolCode = String.Empty               '学校コード
                _strSchoolShu = String.Empty                '学校種
                _strSchoolCource = String.Empty             '課程
                _strSchoolName = String.Empty               '学校名

                'メニューへ選択している内容のデータを渡す
                Dim strShoriNendo As String = cmbNendo.Text
                ' intCurRow is a grid index used directly on the DataTable; this works because
                ' dataSearch adds one grid row per table row in the same ORDER BY SCHOOL_ID order.
                Dim strSchoolCode As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intCurRow).Item("SCHOOL_ID"), String)
                Dim strSchoolShu As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intCurRow).Item("SCHOOL_SYU"), String)
                Dim strSchoolCource As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intCurRow).Item("COURSE"), String)
                Dim strSchoolName As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intCurRow).Item("SCHOOL_NAME"), String)
                Dim strTDFKCode As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intCurRow).Item("TDFK_ID"), String)

                ' The final argument is the entry of cmbNendo.Tag at the selected position,
                ' converted with CInt; the Tag is read as a list that runs parallel to the combo
                ' items.
                clsCommon.subSetCommonInfo(strShoriNendo, strSchoolCode, strSchoolShu, strSchoolCource, strSchoolName, strTDFKCode, CInt(cmbNendo.Tag(cmbNendo.SelectedIndex)))

                ' These log lines read the globals back after subSetCommonInfo, so they show what
                ' was actually stored rather than the local copies.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "処理年度：" & _strShoriNendo)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "都道府県コード：" & _strTDFKCode)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "学校コード：" & _strSchoolCode)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "学校種：" & _strSchoolShu)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "課程：" & _strSchoolCource)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "学校名：" & _strSchoolName)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & "]" & "学校DBファイルパス：" & clsCommon.getSchoolFilePath())

                '各データベースに入れ込みを行う
                Call clsCommon.setTDFKMaster()         '都道府県マスタ
                Call clsCommon.setSettishaMaster()     '設置者マスタ
                Call clsCommon.setSchoolMaster()       '学校マスタ
                Call clsCommon.setUserMaster()         'ユーザマスタ
                Call clsCommon.setSetteiMaster()       '設定マスタ
                Call clsCommon.setGendoMaster()        '限度額マスタ
                Call clsCommon.setSyotokuGendoMaster() '所得制限限度額マスタ
                Call clsCommon.setReportMaster()       'レポートマスタ

                '授業料軽減_学校DB作成_0205_Start
                If setSchoolDB() = True Then
                    ' If either structure check of the school database returns False, the handler
                    ' exits here and the menu is not opened.
                    If (clsCommon.funcCheckTable(clsCommon.chkSchTables, clsCommon.getSchoolFilePath(), 1) = False) Then Exit Sub
                    If (clsCommon.funcCheckTableField(clsCommon.chkSchTableFields, clsCommon.getSchoolFilePath(), 1) = False) Then Exit Sub

                    'メニューへ遷移
                    FormMenu = New frmCMCM010001
                    ' Sharing this form's MDI parent makes the menu a sibling child window inside
                    ' the same main frame.
                    FormMenu.MdiParent = Me.MdiParent

                    '表示
                    FormMenu.Show()
                End If
                '授業料軽減_学校DB作成_0205_End

            Else
                '行が選択されていない
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' The Finally block always restores the default cursor, whether the handler returns
            ' early, finishes, or throws.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSelect_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' 様式出力ボタンクリックイベント
    '--------------------------------
    Private Sub btnApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplication.Click
        ' Each navigation handler below follows the same pattern: create the screen, attach it to
        ' this form's MDI parent, show it, and send any error to clsCommon.subException.
        Dim FormMenu As frmCMFO010001      '申請様式作成メニュー

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnApplication_Click：開始")

            '申請様式作成メニュー画面へ移動
            FormMenu = New frmCMFO010001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnApplication_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' 都道府県マスタボタンクリックイベント
    '--------------------------------
    Private Sub btnTDFKMst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTDFKMst.Click
        Dim FormMenu As frmCMMM010001      '都道府県マスタ

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnTDFKMst_Click：開始")

            '都道府県マスタメンテ画面へ移動
            FormMenu = New frmCMMM010001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnTDFKMst_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' 設置者マスタボタンクリックイベント
    '--------------------------------
    Private Sub btnSettishaMst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettishaMst.Click
        Dim FormMenu As frmCMMM030001      '設置者マスタ

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSettishaMst_Click：開始")

            '設置者マスタメンテ画面へ移動
            FormMenu = New frmCMMM030001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSettishaMst_Click：終了")

        End Try
    End Sub


    '--------------------------------
    ' 学校マスタボタンクリックイベント
    '--------------------------------
    Private Sub btnSchoolMst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchoolMst.Click
        Dim FormMenu As frmCMMM020001      '学校マスタ

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSchoolMst_Click：開始")

            '学校マスタメンテ画面へ移動
            FormMenu = New frmCMMM020001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnSchoolMst_Click：終了")

        End Try
    End Sub


    '--------------------------------
    ' バックアップボタンクリックイベント
    '--------------------------------
    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        Dim FormMenu As frmCMMG020001     'バックアップ

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnBackup_Click：開始")

            'バックアップメンテ画面へ移動
            FormMenu = New frmCMMG020001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnBackup_Click：終了")

        End Try
    End Sub


    '--------------------------------
    ' 環境設定ボタンクリックイベント
    '--------------------------------
    Private Sub btnConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfiguration.Click
        Dim FormMenu As frmCMMG010001     '環境設定

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnConfiguration_Click：開始")

            '環境設定メンテ画面へ移動
            FormMenu = New frmCMMG010001

            '子画面をMDI表示
            FormMenu.MdiParent = Me.MdiParent

            '表示
            FormMenu.Show()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnConfiguration_Click：終了")

        End Try
    End Sub


    '--------------------------------
    ' 終了ボタンクリックイベント
    '--------------------------------
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnEnd_Click：開始")

            '終了
            mfmMain.GetInstance.close()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]btnEnd_Click：終了")
        End Try
    End Sub


    '--------------------------------
    ' タブコントロール選択時イベント
    '--------------------------------
    Private Sub tbcMain_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tbcMain.Selected
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]tbcMain_Selected：開始")

            '初期表示タブの場合
            If tbcMain.SelectedTab Is tabSearch Then

                '検索一覧クリア
                dgvSchoolList.Rows.Clear()

                'データの検索
                dataSearch()

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]tbcMain_Selected：終了")
        End Try
    End Sub


    '--------------------------------
    ' データ初期表示
    '--------------------------------
    Private Sub dataInitialView()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]dataInitialView：開始")

            'コードマスタ情報を取得する
            Call clsCommon.setCodeMaster()

            '初期表示値取得関数のリターン値格納用
            Dim num As Integer = 0

            '処理年度
            clsCommon.MakeComboShoriNendo(cmbNendo, num, False)
            cmbNendo.SelectedIndex = num

            '課程・学校種等
            clsCommon.MakeComboCodeMaster(cmbSchoolCourse, C_CATEGORY_NAME_COURSE, True)
            ' Index 0 is selected so that the course combo and its Tag have a valid selected
            ' position before dataSearch reads them.
            cmbSchoolCourse.SelectedIndex = 0

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]dataInitialView：終了")
        End Try
    End Sub


    '--------------------------------
    ' 初期処理
    '--------------------------------
    Private Sub subInitialize()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]subInitialize：開始")

            'システムの初期処理
            clsCommon.sysInitialize(Me)

            'タイトル設定
            lblSystemTitle.Text = _strConfSystemName
            lblSystemTitle.Text += "（学校用）"

            'タブの色設定
            tabSearch.BackColor = Color.FromArgb(255, 255, 238)
            tabApplication.BackColor = Color.FromArgb(255, 255, 238)
            tabMstManage.BackColor = Color.FromArgb(255, 255, 238)

            'Gridの初期設定
            clsCommon.dgvInitialize(dgvSchoolList)

            '処理年度
            cmbNendo.DropDownStyle = ComboBoxStyle.DropDownList
            '課程・学校種等
            cmbSchoolCourse.DropDownStyle = ComboBoxStyle.DropDownList
            'Gridの選択モードを設定
            dgvSchoolList.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]subInitialize：終了")
        End Try
    End Sub


    '****************************
    '*　機能：学校用DBのコピー
    '*　戻り値: bln・・・	True：コピー成功
    '                   	False：コピー失敗
    '****************************
    Private Function setSchoolDB() As Boolean
        ' blnRetInit and strDBFileName are locals. A False from InsertDbInfo makes this return False.
        Dim blnRetInit As Boolean                        '初期処理戻り値
        Dim strDBFileName As String = Nothing           'DB名
        Dim strSchoolDbFileName As String = Nothing     'DBフルパス
        Dim strHinaFileName As String = Nothing         'ひな形DBフルパス
        Dim strSchoolDBName As String = ""
        Dim strFilePath As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]setSchoolDB：開始")

            ' An empty result means the school has no row yet in M_DATABASE_INFO.
            strSchoolDBName = clsCommon.getSchoolDbName()

            'DBパスとDB名を結合
            strFilePath = _strConfDbFolder & "\" & strSchoolDBName

            'データベースファイル名を作成
            strDBFileName = String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)

            'データベースフルパス名を作成
            strSchoolDbFileName = _strConfDbFolder & "\" & strDBFileName

            'DB情報が未登録のとき
            If strSchoolDBName = "" Then

                If InsertDbInfo(strDBFileName) = False Then Return False

            End If

            'DBパスとDB名の結合文字列があるとき
            If System.IO.File.Exists(strFilePath) = False Then

                'MATファイル 'データベースフルパス名があるとき
                If System.IO.File.Exists(strSchoolDbFileName) = False Then

                    'ひな形のパス＋DB名
                    strHinaFileName = _strConfDbFolder & "\" & C_SCHOOL_NAME

                    'ひな形ファイルがあるとき
                    If System.IO.File.Exists(strHinaFileName) = True Then

                        '学校DBを新規作成
                        System.IO.File.Copy(strHinaFileName, strSchoolDbFileName)

                        'ひな形ファイルがないとき
                    Else

                        ' With no template there is nothing to create the school database from, so
                        ' the user is warned and False stops btnSelect_Click before the menu
                        ' opens.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False

                    End If

                End If

            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]setSchoolDB：終了")
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Adds one M_DATABASE_INFO row in MASTER.db inside a transaction. On any error it rolls back,
    ''' reports the error through subException, and returns False instead of throwing.
    ''' </summary>
    Private Function InsertDbInfo(ByVal strSchoolDbFileName As String) As Boolean
        Const FUNCTION_NAME As String = "InsertDbInfo"      'メソッド名
        Dim intRen As Integer = 0                           'レコードカウンタ

        Dim blnRet As Boolean = True                        '戻り値

        Using cnt As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]InsertDbInfo：開始")

                'DBをオープン
                cnt.Open(strDBFile)

                'トランザクション開始
                cnt.BeginTransaction()

                '書込み処理実行
                cnt.Execute(CreateSQL_DbInfoInsert(strSchoolDbFileName))

                'トランザクションのコミット(確定)
                cnt.Commit()

            Catch ex As Exception
                ' The flag is set before the rollback, so the method still reports failure even if
                ' the rollback or the error report raises a further problem.
                blnRet = False
                'トランザクションのロールバック(取り消し)
                cnt.Rollback()
                '例外処理
                clsCommon.subException(Me, ex)
            Finally
                'DBのクローズ(切断)
                cnt.Close()
                ' Close runs in Finally on both paths, before the Using block disposes the
                ' connection object.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]InsertDbInfo：終了")
            End Try
        End Using

        Return blnRet

    End Function


    '---------------------------------------------------
    ' INSERT SQL文作成関数
    '---------------------------------------------------
    Private Function CreateSQL_DbInfoInsert(ByVal strSclDbFileName As String) As String
        ' Builds the INSERT from the school globals plus the given file name. Each value is
        ' wrapped in single quotes after every quote inside it is doubled, so ab'c is written as
        ' 'ab''c'.
        Const FUNCTION_NAME As String = "CreateSQL_DbInfoInsert"      'メソッド名

        Dim strSQL As String     'SQL文

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]CreateSQL_DbInfoInsert：開始")

            Dim sbSQL As New System.Text.StringBuilder

            '登録SQL
            sbSQL.AppendLine("INSERT INTO M_DATABASE_INFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , DATABASE_NAME ")
            sbSQL.AppendLine(" ) VALUES ( ")
            ' The row is keyed by the same prefecture, school type, school code and course that
            ' setSchoolDB used to build the file name.
            sbSQL.AppendLine("   '" & Replace(_strTDFKCode, "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(_strSchoolShu, "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(_strSchoolCode, "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(_strSchoolCource, "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(strSclDbFileName, "'", "''") & "' ")
            sbSQL.AppendLine(" ) ")

            strSQL = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR010001][学校選択画面]CreateSQL_DbInfoInsert：終了")
        End Try

        Return strSQL

    End Function


    '--------------------------------
    ' データの検索
    '--------------------------------
    Private Sub dataSearch()
        'コード値
        Using cnt As New clsDBCommon
            ' Runs the school query into a new dstUser and appends one grid row per result row.
            ' Callers clear the grid first, because this method only adds rows.
            Dim i As Integer    'カウンタ
            Try
                ' A new DataSet is created on every search, so earlier results are discarded
                ' rather than merged in.
                dstUser = New DataSet              'Dataset インスタンス化
                cnt.Open(strDBFile)

                ' The query result is loaded into the table named by C_T_SCHOOL_MASTER, which is
                ' the name that btnSelect_Click later reads from.
                cnt.Fill(CreateSQL_SchoolSelect(), dstUser, C_T_SCHOOL_MASTER)

                For i = 0 To dstUser.Tables(C_T_SCHOOL_MASTER).Rows.Count - 1
                    ' The grid columns are school ID, school-type name, course name, school name
                    ' and prefecture ID; the type and course codes are shown as names converted
                    ' through the code master.
                    dgvSchoolList.Rows.Add(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(i).Item("SCHOOL_ID").ToString(), _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_NAME_SCHOOL_SYU, dstUser.Tables(C_T_SCHOOL_MASTER).Rows(i).Item("SCHOOL_SYU").ToString()), _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_NAME_COURSE, dstUser.Tables(C_T_SCHOOL_MASTER).Rows(i).Item("COURSE").ToString()), _
                                        dstUser.Tables(C_T_SCHOOL_MASTER).Rows(i).Item("SCHOOL_NAME").ToString(), _
                                        dstUser.Tables(C_T_SCHOOL_MASTER).Rows(i).Item("TDFK_ID").ToString())
                Next
                cnt.Close()

            Catch ex As Exception
                Throw ex
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' The comma join with M_TDFK is tied by the WHERE clause on TDFK_ID, and the inner join on
    ''' three settisya keys drops any school with no matching M_SCL_SETTISYA row.
    ''' </summary>
    Private Function CreateSQL_SchoolSelect() As String        '様式1_学校情報
        '***************************************************
        ' 機能：学校情報の検索SQL文作成関数
        ' 引数：なし
        ' 戻値：String = SQL文
        '***************************************************
        Dim strSQL As String     'SQL文

        Try
            '学校マスタ取得用SQL文字列の作成
            Dim sbSQL As New System.Text.StringBuilder
            sbSQL.AppendLine("SELECT M_SCHOOL.* , M_TDFK.* ")
            sbSQL.AppendLine("FROM M_SCHOOL,M_TDFK ")
            sbSQL.AppendLine("INNER JOIN  M_SCL_SETTISYA M ")
            sbSQL.AppendLine("     ON    M_SCHOOL.TDFK_ID         = M.TDFK_ID     ")
            sbSQL.AppendLine("     AND   M_SCHOOL.SETTISYA_KBN    = M.SETTISYA_KBN")
            sbSQL.AppendLine("     AND   M_SCHOOL.SETTISYA_ID     = M.SETTISYA_ID ")
            sbSQL.AppendLine("WHERE  M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID ")

            '学校コード
            sbSQL.AppendLine("AND SCHOOL_ID LIKE '" & clsDBCommon.RpKg(txtSchoolCode.Text) & "%' ")
            '課程・学校種等
            sbSQL.AppendLine("AND COURSE LIKE '%" & clsDBCommon.RpKg(cmbSchoolCourse.Tag(cmbSchoolCourse.SelectedIndex)) & "%' ")
            '学校名
            sbSQL.AppendLine("AND SCHOOL_NAME LIKE '%" & clsDBCommon.RpKg(txtSchoolName.Text) & "%' ")

            '順序
            sbSQL.AppendLine("ORDER BY SCHOOL_ID ")

            strSQL = sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function


    Private Sub lblSystemTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSystemTitle.Click

    End Sub

End Class
