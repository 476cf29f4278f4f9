' Lists the schools of the current prefecture from the master database and lets the user pick one
' to work on. On load, the year, school-type and course combos are filled and the list is
' searched. Each search replaces the form-level DataSet dstUser and adds one grid row per result
' row, in the same order. btnSelect_Click relies on that order to read the chosen school's codes
' back by row index, store them as shared values, load the master data, and make sure the school's
' database is registered and present before opening the next form. Most other buttons open another
' MDI child under the same parent.
Imports System.Text

Public Class frmCMSR020001

#Region "変数定義"
    'フォームID
    Const FRM_ID As String = "frmCMSR020001"
    'フォーム名称
    Const FRM_NAME As String = "学校選択画面"

    'マスタDBファイル名称
    Const C_SCHOOL_NAME = "School.db"

    '学校マスタのテーブル名
    Const C_T_SCHOOL_MASTER = "T_SCHOOL_MASTER"
    Const C_T_CODE_MASTER = "T_CODE_MASTER"

    ''' <summary>
    ''' Category keys for the code master. dataInitialView uses them to build the school-type and
    ''' course combos, and dataSearch uses them to turn stored codes into display text for the grid.
    ''' </summary>
    Const C_CATEGORY_COURSE As String = "課程"
    Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"

    ''' <summary>
    ''' Master DB path, built from the configured folder when the form is created. It is declared
    ''' without a type, so it is an Object, and dataSearch and InsertDbInfo convert it with CType
    ''' before opening it.
    ''' </summary>
    Private strDBFile = _strConfDbFolder + "\MASTER.db"
    ''' <summary>
    ''' Holds the rows of the last search under the table name C_T_SCHOOL_MASTER. Row N of that
    ''' table is the source of grid row N. btnClear_Click clears only the grid, so this keeps the
    ''' previous results until the next search.
    ''' </summary>
    Private dstUser As DataSet

#End Region
#Region "イベント："

    '処理概要：フォームロード時処理。初期表示情報を登録する
    '引数　　：なし
    '戻り値　：なし
    Private Sub frmCMSR020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' dataInitialView must run before dataSearch, because the search SQL reads the combos'
        ' SelectedIndex and Tag values. Clearing the grid first matters because dataSearch only
        ' adds rows.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]frmCMSR020001_Load：開始")

            '都道府県名
            lblTDFKName.Text = "都道府県名：" + _strTDFKName

            '初期表示データ設定
            dataInitialView()

            'フォーム初期設定
            subInitialize()

            '学校情報一覧の初期化
            dgvSchoolList.Rows.Clear()

            '学校情報一覧の表示
            dataSearch()

        Catch ex As System.Exception
            ' Errors during load go to subException with this form rather than being rethrown,
            ' unlike the search, clear and select handlers.
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]frmCMSR020001_Load：終了")
        End Try
    End Sub

    '処理概要：「終了」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnEnd_Click：開始")

            ' Closes the main window through mfmMain.GetInstance, not just this form.
            mfmMain.GetInstance.close()

        Catch ex As System.Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnEnd_Click：終了")

        End Try
    End Sub

    '処理概要：「検索」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSearch_Click：開始")

            '学校情報一覧の初期化
            dgvSchoolList.Rows.Clear()

            '学校情報一覧の表示
            dataSearch()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSearch_Click：終了")

        End Try
    End Sub

    '処理概要：「クリア」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnClear_Click：開始")

            '入力項目のクリア
            txtSchoolCode.Clear()
            txtSchoolName.Clear()
            ' Index 0 is the first entry that dataInitialView built into each combo, so clearing
            ' restores the same filter values the form starts with.
            cmbSchoolShu.SelectedIndex = 0
            cmbSchoolCourse.SelectedIndex = 0

            '学校情報一覧の初期化
            dgvSchoolList.Rows.Clear()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnClear_Click：終了")

        End Try
    End Sub

    '処理概要：「学校選択」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSelect_Click：開始")

            ' With no current cell, for example after Clear has emptied the grid, warning MSG_001
            ' is shown and nothing is selected.
            If IsNothing(dgvSchoolList.CurrentCell) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"))
                Exit Sub
            End If

            ' The grid row index is used directly as the dstUser row index. Selecting the third
            ' grid row gives RowIndex 2 and reads dstUser row 2, so the grid order must stay the
            ' same as the DataTable order that dataSearch filled.
            Dim intIndex As Integer = dgvSchoolList.CurrentCell.RowIndex

            If intIndex <> -1 Then

                Dim strNendo As String = cmbNendo.Text
                ' Raw code values are taken from the DataSet, not from the grid, because the grid
                ' shows converted display text for school type and course.
                Dim strSCHOOL_ID As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intIndex).Item("SCHOOL_ID"), String)
                Dim strSCHOOL_SYU As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intIndex).Item("SCHOOL_SYU"), String)
                Dim strCOURSE As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intIndex).Item("COURSE"), String)
                Dim strSCHOOL_NAME As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intIndex).Item("SCHOOL_NAME"), String)
                Dim strTDFK_ID As String = CType(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intIndex).Item("TDFK_ID"), String)

                ' Passes the year text and, converted with CInt, the year's Tag entry at the
                ' selected index. The debug lines below log the shared values as they stand after
                ' this call.
                Call subSetCommonInfo(strNendo, strSCHOOL_ID, strSCHOOL_SYU, strCOURSE, strSCHOOL_NAME, strTDFK_ID, CInt(cmbNendo.Tag(cmbNendo.SelectedIndex)))

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]処理年度：" + _strShoriNendo)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]都道府県コード：" + _strTDFKCode)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]学校コード：" + _strSchoolCode)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]学校種：" + _strSchoolShu)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]課程：" + _strSchoolCource)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]学校名：" + _strSchoolName)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & "]学校DBファイルパス：" + getSchoolFilePath)

                '都道府県マスタの取得
                Call setTDFKMaster()
                '設置者マスタの取得
                Call setSettishaMaster()
                '学校マスタの取得
                Call setSchoolMaster()
                'ユーザーマスタの取得
                Call setUserMaster()
                '設定マスタの取得
                Call setSetteiMaster()
                '制限値マスタの取得
                Call setGendoMaster()
                '所得制限額マスタの取得
                Call setSyotokuGendoMaster()
                '様式種別マスタの取得
                Call setReportMaster()
                ' Must follow subSetCommonInfo, because setSchoolDB builds the school DB file name
                ' from the shared prefecture, school-type and school codes. On False, no next form
                ' is opened.
                If setSchoolDB() Then

                    'テーブルの存在チェック
                    If Not funcCheckTable(chkSchTables, getSchoolFilePath, 1) Then
                        ' If the table check or the column check below fails, the handler leaves
                        ' without opening the next form; the Finally block still resets the cursor
                        ' and logs.
                        Exit Sub
                    End If
                    'カラムの存在チェック
                    If Not funcCheckTableField(chkSchTableFields, getSchoolFilePath, 1) Then
                        Exit Sub
                    End If

                    Dim frmJIDO As frmCMCM020001

                    ' The next form joins the same MDI parent as a sibling, and this selection
                    ' form stays open.
                    frmJIDO = New frmCMCM020001
                    frmJIDO.MdiParent = Me.MdiParent
                    frmJIDO.Show()

                End If

            Else
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"))
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit path, including the Exit Sub branches above.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSelect_Click：終了")

        End Try
    End Sub

    '処理概要：「様式出力」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnApplication_Click(sender As System.Object, e As System.EventArgs) Handles btnApplication.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnApplication_Click：開始")

            ' Opens the output form whether or not a school has been selected.
            Dim frmJIDO As frmCMFO010001

            frmJIDO = New frmCMFO010001
            frmJIDO.MdiParent = Me.MdiParent
            frmJIDO.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnApplication_Click：終了")

        End Try
    End Sub

    '処理概要：「都道府県マスタ」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：Nothing()
    Private Sub btnTDFKMst_Click(sender As System.Object, e As System.EventArgs) Handles btnTDFKMst.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnTDFKMst_Click：開始")

            ' This handler and the other master, backup and configuration handlers below differ
            ' only in which form they create and show under the same MDI parent.
            Dim frmTDFKMST As frmCMMM010001

            frmTDFKMST = New frmCMMM010001
            frmTDFKMST.MdiParent = Me.MdiParent
            frmTDFKMST.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnTDFKMst_Click：終了")

        End Try
    End Sub

    '処理概要：「設置者マスタ」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnSettishaMst_Click(sender As System.Object, e As System.EventArgs) Handles btnSettishaMst.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSettishaMst_Click：開始")

            Dim frmSettishaMST As frmCMMM030001

            frmSettishaMST = New frmCMMM030001
            frmSettishaMST.MdiParent = Me.MdiParent
            frmSettishaMST.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSettishaMst_Click：終了")

        End Try
    End Sub

    '処理概要：「学校マスタ」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnSchoolMst_Click(sender As System.Object, e As System.EventArgs) Handles btnSchoolMst.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSchoolMst_Click：開始")

            Dim frmSchoolMST As frmCMMM020001

            frmSchoolMST = New frmCMMM020001
            frmSchoolMST.MdiParent = Me.MdiParent
            frmSchoolMST.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnSchoolMst_Click：終了")

        End Try
    End Sub

    '処理概要：「バックアップ」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnBackup_Click(sender As System.Object, e As System.EventArgs) Handles btnBackup.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnBackup_Click：開始")

            Dim frmBackup As frmCMMG020001

            frmBackup = New frmCMMG020001
            frmBackup.MdiParent = Me.MdiParent
            frmBackup.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnBackup_Click：終了")

        End Try
    End Sub

    '処理概要：「環境設定」クリックイベント
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：なし
    Private Sub btnConfiguration_Click(sender As System.Object, e As System.EventArgs) Handles btnConfiguration.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnConfiguration_Click：開始")

            Dim frmKankyouSettei As frmCMMG010001

            frmKankyouSettei = New frmCMMG010001
            frmKankyouSettei.MdiParent = Me.MdiParent
            frmKankyouSettei.Show()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]btnConfiguration_Click：終了")

        End Try
    End Sub

    '処理概要：タブ押下時処理。学校情報一覧の表示を行なう
    '引数　　：object 送信元, EventArgs イベントデータ
    '戻り値　：Nothing()
    Private Sub tbcMain_Selected(sender As System.Object, e As System.Windows.Forms.TabControlEventArgs) Handles tbcMain.Selected
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]tbcMain_Selected：開始")

            ' Only the search tab triggers a refresh, using whatever search inputs are current.
            If tbcMain.SelectedTab Is tbcKensakuShori Then

                '学校情報一覧の初期化
                dgvSchoolList.Rows.Clear()

                '学校情報一覧の表示
                dataSearch()

            End If

        Catch ex As System.Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]tbcMain_Selected：終了")

        End Try
    End Sub

#End Region

#Region "処理"
    '処理概要：画面上の項目の初期化
    '引数　　：なし
    '戻り値　：なし
    Private Sub subInitialize()

        ' Called before the settings below, so the title, colours and styles set after it take
        ' effect last.
        Call clsCommon.sysInitialize(Me)

        'タイトル見出し
        lblSystemTitle.Text = _strConfSystemName
        ' Adds a suffix meaning "for prefectures" to the configured system name.
        lblSystemTitle.Text += "（都道府県用）"

        ' The tab control and its three pages share the light cream colour RGB(255, 255, 238).
        tbcMain.BackColor = Color.FromArgb(255, 255, 238)

        tbcMstKannri.BackColor = Color.FromArgb(255, 255, 238)
        tbcKensakuShori.BackColor = Color.FromArgb(255, 255, 238)
        tbcShinseisho.BackColor = Color.FromArgb(255, 255, 238)

        Call dgvInitialize(dgvSchoolList)
        ' DropDownList stops typed entries, so the selected item is always one the combo builders
        ' created. Both the search SQL and btnSelect_Click index each combo's Tag with that
        ' SelectedIndex.
        cmbNendo.DropDownStyle = ComboBoxStyle.DropDownList
        cmbSchoolShu.DropDownStyle = ComboBoxStyle.DropDownList
        cmbSchoolCourse.DropDownStyle = ComboBoxStyle.DropDownList

        ' Full-row selection means a click on any cell sets CurrentCell in that row, which is what
        ' btnSelect_Click reads.
        dgvSchoolList.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        ' The configuration button is hidden at start-up, so btnConfiguration_Click does not run
        ' from this screen unless the button is shown again.
        btnConfiguration.Hide()

    End Sub

    '処理概要：コンボ初期設定
    '引数　　：なし
    '戻り値　：なし
    Private Sub dataInitialView()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]dataInitialView：開始")

            'コードマスタの取得
            Call setCodeMaster()
            ' setCodeMaster is called before the combos are built from the code master categories.
            ' intIndex goes into MakeComboShoriNendo and is then used as the year combo's selected
            ' index.
            Dim intIndex As Integer = 0
            Call MakeComboShoriNendo(cmbNendo, intIndex, False)
            cmbNendo.SelectedIndex = intIndex

            Call MakeComboCodeMaster(cmbSchoolShu, C_CATEGORY_SCHOOL_SYU, True)
            Call MakeComboCodeMaster(cmbSchoolCourse, C_CATEGORY_COURSE, True)
            ' Selects the first entry of each combo. Its Tag value is what the search puts inside
            ' LIKE '%...%'.
            cmbSchoolShu.SelectedIndex = 0
            cmbSchoolCourse.SelectedIndex = 0

        Catch ex As System.Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]dataInitialView：終了")

        End Try
    End Sub

    '処理概要：学校情報一覧の検索
    '引数　　：なし
    '戻り値　：なし
    Private Sub dataSearch()

        Dim intLoopCnt As Integer

        Using db As New clsDBCommon()
            Try
                ' A new DataSet on each search discards the previous results. This keeps dstUser
                ' matching the grid, provided the caller has cleared the grid first, as every
                ' caller here does.
                dstUser = New DataSet

                db.Open(CType(strDBFile, String))
                ' The result is stored under the DataSet table name T_SCHOOL_MASTER. The SQL
                ' itself reads M_SCHOOL joined with M_TDFK.
                db.Fill(CType(CreateSQL_SchoolSearch(), String), dstUser, C_T_SCHOOL_MASTER)

                ' With zero results the loop body never runs and the grid stays empty.
                For intLoopCnt = 0 To dstUser.Tables(C_T_SCHOOL_MASTER).Rows.Count - 1

                    ' Grid columns are filled in this order: school ID, school type text, course
                    ' text, school name, prefecture ID. Only the two coded columns go through
                    ' ConvCodeMaster.
                    dgvSchoolList.Rows.Add(dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intLoopCnt).Item("SCHOOL_ID").ToString,
                                           ConvCodeMaster(C_CATEGORY_SCHOOL_SYU, dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intLoopCnt).Item("SCHOOL_SYU").ToString),
                                           ConvCodeMaster(C_CATEGORY_COURSE, dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intLoopCnt).Item("COURSE").ToString),
                                           dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intLoopCnt).Item("SCHOOL_NAME").ToString,
                                           dstUser.Tables(C_T_SCHOOL_MASTER).Rows(intLoopCnt).Item("TDFK_ID").ToString
                                           )

                Next

                ' Closes explicitly on success. On an exception, the Using block still disposes
                ' the connection object before the rethrow reaches the caller.
                db.Close()

            Catch ex As System.Exception
                Throw ex
            End Try

        End Using

    End Sub

    '処理概要：学校選択時、学校DBの設定を行う。
    '　　　　　戻り値がFalseの場合、処理を中止する。
    '引数　　：なし
    '戻り値　：True：処理継続　False：処理中止
    Private Function setSchoolDB()
        ' Declared without a return type, so it returns Object. The caller tests it directly in an
        ' If.
        Dim strSchoolDBFilename As String = Nothing
        Dim strNewSchoolFilePath As String = Nothing
        Dim strSchoolDBFileMasterPath As String = Nothing
        Dim strDBName As String = ""
        Dim strFileName As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]setSchoolDB：開始")

            ' An empty name from getSchoolDbName is treated as no registration for the selected
            ' school, and triggers InsertDbInfo below.
            strDBName = getSchoolDbName()

            ' When strDBName is empty, this becomes the folder path plus a trailing backslash.
            ' File.Exists then returns False, and the code moves on to check the computed file
            ' name.
            strFileName = _strConfDbFolder + "\" + strDBName

            ' The file name joins the prefecture code, school type and school code with no
            ' separator. For example, codes "13", "H" and "001" give "13H001.db".
            strSchoolDBFilename = String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)

            strNewSchoolFilePath = _strConfDbFolder + "\" + strSchoolDBFilename

            If strDBName = "" Then
                'M_DATABASE_INFOにタイトルIDで登録されている場合、そのDBファイルをロードする。
                'M_DATABASE_INFOに該当タイトルIDが存在しない場合、新規登録を行う
                If Not InsertDbInfo(strSchoolDBFilename) Then
                    Return False
                End If
            End If

            'メインDBはきたけど、学校ＤＢはきていない場合新規ＤＢを作成してコピーする。
            If Not System.IO.File.Exists(strFileName) Then
                ' If the registered file is missing but the computed file exists, nothing is
                ' copied and the function returns True.
                If System.IO.File.Exists(strNewSchoolFilePath) Then
                Else
                    strSchoolDBFileMasterPath = _strConfDbFolder + "\" + C_SCHOOL_NAME
                    '学校DBひな形ファイルの存在チェック
                    If System.IO.File.Exists(strSchoolDBFileMasterPath) Then

                        ' Copies without overwrite. This is reached only after File.Exists has
                        ' reported that the target is missing.
                        System.IO.File.Copy(strSchoolDBFileMasterPath, strNewSchoolFilePath)

                    Else
                        ' With no template School.db in the DB folder, warning MSG_002 is shown
                        ' and selection stops.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002"))

                        Return False
                    End If
                End If
            End If

            Return True

        Catch ex As System.Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]setSchoolDB：終了")

        End Try
    End Function

    '処理概要：DB管理テーブルの更新を行う
    '引数　　：String 学校DBファイル名
    '戻り値　：True：正常　False：異常
    Private Function InsertDbInfo(ByVal strSchoolDbFileName As String) As Boolean
        ' Runs a single INSERT in its own transaction. On any failure it rolls back, reports
        ' through subException and returns False, so setSchoolDB stops instead of rethrowing.
        Dim blnRet As Boolean
        Using db As New clsDBCommon()
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]InsertDbInfo：開始")

                blnRet = True

                db.Open(CType(strDBFile, String))
                db.BeginTransaction()

                db.Execute(CreateSQL_DbInfoInsert(strSchoolDbFileName))

                db.Commit()

            Catch ex As System.Exception
                blnRet = False

                db.Rollback()

                subException(Me, ex)

            Finally
                ' Runs on both the commit and rollback paths, before the Using block disposes the
                ' object.
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]InsertDbInfo：終了")

            End Try
        End Using

        Return blnRet
    End Function

    '処理概要：SQL(SELECT)の生成を行う (SchoolSerch)
    '引数　　：なし
    '戻り値　：生成されたSQL(String)
    Private Function CreateSQL_SchoolSearch()
        ' The school code filter is a prefix match: "12" becomes LIKE '12%'. The type, course and
        ' name filters are contains matches: empty text becomes LIKE '%%', which matches every
        ' non-null value.
        Dim strSQL As StringBuilder
        Try
            strSQL = New StringBuilder


            ' Only M_SCHOOL and M_TDFK columns are selected. The LEFT JOIN on M_SCL_SETTISYA adds
            ' no columns to the result set. M_TDFK is restricted by the WHERE clause to the
            ' current prefecture code.
            strSQL.AppendLine("SELECT M_SCHOOL.* , M_TDFK.* ")
            strSQL.AppendLine("FROM M_SCHOOL,M_TDFK ")
            strSQL.AppendLine("LEFT JOIN  M_SCL_SETTISYA M ")
            strSQL.AppendLine("     ON    M_SCHOOL.TDFK_ID         = M.TDFK_ID     ")
            strSQL.AppendLine("     AND   M_SCHOOL.SETTISYA_KBN    = M.SETTISYA_KBN")
            strSQL.AppendLine("     AND   M_SCHOOL.SETTISYA_ID     = M.SETTISYA_ID ")
            strSQL.AppendLine("WHERE  M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID ")
            '都道府県コード
            strSQL.AppendLine("AND M_TDFK.TDFK_ID = '" + _strTDFKCode + "'")

            '学校コード
            strSQL.AppendLine("AND SCHOOL_ID LIKE '" + clsDBCommon.RpKg(txtSchoolCode.Text) + "%' ")

            '学校種
            strSQL.AppendLine("AND SCHOOL_SYU LIKE '%" + clsDBCommon.RpKg(cmbSchoolShu.Tag(cmbSchoolShu.SelectedIndex)) + "%' ")

            '課程
            strSQL.AppendLine("AND COURSE LIKE '%" + clsDBCommon.RpKg(cmbSchoolCourse.Tag(cmbSchoolCourse.SelectedIndex)) + "%' ")

            '学校名
            strSQL.AppendLine("AND SCHOOL_NAME LIKE '%" + clsDBCommon.RpKg(txtSchoolName.Text) + "%' ")

            '並び順
            strSQL.AppendLine("ORDER BY SCHOOL_ID ")

            ' Rows come back ordered by SCHOOL_ID, and this fixes the row order that both the grid
            ' and dstUser share.
            Return strSQL.ToString

        Catch ex As System.Exception
            Throw ex
        Finally
        End Try
    End Function

    '処理概要：SQL(INSERT)の生成を行う (DB管理テーブル)
    '引数　　：String 学校DBファイル名
    '戻り値　：生成されたSQL(String)
    Private Function CreateSQL_DbInfoInsert(ByVal strSclDbFileName As String) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]CreateSQL_DbInfoInsert：開始")


            Dim strSQL As New StringBuilder

            ' Registers the selected school under the shared codes set by subSetCommonInfo.
            ' DATABASE_NAME holds only the file name, and setSchoolDB adds the folder.
            strSQL.AppendLine("INSERT INTO M_DATABASE_INFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , DATABASE_NAME ")
            strSQL.AppendLine(" ) VALUES ( ")
            strSQL.AppendLine("   '" + _strTDFKCode + "' ")               '都道府県コード
            strSQL.AppendLine(" , '" + _strSchoolShu + "' ")               '学校種
            strSQL.AppendLine(" , '" + _strSchoolCode + "' ")              '学校コード
            strSQL.AppendLine(" , '" + _strSchoolCource + "' ")            '課程
            strSQL.AppendLine(" , '" + strSclDbFileName + "' ")            'データベース名
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As System.Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMSR020001][学校選択画面]CreateSQL_DbInfoInsert：終了")

        End Try
    End Function


#End Region

#Region "日付制御"

#End Region

End Class
