''' <summary>
''' 申請・審査状況確認
''' </summary>
''' <remarks></remarks>
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
''' <summary>
''' Lists the rows of T_STATE_MANAGE for the current school and course from the school database
''' file, filtered by year, processing category and status, and exports the listed rows to CSV. The
''' constructor builds the database path, and the Load handler fills the three filter combo boxes.
''' Each combo box keeps an ArrayList in Tag whose entries line up index by index with Items, and
''' the SQL filters are built from these Tag codes. InitMakeTable must run before any search or
''' clear, because it creates g_dstData with an empty T_STATE_MANAGE table taken from the database
''' schema. A search clears that table, fills it through DataSearch, and setDataGridView copies it
''' into dgvList. CSV export reads the grid rather than the DataSet.
''' </summary>
Public Class frmPRSS080001

    'フォームID
    Private Const FRM_ID As String = "frmPRSS080001"

    'フォーム名
    Private Const FRM_NAME As String = "申請・審査状況確認"

    'DBTYPEマスタ
    Private Const C_CATEGORY_SYORI_KBN As String = "変更届"

    ''' <summary>
    ''' Used both to fill cmbStatus and to turn STATUS codes into display names in setDataGridView.
    ''' subInit removes codes "1" and "3" from the combo box, so they can't be chosen as a filter,
    ''' but rows with those codes still appear when no status is selected.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "申請ステータス"

    '対象テーブル
    Private g_dstData As DataSet
    ''' <summary>
    ''' Declared without a type, so it is an Object holding the path set in the constructor. Every
    ''' database access on this form (schema, year list and search) opens this one file.
    ''' </summary>
    Private g_strSchoolFile

#Region "初期化処理"
    ''' <summary>
    ''' 「コンストラクタ」
    ''' </summary>
    Public Sub New()
        'DBパス再設定
        g_strSchoolFile = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", _
                                                                    clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

        ' この呼び、InitializeComponentプロシージャの呼び出しに 
        ' デザイナーで必須。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
#End Region

    ''' <summary>
    ''' The order matters: subInit fills the combo boxes first, and InitMakeTable then creates
    ''' g_dstData. If any step throws, subException handles it here, and g_dstData can stay Nothing,
    ''' which makes later Search or Clear clicks fail inside their own handlers.
    ''' </summary>
    Private Sub frmPRSS080001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRSS080001_Load：開始", Nothing)

            '初期処理
            Call subInit()

            'システム初期化処理
            Call clsCommon.sysInitialize(Me)

            'テーブル作成
            Call InitMakeTable()

        Catch ex As Exception
            '例外対応処理
            Call clsCommon.subException(Me, ex)

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRSS080001_Load：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Closes only when the user answers OK. The default button is Cancel, so pressing Enter keeps
    ''' the form open.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            '閉じるボタン処理メッセージ表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If

        Catch ex As Exception
            '例外対応処理
            Call clsCommon.subException(Me, ex)

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The progress bar is shown before the confirmation dialog and is hidden in Finally, whether
    ''' the user cancels, the search succeeds or an exception occurs.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSearch_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '検索ボタンをクリックされたところ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データグリッドビューのクリアー
                dgvList.Rows.Clear()

                ' DataSet.Clear empties every table, so Fill starts from an empty T_STATE_MANAGE
                ' table instead of adding rows to the previous result.
                g_dstData.Clear()
                ' Leaves the emptied table with no pending row changes before it is refilled.
                g_dstData.AcceptChanges()

                'SQL文を実行して、DataBase(SQLite)に格納されている情報を収集
                DataSearch(g_dstData)

                ' Looks up the table by the name it got in InitMakeTable. With zero rows the grid
                ' stays empty, because it was cleared above, and only MSG_003 is shown.
                If g_dstData.Tables("T_STATE_MANAGE").Rows.Count > 0 Then
                    'データグリッドビューへ画面表示情報を設定
                    Call setDataGridView()
                Else
                    '該当データのないことをユーザーに通知
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

            End If

        Catch ex As Exception
            '例外対応処理
            Call clsCommon.subException(Me, ex)

        Finally
            'プログレスバー非表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSearch_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resets both the data and the filters, but only after the user confirms with OK.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClear_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データグリッドビューのクリアー
                g_dstData.Clear()
                ' Clearing g_dstData as well as the grid keeps the two consistent until the next
                ' search.
                g_dstData.AcceptChanges()

                dgvList.Rows.Clear()

                '検索条件をクリア
                cmbNendo.SelectedIndex = 0
                ' Index 0 of cmbNendo is the blank entry added by MakeComboNendo with an empty
                ' tag, so selecting it drops the year filter. CreateSQL_SelectStateManage treats
                ' an empty tag in any of the three combo boxes as "no filter".
                cmbSyoriKbn.SelectedIndex = 0
                cmbStatus.SelectedIndex = 0

            End If

        Catch ex As Exception
            '例外対応処理
            Call clsCommon.subException(Me, ex)

        Finally
            'プログレスバー非表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClear_Click：終了", Nothing)

        End Try
    End Sub

    Private Sub btnCsvOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click

        ' This variable is passed to funcMakeCSVFileName and used afterwards as the file name
        ' prefix, so that call is expected to fill it through its parameter.
        Dim strSerialNum As String = Nothing
        Dim strCsvFileName As String = Nothing
        Dim strCsvFilePath As String = Nothing

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvOut_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'データグリッドビューの件数を確認
            If Me.dgvList.Rows.Count > 0 Then

                ' The export uses the rows currently in the grid, so it reflects the last search,
                ' not the current combo box selections. Example path:
                ' CsvOutFolder\00_学校情報\<serial>_search-ShinseiShinsaJokyo.csv.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    'CSVファイル名を生成するための文字列取得
                    clsCsvCommon.funcMakeCSVFileName(strSerialNum)

                    'CSVファイル名生成
                    strCsvFileName = strSerialNum & "_search-ShinseiShinsaJokyo.csv"

                    '格納フォルダパス
                    strCsvFilePath = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")

                    '出力先パス生成
                    strCsvFilePath = System.IO.Path.Combine(strCsvFilePath, strCsvFileName)

                    'データグリッドビューから、CSV形式でファイルを生成(In:データグリッドビュー out:csvファイル)
                    clsCsvCommon.OutputCsvFromDataGridView(strCsvFilePath, Me.dgvList, True, False)

                    '処理終了メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

            Else
                '該当データのないことをユーザーに通知
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            'ファイル出力処理にて失敗が発生
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            '例外対応処理
            Call clsCommon.subException(Me, ex)

        Finally
            'プログレスバー非表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            ' The Catch above shows MSG_006 before subException runs, so any failure in this
            ' handler is reported to the user as an output failure, including one that happens
            ' while the file name is built.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvOut_Click：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Exceptions are rethrown to the Load handler, which reports them, so a failure here stops
        ' the rest of the load sequence.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '画面最大表示サイズで表示
            Me.WindowState = FormWindowState.Maximized

            '画面表示の初期化処理
            Call clsCommon.dgvInitialize(dgvList, 1)

            '学校名称設定
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '処理区分コードマスタ設定
            Call clsCommon.MakeComboCodeMaster(cmbSyoriKbn, C_CATEGORY_SYORI_KBN, True)

            '申請ステータスコードマスタ設定
            Call clsCommon.MakeComboCodeMaster(cmbStatus, C_CATEGORY_STATUS, True)

            '年度コードマスタ設定
            Call MakeComboNendo(cmbNendo)

            'ステータスコンボボックスの選択項目から"未処理","却下"の処理区分を除去
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "1"))
            ' Items and Tag must lose matching entries, or the index used in
            ' CreateSQL_SelectStateManage would pick the wrong code. Example: Tag "", "1", "2",
            ' "3", "4" becomes "", "2", "4", and index 2 then yields "4". ArrayList.Remove deletes
            ' only the first match and does nothing if the value is absent.
            CType(cmbStatus.Tag, ArrayList).Remove("1")
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "3"))
            ' The same paired removal is done for code "3". Both removals happen before
            ' SelectedIndex is set to 0, so index 0 still holds whatever entry the combo box
            ' started with.
            CType(cmbStatus.Tag, ArrayList).Remove("3")

            '年度を先頭項目にする（コンボボックス）
            cmbNendo.SelectedIndex = 0
            '処理区分を先頭項目にする（コンボボックス）
            cmbSyoriKbn.SelectedIndex = 0
            'ステータスを先頭項目にする（コンボボックス）
            cmbStatus.SelectedIndex = 0


        Catch ex As Exception
            '例外スロー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)

        End Try
    End Sub


    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        ' Rethrows to the Load handler. If this fails, g_dstData may exist without its table.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：開始", Nothing)

            '対象テーブル

            '申請
            g_dstData = New DataSet()

            ' Taking the schema from the database makes the columns match what Fill returns later.
            ' The returned table must be named T_STATE_MANAGE, because DataSearch, btnSearch_Click
            ' and setDataGridView look it up by that name.
            Dim tbl As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")

            ' After this line g_dstData holds exactly one table, which is reused and cleared for
            ' every search.
            g_dstData.Tables.Add(tbl)

        Catch ex As Exception
            '例外スロー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    '''DBから検索して申請・審査状況情報を取得する
    ''' </summary>
    ''' <param name="p_dstData">取得データの格納用データセット（参照渡し）</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet)

        ' The Using block disposes the connection object even when Fill throws. Close in Finally
        ' also releases the file.
        Using db As New clsDBCommon

            ' The SQL is built at the moment of the call, so it uses the combo box selections that
            ' are current when the user confirms the search.
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始", Nothing)

                'データベースオープン処理
                Call db.Open(g_strSchoolFile)

                'データセット作成
                Call db.Fill(CreateSQL_SelectStateManage(), p_dstData.Tables("T_STATE_MANAGE"))

            Catch ex As Exception
                '例外スロー
                Throw ex

            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' データグリッドビューに表示情報を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' Rebuilds the grid from g_dstData. The argument order in Rows.Add must match dgvList's
        ' column order: year, created, updated, serial number, category name, status name, modify
        ' count, application CSV name and review CSV name.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            ' Loop index over the table rows. An empty table skips the loop, leaving the grid
            ' empty.
            Dim i As Integer

            'データグリッドビュークリア
            Me.dgvList.Rows.Clear()

            'スクロールバー非表示(高速化)
            Me.dgvList.ScrollBars = ScrollBars.None

            ' Scroll bars are turned off while the rows are added and turned back on after the
            ' loop.
            With g_dstData.Tables("T_STATE_MANAGE")

                For i = 0 To .Rows.Count - 1

                    ' TARGET_YEAR is shown as a Japanese era year. SYORI_KBN and STATUS are
                    ' trimmed before the code master lookup, matching the Trim used in the WHERE
                    ' clause, so codes stored with padding still resolve to their names.
                    Me.dgvList.Rows.Add(clsWarekiCommon.str2YyWareki(.Rows(i)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo), _
                                        .Rows(i)("CREATE_DATE").ToString, _
                                        .Rows(i)("UPDATE_DATE").ToString, _
                                        .Rows(i)("SERIAL_NUMBER").ToString, _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_SYORI_KBN, Trim(.Rows(i)("SYORI_KBN").ToString)), _
                                        clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, Trim(.Rows(i)("STATUS").ToString)), _
                                        .Rows(i)("MODIFY_TIMES").ToString, _
                                        .Rows(i)("SHINSEI_CSV_FILE_NAME").ToString, _
                                        .Rows(i)("SHINSA_CSV_FILE_NAME").ToString)

                Next

                'スクロールバー表示
                Me.dgvList.ScrollBars = ScrollBars.Both

            End With

        Catch ex As Exception
            '例外対応処理
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 生成した年度一覧をコンボボックスに設定する
    ''' </summary>
    ''' <returns>年度一覧（※Nothing有り）</returns>
    ''' <remarks></remarks>
    Private Function MakeComboNendo(ByRef cmbBoxObj As Object) As ArrayList

        ' cmbBoxObj is typed Object, so Items and Tag are reached by late binding. tagList becomes
        ' the combo box's Tag and stays aligned with Items.
        Dim tagList As New ArrayList
        Dim dtb As DataTable
        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]MakeComboNendo：開始", Nothing)

                '無効選択項目設定
                cmbBoxObj.Items.Add(String.Empty)
                ' A blank item at index 0 with an empty tag means "all years". It is added even
                ' when the table holds no years, so index 0 always exists.
                tagList.Add("")
                'データベースオープン処理
                dtb = New DataTable()
                ' Opens the same school file used for the search. Close in Finally runs even if
                ' the query fails.
                db.Open(g_strSchoolFile)
                'データセット作成
                db.Fill(CreateSQL_SelDistinctNendo_StateManage(), dtb)
                Dim i As Integer
                ' With no rows, the combo box keeps only the blank item.
                If dtb.Rows.Count > 0 Then
                    For i = 0 To dtb.Rows.Count - 1

                        ' The text shows the era form of the year, while the tag keeps the raw
                        ' TARGET_YEAR value, so the search compares the stored value and not the
                        ' display text.
                        cmbBoxObj.Items.Add(clsWarekiCommon.str2YyWareki(dtb(i)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo))
                        tagList.Add(dtb(i)("TARGET_YEAR").ToString)

                    Next

                End If

                ' Tag is assigned only after every year is added. If an exception occurs earlier,
                ' Tag is not set.
                cmbBoxObj.Tag = tagList

                dtb.Clear()
                dtb = Nothing

            Catch ex As Exception
                '例外スロー
                Throw ex
            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]MakeComboNendo：終了", Nothing)
            End Try
        End Using
        ' The same list is returned, but subInit ignores the return value.
        Return tagList
    End Function

    ''' <summary>
    ''' T_STATE_MANAGEに登録済みの年度一覧を取得するSQL文生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelDistinctNendo_StateManage() As String

        ' Offers only the years that exist in T_STATE_MANAGE for the current prefecture, school
        ' type, school and course, the same four keys the search uses.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_SelDistinctNendo_StateManage：開始", Nothing)

            Dim strSQL As New StringBuilder

            'SELECT
            strSQL.AppendLine("SELECT DISTINCT")
            strSQL.AppendLine("     TARGET_YEAR ")

            'FROM
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_STATE_MANAGE ")

            'WHERE
            strSQL.AppendLine("WHERE ")
            ' Single quotes are doubled so a value can't end the SQL string literal. Example: O'K
            ' becomes 'O''K'.
            strSQL.AppendLine("     TDFK_ID ='" & Replace(clsDefine._strTDFKCode, "'", "''") & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU ='" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID ='" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            strSQL.AppendLine("     AND COURSE ='" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")

            'ORDER BY
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     TARGET_YEAR ")


            CreateSQL_SelDistinctNendo_StateManage = strSQL.ToString

        Catch ex As Exception
            '例外スロー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_SelDistinctNendo_StateManage：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' 検索ボタンクリック時にT_STATE_MANAGEから申請・審査状況を取得するSQL文生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectStateManage() As String

        ' Combines the fixed school and course conditions with optional filters. With all three
        ' combo boxes on their blank entries, only the four fixed conditions apply.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_SelectStateManage：開始", Nothing)

            Dim strSQL As New StringBuilder

            'SELECT
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     * ")

            'FROM
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_STATE_MANAGE ")

            'WHERE
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("     TDFK_ID ='" & Replace(clsDefine._strTDFKCode, "'", "''") & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU ='" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID ='" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            strSQL.AppendLine("     AND COURSE ='" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")


            '年度
            If Not String.IsNullOrEmpty(cmbNendo.Tag(cmbNendo.SelectedIndex)) Then
                strSQL.AppendLine("AND (TARGET_YEAR = '" & Replace(CStr(cmbNendo.Tag(cmbNendo.SelectedIndex)), "'", "''") & "')")
            End If

            '処理区分
            If Not String.IsNullOrEmpty(Me.cmbSyoriKbn.Tag(Me.cmbSyoriKbn.SelectedIndex)) Then
                ' The column is trimmed so that padded stored codes equal the tag value taken from
                ' the code master.
                strSQL.AppendLine("AND (Trim(SYORI_KBN) = '" & Replace(CStr(Me.cmbSyoriKbn.Tag(Me.cmbSyoriKbn.SelectedIndex)), "'", "''") & "')")
            End If

            'ステータス
            If Not String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) Then
                ' Only statuses left in the combo box after subInit's removals can be used as this
                ' filter.
                strSQL.AppendLine("AND (Trim(STATUS) = '" & Replace(CStr(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)), "'", "''") & "')")
            End If

            'ORDER BY
            strSQL.AppendLine("ORDER BY ")
            ' Rows come back ordered by SERIAL_NUMBER, and setDataGridView keeps that order in the
            ' grid.
            strSQL.AppendLine("     SERIAL_NUMBER ")


            CreateSQL_SelectStateManage = strSQL.ToString


        Catch ex As Exception
            '例外スロー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_SelectStateManage：終了", Nothing)

        End Try

    End Function


End Class
