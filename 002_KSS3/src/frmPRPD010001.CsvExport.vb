' Supports the income-status review screen. SubInit loads the limit master rows and resets the
' labels, inputs and legend colors. btnDecide_Click confirms with the user, validates the grid
' rows and the two document-number boxes, builds the output file name and saves through
' DataInsert, then refreshes the row statuses (SetStatus), the grid and the display mode.
' OutputCsvFile turns the shared g_dstData tables into CSV lines: header lines first, then for
' each application row a type "1" detail line and any type "2" group lines. It reads
' g_drGendoMaster (set in SubInit) and g_strCSVFullFileName (set in btnDecide_Click), so both must
' be filled before it runs.
Imports System.IO

Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

    '=========================================================================
    '      定数/変数定義
    '=========================================================================


    '=========================================================================
    ' 機能      : CSVファイルを出力する
    '
    ' 返り値    :
    '
    ' 機能説明  : CSVファイルを出力する
    '
    ' 備考      :
    '=========================================================================
    Private Sub OutputCsvFile()
        ' The Finally block writes the end trace on success and on failure, and any exception then
        ' goes to the caller.
        Try
            'CSVファイルを出力するログをファイルへ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]OutputCsvFile：開始", Nothing)

            ' arCSVData gathers every output line as an object array, while arCsvGData is a buffer
            ' reused for one line at a time.
            Dim arCSVData As New ArrayList
            Dim arCsvGData As New ArrayList
            Dim CsvLine As String

            arCsvGData.Clear()
            arCSVData.Clear()

            ' Header lines come first and replace the list; CDate throws if the certificate-day
            ' picker text is not a valid date.
            arCSVData = clsCsvCommon.getCsvHeaderInfoArray(g_strOutCsvName, CDate(dtpCertificateDay.Text), clsDefine._intShoriNendo, g_intSchoolSerialNo, g_intModifyNo)

            Dim shinsaSyunyu() As DataRow
            Dim jksdaitryo() As DataRow
            ' Each application row can add one detail line plus one line per matching group row.
            For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                '収入状況データ 
                jksdaitryo = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drShinseiInfo("CERTIFICATION_ID") & "' ")
                ' Base rows are matched by certification ID only, but income rows need both ID and
                ' serial number; only element 0 of each result is used below.
                shinsaSyunyu = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & drShinseiInfo("CERTIFICATION_ID") & "' AND SERIAL_NUMBER = " & drShinseiInfo("SERIAL_NUMBER"))

                ' The type "1" line is written only when both lookups found rows, but the group
                ' lines below are written either way.
                If jksdaitryo.Length <> 0 AndAlso shinsaSyunyu.Length <> 0 Then
                    arCsvGData.Add("1")
                    arCsvGData.Add(clsDefine._strSchoolCode)
                    arCsvGData.Add(jksdaitryo(0)("CERTIFICATION_ID"))

                    ' The serial number comes from JUKYU_SERIAL_NUMBER when it is non-zero,
                    ' otherwise from SERIAL_NUMBER; for example JUKYU 0 and SERIAL 3 give "3",
                    ' while JUKYU 5 gives "5".
                    If drShinseiInfo("JUKYU_SERIAL_NUMBER") = 0 Then
                        arCsvGData.Add(drShinseiInfo("SERIAL_NUMBER").ToString)  '通し番号
                    Else
                        arCsvGData.Add(drShinseiInfo("JUKYU_SERIAL_NUMBER").ToString)  '通し番号
                    End If

                    arCsvGData.Add(jksdaitryo(0)("CREDIT_FLAG"))
                    arCsvGData.Add(jksdaitryo(0)("REGISTER_ID"))
                    arCsvGData.Add(jksdaitryo(0)("NAME"))
                    arCsvGData.Add(jksdaitryo(0)("NAME_KANA"))
                    arCsvGData.Add(jksdaitryo(0)("CERTIFICATE_STATUS").ToString)   '認定状況
                    arCsvGData.Add(drShinseiInfo("REASON").ToString)  '差止認定事由
                    arCsvGData.Add(drShinseiInfo("SETVALUE10").ToString)  '認定審査通知書発送日
                    ' The decision date is filled in only for status "2" or "11" and is written as
                    ' yyyy/MM/dd; an empty DECIDE_DAY for these statuses would fail the Date
                    ' conversion.
                    If jksdaitryo(0)("CERTIFICATE_STATUS") = "2" OrElse jksdaitryo(0)("CERTIFICATE_STATUS") = "11" Then
                        arCsvGData.Add(Format(CType(drShinseiInfo("DECIDE_DAY").ToString, Date), "yyyy/MM/dd")) '認定取消・認定差し止め・不認定決定日
                    Else
                        arCsvGData.Add("")   '認定取消・認定差し止め・不認定決定日

                    End If

                    arCsvGData.Add(clsCommon.cnvDateTime(jksdaitryo(0)("BIRTHDAY")))

                    arCsvGData.Add(jksdaitryo(0)("ADDRESS"))
                    arCsvGData.Add(jksdaitryo(0)("COURSE"))
                    arCsvGData.Add(clsCommon.cnvDateTime(jksdaitryo(0)("APPLY_DAY")))

                    arCsvGData.Add(clsCommon.cnvDateTime(drShinseiInfo("START_YM")))

                    arCsvGData.Add(jksdaitryo(0)("CREDIT_UNIT_FEES"))
                    arCsvGData.Add(jksdaitryo(0)("CREDIT_REDUCE_FEES"))
                    ' The unit, month and year limits come from row 0 of g_drGendoMaster, which
                    ' throws if SubInit loaded no rows.
                    arCsvGData.Add(g_drGendoMaster(0)("UNIT_GENDO"))
                    arCsvGData.Add(jksdaitryo(0)("CREDIT_REGISTER_UNITS"))
                    arCsvGData.Add(jksdaitryo(0)("FEES").ToString)
                    arCsvGData.Add(jksdaitryo(0)("REDUCE_AMOUNT").ToString)
                    arCsvGData.Add(g_drGendoMaster(0)("MONTH_GENDO").ToString)
                    arCsvGData.Add(jksdaitryo(0)("PLAN_PAY_AMOUNT"))
                    arCsvGData.Add(jksdaitryo(0)("ZANKIKAN"))
                    arCsvGData.Add(g_drGendoMaster(0)("YEAR_GENDO_UNITS"))
                    arCsvGData.Add(jksdaitryo(0)("ALL_UNITS"))
                    arCsvGData.Add(shinsaSyunyu(0)("SHINSEI_SHINAI_FLG"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_1_KAKUNIN"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_1_INCOME"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_1_INCOME_2"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_2_KAKUNIN"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_2_INCOME"))
                    arCsvGData.Add(shinsaSyunyu(0)("GUARDIAN_2_INCOME_2"))
                    arCsvGData.Add(shinsaSyunyu(0)("KASAN_KBN"))
                    arCsvGData.Add(drShinseiInfo("BIKOU").ToString)   '所得制限該当時特記事項


                    'CSV1行分のデータ配列をメンバーに追加
                    arCSVData.Add(arCsvGData.ToArray)
                    arCsvGData.Clear()
                End If

                Dim GroupInfo() As DataRow
                ' Group rows are matched on certification ID alone, and each one becomes a
                ' seven-field line tagged "2".
                GroupInfo = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & drShinseiInfo("CERTIFICATION_ID") & "' ")

                For Each row As DataRow In GroupInfo
                    arCsvGData.Add("2")
                    arCsvGData.Add(row("CERTIFICATION_ID"))
                    arCsvGData.Add(row("GROUP_NAME"))
                    arCsvGData.Add(row("UNITS"))
                    arCsvGData.Add(clsCommon.cnvDateTime(row("START_YM")))
                    arCsvGData.Add(row("REGISTER_KIKAN"))
                    arCsvGData.Add(row("BIKOU"))
                    arCSVData.Add(arCsvGData.ToArray)
                    arCsvGData.Clear()
                Next
            Next

            'ファイル保存先フォルダの存在チェック
            If clsCommon.funcCheckFolder(g_strOutputPath) = False Then
                Exit Sub
            End If

            CsvLine = Path.Combine(g_strOutputPath, g_strCSVFullFileName)
            ' The file name set by btnDecide_Click is joined to the output folder.
            clsCsvCommon.OutputCSV(CsvLine, arCSVData, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            'CSVファイルを出力するログをファイルへ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]OutputCsvFile：終了", Nothing)

        End Try
    End Sub

    '=========================================================================
    '機能:決定ボタンを押下すると呼ばれる処理
    '
    '引数:なし
    '    
    '返り値:なし
    '
    '機能説明:決定ボタンを押下すると呼ばれる処理
    '
    '備考:
    '=========================================================================
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnDecide_Click：開始", Nothing)

            ' The progress display is shown before the confirmation dialog and hidden in Finally,
            ' so every Exit Sub path below also hides it.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel, which is the default button, skips all validation and saving.
            If clsMsgCommon.funcShowMsgQuestion(
                                clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'ファイル保存先フォルダの存在チェック
                If clsCommon.funcCheckFolder(g_strOutputPath) = False Then
                    Exit Sub
                End If

                For Each drGridView As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' An application row with kubun "01" and SETVALUE "99" must have a reason; the
                    ' first such row stops processing and its certification ID is shown in the
                    ' warning.
                    If drGridView("CURRENT_APPLY_KUBUN") = "01" AndAlso drGridView("SETVALUE") = "99" AndAlso drGridView("REASON").ToString = "" Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", drGridView("CERTIFICATION_ID").ToString, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                Next

                ' Or evaluates both conditions, and Trim makes text that is only spaces count as
                ' empty.
                If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then

                    '未入力の場合、エラーメッセージを表示する
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可、差止）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Exit Sub
                End If

                If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then

                    '未入力の場合、エラーメッセージを表示する
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可、所得制限）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Exit Sub
                End If

                ' Each document number is limited to 40 bytes by CheckByteCount, and the message
                ' text comes from the clsCsvCommon message set.
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    'バイト数オーバーエラーメッセージ
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可、差止）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Exit Sub
                End If

                If clsCommon.CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                    'バイト数オーバーエラーメッセージ
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可、所得制限）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Exit Sub
                End If

                ' Saving stops if any text control on the form contains a tab character.
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    Exit Sub
                End If

                'CSVファイル名を作成
                clsCsvCommon.funcMakeCSVFileName(g_strOutCsvName)
                '書き出すCSVファイル名を作成
                g_strCSVFullFileName = g_strOutCsvName & "_A-16.csv"

                ' The mode is set to decide before saving; if the insert fails, the method exits
                ' without calling SetDisplayMode.
                g_intDispMode = enDispMode.eDecide

                'データベースを更新
                If DataInsert() = True Then
                    'INSERT成功の場合
                    g_arReportsParam(4) = g_intSchoolSerialNo

                    'ステータスを更新
                    SetStatus()

                    'データグリッドビューの再表示
                    SetDataGridView()
                Else
                    ' A failed insert shows an error and leaves the data and grid as they were
                    ' before the save.
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' If no application rows remain, the form falls back to default mode instead of
                ' decide mode.
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                    g_intDispMode = enDispMode.eDefault
                End If

                'データがある場合の表示モードを設定する
                SetDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            ' Exceptions are reported here rather than rethrown, so a failure does not escape the
            ' click handler.
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]btnDecide_Click：終了", Nothing)

        End Try
    End Sub

    '=========================================================================
    '機能:初期化処理
    '       
    '引数:なし
    '
    '返り値:
    '
    '機能説明:初期表示を行う。
    '
    '備考:
    '=========================================================================
    Private Sub SubInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SubInit：開始", Nothing)


            ' The limit master is chosen by school type and course, and OutputCsvFile later reads
            ' its first row.
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            '最大表示にする
            Me.WindowState = FormWindowState.Maximized
            'ヘッダー部分の設定
            lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            'テキストボックス
            txtCBunSyoNoOk.Clear()
            txtCBunSyoNoNg.Clear()
            ' Both date pickers are cleared through their Text property.
            dtpCertificateDay.Text = ""
            dtpNoticeDay.Text = ""

            'デザイン設定------------------------------
            row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            ' Each legend label uses the same fore and back color, so it shows as a solid swatch:
            ' row1 for the list color, row2 for warning, row3 for temporary and row4 for error.
            row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle

            row2.ForeColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BackColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BorderStyle = BorderStyle.FixedSingle

            row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle

            row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle
            '------------------------------------------

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SubInit：終了", Nothing)
        End Try
    End Sub


    '=========================================================================
    ' 機能     : データグリッドの行のステータスを更新する
    '
    ' 返り値   : 
    '
    ' 機能説明 : データグリッドの行のステータスを更新する
    '
    ' 備考     : 
    '=========================================================================
    Private Sub SetStatus()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetStatus：開始", Nothing)

            ' The row is declared as Object, so the Item calls and comparisons below are
            ' late-bound and use VB string and number conversion.
            Dim row As Object
            Dim newWhere As String
            Dim kbn() As DataRow

            ' This method sets status codes 1, 2 and 4; an existing 3 is kept only in the branches
            ' that would otherwise set 1.
            For Each row In g_dstData.Tables("T_SHINSEIINFO").Rows
                '認可の場合
                If row.Item("CURRENT_APPLY_KUBUN") = "01" Then
                    Select Case row.item("SETVALUE")
                        Case "2"
                            If row.Item("DGV_STATUS") <> 3 Then
                                row.Item("DGV_STATUS") = 1
                            End If

                        Case "99"
                            row.Item("DGV_STATUS") = 4

                        Case Else
                            row.Item("DGV_STATUS") = 4
                    End Select
                Else
                    '取消　差止　の場合
                    'jkSdaitryoSyunyu検索条件の組み立て
                    newWhere = "CERTIFICATION_ID = '" & row.Item("CERTIFICATION_ID").ToString & "' AND SERIAL_NUMBER = " & row.Item("SERIAL_NUMBER").ToString

                    ' If no income row matches, kbn(0) throws and the exception goes to the
                    ' caller.
                    kbn = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select(newWhere)

                    'データがあります
                    Select Case kbn(0)("KASAN_KBN")

                        ' The mapping is "1" to 4, "2" to "5" to 1 unless already 3, "99" to 2,
                        ' and anything else to 4. For example, KASAN_KBN "3" with status 3 stays
                        ' 3, while with status 0 it becomes 1.
                        Case "1"
                            row.Item("DGV_STATUS") = 4

                        Case "2", "3", "4", "5"
                            If row.Item("DGV_STATUS") <> 3 Then
                                row.Item("DGV_STATUS") = 1
                            End If

                        Case "99"
                            row.Item("DGV_STATUS") = 2

                        Case Else
                            row.Item("DGV_STATUS") = 4

                    End Select

                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001][収入状況審査画面]SetStatus：終了", Nothing)
        End Try

    End Sub

End Class
