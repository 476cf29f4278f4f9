''' <summary>
''' 審査、支給状況検索
''' </summary>
''' <remarks></remarks>
Option Explicit On

Imports System.Text
Imports Microsoft.VisualBasic
''' <summary>
''' 学校から届いた申請（T_SHINSEIINFO）ごとに、申請の審査ステータスと受給者の資格ステータス、
''' 申請年度の月別支給状況（T_JKSDAITYO_STATE）を一覧表示し、一覧をCSVに出力する。
''' 検索は設定中の都道府県・学校種・学校・課程の T_STATE_MANAGE に限る。
''' </summary>
Public Class frmPRSS040001

    'フォームID
    Private Const FRM_ID As String = "frmPRSS040001"

    'フォーム名
    Private Const FRM_NAME As String = "審査、支給状況検索"

    'コードマスタカテゴリ（申請区分）
    Private Const C_CATEGORY_SYORI_KBN As String = "変更届"

    'コードマスタカテゴリ（審査ステータス）
    Private Const C_CATEGORY_SHINSEI_STATUS As String = "申請ステータス"

    'コードマスタカテゴリ（資格・支給ステータス）
    Private Const C_CATEGORY_STATUS As String = "ステータス"

    '検索結果テーブル名
    Private Const C_TABLE_RESULT As String = "SHINSA_SHIKYU_JOKYO"

    '対象テーブル
    Private g_dstData As DataSet

    ''' <summary>
    ''' 学校DBファイルパス
    ''' </summary>
    Private g_strSchoolFile As String

#Region "初期化処理"
    ''' <summary>
    ''' 「コンストラクタ」
    ''' </summary>
    Public Sub New()
        'DBパス設定
        g_strSchoolFile = clsCommon.getSchoolFilePath()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    Private Sub frmPRSS040001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs subInit, then clsCommon.sysInitialize, then InitMakeTable. g_dstData, which
        ' the search and clear buttons use, is assigned only in InitMakeTable, so those buttons
        ' depend on Load having reached that step. Any exception goes to clsCommon.subException
        ' instead of escaping the Load event.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRSS040001_Load：開始", Nothing)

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
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRSS040001_Load：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            '閉じるボタン処理メッセージ表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' The form closes only on OK. Button2, which is Cancel, is the default, so
                ' pressing Enter leaves the form open.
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
    ''' 検索ボタン
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Try
            ' The progress bar is shown before the confirmation. The Finally block hides it on
            ' every exit, including Cancel and exceptions.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSearch_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データグリッドビューのクリアー
                dgvList.Rows.Clear()

                '前回の検索結果をクリア
                g_dstData.Clear()
                ' Clear removes the rows but keeps the result table and its columns, so the next
                ' fill goes into the same table. AcceptChanges then commits the emptied state
                ' before the new rows arrive.
                g_dstData.AcceptChanges()

                'DBから審査、支給状況を取得
                DataSearch(g_dstData)

                ' A search that finds nothing shows only MSG_003. The grid was already cleared
                ' above, so earlier results never stay on screen after an empty search.
                If g_dstData.Tables(C_TABLE_RESULT).Rows.Count > 0 Then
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
    ''' クリアボタン
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        Try
            ' This follows the same pattern as search: the progress bar is shown first, and
            ' Finally hides it whether the user confirms, cancels or an exception occurs.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClear_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データグリッドビューのクリアー
                g_dstData.Clear()
                g_dstData.AcceptChanges()

                ' The conditions go back to index 0 after the data is emptied. For cmbNendo that
                ' is the blank entry from MakeComboNendo, whose tag is an empty string, so the
                ' next search adds no year condition.
                dgvList.Rows.Clear()

                '検索条件をクリア
                cmbNendo.SelectedIndex = 0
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

    ''' <summary>
    ''' CSV出力ボタン
    ''' </summary>
    Private Sub btnCsvOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click

        ' The text returned in strSerialNum by clsCsvCommon.funcMakeCSVFileName becomes the file
        ' name prefix. The result is <CSV output
        ' folder>\00_学校情報\<serial>_search-ShinsaShikyuJokyo.csv.
        Dim strSerialNum As String = Nothing
        Dim strCsvFileName As String = Nothing
        Dim strCsvFilePath As String = Nothing

        ' Any exception in this block, including one from the dialogs, first shows MSG_006 as an
        ' output failure and then goes to clsCommon.subException.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvOut_Click：開始", Nothing)

            'プログレスバー表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'データグリッドビューの件数を確認
            If Me.dgvList.Rows.Count > 0 Then

                ' The check reads the grid, not g_dstData, so output is possible only after a
                ' search that displayed rows. The file is written from the grid's display text,
                ' such as era years and code names, rather than from raw database values.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    'CSVファイル名を生成するための文字列取得
                    clsCsvCommon.funcMakeCSVFileName(strSerialNum)

                    'CSVファイル名生成
                    strCsvFileName = strSerialNum & "_search-ShinsaShikyuJokyo.csv"

                    '格納フォルダパス
                    strCsvFilePath = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")

                    '出力先パス生成
                    strCsvFilePath = System.IO.Path.Combine(strCsvFilePath, strCsvFileName)

                    'データグリッドビューから、CSV形式でファイルを生成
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

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvOut_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Private Sub subInit()
        Try
            ' Column index 4 is the fifth value each row receives in setDataGridView, the name.
            ' Freezing it also freezes every column to its left, so year through name stay visible
            ' while the twelve monthly columns scroll.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '画面最大表示サイズで表示
            Me.WindowState = FormWindowState.Maximized

            '画面表示の初期化処理
            Call clsCommon.dgvInitialize(dgvList, 1)

            '登録番号・氏名までを固定表示
            dgvList.Columns(4).Frozen = True

            '学校名称設定
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '申請区分コードマスタ設定
            Call clsCommon.MakeComboCodeMaster(cmbSyoriKbn, C_CATEGORY_SYORI_KBN, True)

            '審査ステータスコードマスタ設定
            Call clsCommon.MakeComboCodeMaster(cmbStatus, C_CATEGORY_SHINSEI_STATUS, True)

            '年度設定
            Call MakeComboNendo(cmbNendo)

            '各コンボボックスを先頭項目（空白）にする
            cmbNendo.SelectedIndex = 0
            ' All three combos start at index 0. CreateSQL_SelectShinsaShikyu reads each combo's
            ' Tag at SelectedIndex, so a valid selection must exist before any search.
            cmbSyoriKbn.SelectedIndex = 0
            cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            ' Errors are rethrown to frmPRSS040001_Load, whose Catch reports them. The other
            ' helpers below use the same pattern.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    Private Sub InitMakeTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：開始", Nothing)

            ' Any earlier DataSet is replaced. DataSearch, setDataGridView and btnSearch_Click all
            ' look the table up by C_TABLE_RESULT, so the name used here must match theirs.
            g_dstData = New DataSet()

            '検索結果テーブル（列は検索時に作成）
            g_dstData.Tables.Add(New DataTable(C_TABLE_RESULT))

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' DBから検索して審査、支給状況を取得する
    ''' </summary>
    ''' <param name="p_dstData">取得データの格納用データセット（参照渡し）</param>
    Private Sub DataSearch(ByRef p_dstData As DataSet)

        ' CreateSQL_SelectShinsaShikyu fills this dictionary with the school keys and any chosen
        ' filters. The same dictionary is then passed to FillParam, so every @name in the SQL text
        ' has a value.
        Dim dicParam As New Dictionary(Of String, Object)

        ' db.Close runs in Finally after success or failure, and the Using block disposes the
        ' object after that.
        Using db As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始", Nothing)

                'データベースオープン処理
                Call db.Open(g_strSchoolFile)

                'データセット作成
                Dim strSQL As String = CreateSQL_SelectShinsaShikyu(dicParam)
                ' Rows are loaded into the result table that already exists inside the DataSet
                ' passed in, which is the table btnSearch_Click counts and setDataGridView reads.
                Call db.FillParam(strSQL, p_dstData.Tables(C_TABLE_RESULT), dicParam)

            Catch ex As Exception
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
    Private Sub setDataGridView()

        ' Each result row becomes 22 grid values: ten fixed columns followed by twelve monthly
        ' states. The grid's columns must follow this same order.
        Dim aryRowData As ArrayList
        Dim strStartYm As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            'データグリッドビュークリア
            Me.dgvList.Rows.Clear()

            'スクロールバー非表示(高速化)
            Me.dgvList.ScrollBars = ScrollBars.None

            ' Scroll bars were turned off before this loop and are turned back on only after it.
            ' If the loop throws, they stay off.
            With g_dstData.Tables(C_TABLE_RESULT)

                For i As Integer = 0 To .Rows.Count - 1

                    '開始年月（ダミー開始年月は空白）
                    strStartYm = .Rows(i)("START_YM").ToString
                    ' A start month equal to clsDefine.DUMMY_START_YM is shown blank. The dummy
                    ' value is turned into a Date and back into text so it compares in the same
                    ' format ToString gives the field. AndAlso skips the comparison when
                    ' CheckSetValue rejects the value.
                    If clsCommon.CheckSetValue(strStartYm) AndAlso strStartYm = CDate(clsDefine.DUMMY_START_YM).ToString Then
                        strStartYm = ""
                    End If

                    aryRowData = New ArrayList
                    ' The year uses the same clsWarekiCommon conversion as the items of the year
                    ' combo, so the grid and the combo show years the same way.
                    aryRowData.Add(clsWarekiCommon.str2YyWareki(.Rows(i)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo))
                    aryRowData.Add(.Rows(i)("SERIAL_NUMBER").ToString)
                    ' Codes are trimmed before the code master lookup, which matches the Trim
                    ' applied to APPLY_KUBUN and STATUS in the SQL filters.
                    aryRowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_SYORI_KBN, Trim(.Rows(i)("APPLY_KUBUN").ToString)))
                    aryRowData.Add(.Rows(i)("CERTIFICATION_ID").ToString)
                    aryRowData.Add(.Rows(i)("NAME").ToString)
                    aryRowData.Add(.Rows(i)("NAME_KANA").ToString)
                    aryRowData.Add(clsCommon.cnvDateTime(.Rows(i)("APPLY_DAY").ToString))
                    aryRowData.Add(clsCommon.cnvDateYearMonth(strStartYm))
                    aryRowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_STATUS, Trim(.Rows(i)("STATUS").ToString)))
                    aryRowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, Trim(.Rows(i)("CERTIFICATE_STATUS").ToString)))

                    '月別支給状況（4月～3月）
                    For n As Integer = 1 To 12
                        ' Monthly states are not trimmed. When the LEFT JOIN found no
                        ' T_JKSDAITYO_STATE row for the year, each JUKYU_STATE value is DBNull and
                        ' ToString yields an empty string.
                        aryRowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, .Rows(i)("JUKYU_STATE_" & n.ToString).ToString))
                    Next

                    ' ToArray returns an Object array whose items fill the row's cells by
                    ' position.
                    Me.dgvList.Rows.Add(aryRowData.ToArray())
                Next

            End With

            'スクロールバー表示
            Me.dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 生成した年度一覧をコンボボックスに設定する
    ''' </summary>
    ''' <returns>年度一覧</returns>
    Private Function MakeComboNendo(ByVal cmbBoxObj As ComboBox) As ArrayList

        ' tagList runs parallel to the combo items: entry i holds the raw TARGET_YEAR for item i.
        ' For example, with two distinct years stored, the combo gets three items and the tags are
        ' "", then year 1, then year 2.
        Dim tagList As New ArrayList
        Dim dtb As New DataTable
        Dim dicParam As New Dictionary(Of String, Object)

        Using db As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]MakeComboNendo：開始", Nothing)

                '無効選択項目設定（年度条件なし）
                cmbBoxObj.Items.Add(String.Empty)
                ' The blank item and its empty tag sit at index 0. This is what makes
                ' SelectedIndex 0 mean no year filter in CreateSQL_SelectShinsaShikyu.
                tagList.Add("")

                'データベースオープン処理
                db.Open(g_strSchoolFile)

                'データセット作成
                Dim strSQL As String = CreateSQL_SelDistinctNendo_StateManage(dicParam)
                db.FillParam(strSQL, dtb, dicParam)

                For i As Integer = 0 To dtb.Rows.Count - 1
                    ' The item shows the era year, while the tag keeps the stored value that the
                    ' SQL compares against @TARGET_YEAR.
                    cmbBoxObj.Items.Add(clsWarekiCommon.str2YyWareki(dtb.Rows(i)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo))
                    tagList.Add(dtb.Rows(i)("TARGET_YEAR").ToString)
                Next

                ' The Tag is set only after the loop finishes. CreateSQL_SelectShinsaShikyu
                ' indexes it late-bound by SelectedIndex.
                cmbBoxObj.Tag = tagList

            Catch ex As Exception
                Throw ex
            Finally
                db.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]MakeComboNendo：終了", Nothing)
            End Try
        End Using

        ' The list returned is the same object assigned to cmbBoxObj.Tag.
        Return tagList
    End Function

    ''' <summary>
    ''' 学校の条件（WHERE句）とパラメータを設定する
    ''' </summary>
    Private Sub AppendWhereSchool(ByRef sb As StringBuilder, ByRef dicParam As Dictionary(Of String, Object))
        ' Both SQL builders call this right after FROM. Every optional filter that follows begins
        ' with AND, so those filters must be appended after this call.
        sb.AppendLine("WHERE ")
        sb.AppendLine("     T_STATE_MANAGE.TDFK_ID = @TDFK_ID ")
        sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU = @SCHOOL_SYU ")
        sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID = @SCHOOL_ID ")
        sb.AppendLine(" AND T_STATE_MANAGE.COURSE = @COURSE ")
        ' The dictionary indexer overwrites existing keys, so building the SQL again with the same
        ' dictionary does not add duplicate parameters.
        dicParam("@TDFK_ID") = clsDefine._strTDFKCode
        dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
        dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode
        dicParam("@COURSE") = clsDefine._strSchoolCource
    End Sub

    ''' <summary>
    ''' T_STATE_MANAGEに登録済みの年度一覧を取得するSQL文生成
    ''' </summary>
    Private Function CreateSQL_SelDistinctNendo_StateManage(ByRef dicParam As Dictionary(Of String, Object)) As String

        Dim sb As New StringBuilder

        ' DISTINCT with ascending ORDER BY gives one combo item per year, oldest first, limited to
        ' the current school and course.
        sb.AppendLine("SELECT DISTINCT ")
        sb.AppendLine("     T_STATE_MANAGE.TARGET_YEAR ")
        sb.AppendLine("FROM ")
        sb.AppendLine("     T_STATE_MANAGE ")
        AppendWhereSchool(sb, dicParam)
        sb.AppendLine("ORDER BY ")
        sb.AppendLine("     T_STATE_MANAGE.TARGET_YEAR ")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' 検索ボタンクリック時に申請ごとの審査、支給状況を取得するSQL文生成
    ''' </summary>
    Private Function CreateSQL_SelectShinsaShikyu(ByRef dicParam As Dictionary(Of String, Object)) As String

        Dim sb As New StringBuilder

        'SELECT
        sb.AppendLine("SELECT ")
        ' These column names, and the JUKYU_STATE columns below, are the names setDataGridView
        ' reads by name. Renaming any of them here breaks the grid fill.
        sb.AppendLine("     T_STATE_MANAGE.TARGET_YEAR ")
        sb.AppendLine("    ,T_STATE_MANAGE.SERIAL_NUMBER ")
        sb.AppendLine("    ,T_SHINSEIINFO.APPLY_KUBUN ")
        sb.AppendLine("    ,T_SHINSEIINFO.CERTIFICATION_ID ")
        sb.AppendLine("    ,T_JKSDAITYO_BASE.NAME ")
        sb.AppendLine("    ,T_JKSDAITYO_BASE.NAME_KANA ")
        sb.AppendLine("    ,T_SHINSEIINFO.APPLY_DAY ")
        sb.AppendLine("    ,T_SHINSEIINFO.START_YM ")
        sb.AppendLine("    ,T_SHINSEIINFO.STATUS ")
        sb.AppendLine("    ,T_JKSDAITYO_BASE.CERTIFICATE_STATUS ")
        For n As Integer = 1 To 12
            ' This produces JUKYU_STATE_1 through JUKYU_STATE_12, the same names setDataGridView
            ' rebuilds with its own 1-to-12 loop.
            sb.AppendLine("    ,T_JKSDAITYO_STATE.JUKYU_STATE_" & n.ToString & " ")
        Next

        'FROM（申請→申請者の台帳→申請年度の受給状態）
        sb.AppendLine("FROM ")
        ' Applications link to the school record through SCHOOL_SERIAL_NUMBER. The INNER JOIN to
        ' T_JKSDAITYO_BASE leaves out any application whose certification ID has no base row.
        sb.AppendLine("     T_STATE_MANAGE ")
        sb.AppendLine("INNER JOIN ")
        sb.AppendLine("     T_SHINSEIINFO ")
        sb.AppendLine(" ON  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
        sb.AppendLine("INNER JOIN ")
        sb.AppendLine("     T_JKSDAITYO_BASE ")
        sb.AppendLine(" ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
        ' The LEFT JOIN keeps an application even when no T_JKSDAITYO_STATE row exists for its
        ' certification ID and year; its monthly values then come back empty.
        sb.AppendLine("LEFT JOIN ")
        sb.AppendLine("     T_JKSDAITYO_STATE ")
        sb.AppendLine(" ON  T_JKSDAITYO_STATE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
        sb.AppendLine(" AND T_JKSDAITYO_STATE.TARGET_YEAR = T_STATE_MANAGE.TARGET_YEAR ")

        'WHERE
        AppendWhereSchool(sb, dicParam)

        '年度
        If Not String.IsNullOrEmpty(cmbNendo.Tag(cmbNendo.SelectedIndex)) Then
            sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR = @TARGET_YEAR ")
            dicParam("@TARGET_YEAR") = CStr(cmbNendo.Tag(cmbNendo.SelectedIndex))
        End If

        '申請区分
        If Not String.IsNullOrEmpty(cmbSyoriKbn.Tag(cmbSyoriKbn.SelectedIndex)) Then
            ' Trim on the column lets stored codes with padding still match the selected code.
            sb.AppendLine(" AND Trim(T_SHINSEIINFO.APPLY_KUBUN) = @APPLY_KUBUN ")
            dicParam("@APPLY_KUBUN") = CStr(cmbSyoriKbn.Tag(cmbSyoriKbn.SelectedIndex))
        End If

        '審査ステータス
        If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
            ' The same Trim rule applies to STATUS as to APPLY_KUBUN above.
            sb.AppendLine(" AND Trim(T_SHINSEIINFO.STATUS) = @STATUS ")
            dicParam("@STATUS") = CStr(cmbStatus.Tag(cmbStatus.SelectedIndex))
        End If

        'ORDER BY
        sb.AppendLine("ORDER BY ")
        ' Rows are grouped by year, then by school serial, then by certification ID. The grid and
        ' the CSV show them in this order.
        sb.AppendLine("     T_STATE_MANAGE.TARGET_YEAR, T_STATE_MANAGE.SERIAL_NUMBER, T_SHINSEIINFO.CERTIFICATION_ID ")

        Return sb.ToString

    End Function

End Class
