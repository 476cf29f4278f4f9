' Drives a confirmation screen for a changed grant application. It loads several database tables
' into one shared DataSet (g_dstData), shows their figures on the form, writes the edited values
' back, and exports a CSV. initMakeTable must run before any other step, because every later
' method looks up tables in g_dstData by name. The usual order is dataSearch, then setDispData,
' then getDispData, then csvFileOut. Figures computed during the search (g_lPreDecideAmount,
' g_lChgApplyAmount, g_iSchoolSerialNo) are kept in form-level fields and read by the later steps.
' dispParts switches which controls can be edited for each screen mode.
Imports System.IO
Imports System.Configuration.ConfigurationManager
Imports GrapeCity.ActiveReports

Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

#Region "定数"
#End Region

#Region "クラス変数"
#End Region

#Region "プライベートメソッド"

    ''' <summary>
    ''' 各入力パーツの使用可否をコントロールする
    ''' パネル（pnlKanendo）配下の部品については一括で制御可否ができる
    ''' </summary>
    ''' <param name="iDispMode">画面モード</param>
    ''' <remarks></remarks>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = enDispMode.eDefault)
        Try
            ' Each mode sets the same six controls. eDefault and eDecide lock every input, eCsvIn
            ' unlocks the inputs and the panel and shows the decide button, and eDisp unlocks the
            ' inputs but keeps the panel locked. A value that matches no case leaves the current
            ' states as they are.
            Select Case iDispMode
                Case enDispMode.eDefault
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    txtDBunsyoNo.Enabled = False
                    dtpDecideDay.Enabled = False
                    dtpNotifyDay.Enabled = False
                    pnlKanendo.Enabled = False

                Case enDispMode.eCsvIn
                    btnDecide.Show()
                    btnFileOut.Hide()
                    txtDBunsyoNo.Enabled = True
                    dtpDecideDay.Enabled = True
                    dtpNotifyDay.Enabled = True
                    pnlKanendo.Enabled = True

                Case enDispMode.eDecide
                    btnDecide.Hide()
                    btnFileOut.Show()
                    txtDBunsyoNo.Enabled = False
                    dtpDecideDay.Enabled = False
                    dtpNotifyDay.Enabled = False
                    pnlKanendo.Enabled = False

                Case enDispMode.eDisp
                    btnDecide.Hide()
                    btnFileOut.Show()
                    txtDBunsyoNo.Enabled = True
                    dtpDecideDay.Enabled = True
                    dtpNotifyDay.Enabled = True
                    pnlKanendo.Enabled = False

            End Select

            ' These three buttons are shown whatever the mode, so they never stay hidden after a
            ' mode change.
            btnCsvIn.Show()
            btnDisp.Show()
            btnClose.Show()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' メンバの変数のテーブルの定義を作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initMakeTable()

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]initMakeTable：開始")

            ' A new DataSet replaces any earlier one, so rows and tables from a previous load are
            ' dropped.
            g_dstData = New DataSet

            ' Each table takes its columns from the live database schema and then gets an extra
            ' decimal ROW_ID column that is not part of the stored table.
            Dim dtStateManage As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtShinseiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtJksDaityoBase As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '申請状況を保持するカラムを追加
            dtJksDaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))


            Dim dtJksDaityoDtl As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJksDaityoDtl.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtKojinKoufuInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKojinKoufuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtKojinKoufuGokeiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKojinKoufuGokeiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtKoufuInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            dtKoufuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtKanendoSikyuInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            dtKanendoSikyuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Other methods reach these tables through g_dstData.Tables("T_...") lookups, so each
            ' table's name must match the name used there.
            g_dstData.Tables.Add(dtStateManage)
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtJksDaityoBase)
            g_dstData.Tables.Add(dtJksDaityoDtl)
            g_dstData.Tables.Add(dtKojinKoufuInfo)
            g_dstData.Tables.Add(dtKojinKoufuGokeiInfo)
            g_dstData.Tables.Add(dtKoufuInfo)
            g_dstData.Tables.Add(dtKanendoSikyuInfo)

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]initMakeTable：終了")

        End Try


    End Sub

    Private Sub clearDispData()
        Try

            ' Clear removes the rows but keeps the table definitions from initMakeTable.
            ' AcceptChanges then leaves no pending row states.
            g_dstData.Clear()
            g_dstData.AcceptChanges()
            txtDBunsyoNo.Text = String.Empty
            Dim dtToday As Date = Date.Today
            ' Both date pickers go back to today rather than to an empty value.
            dtpDecideDay.Value = dtToday
            dtpNotifyDay.Value = dtToday
            dgvCsvIn.Rows.Clear()
            txtStudentNum.Text = String.Empty
            txtStudentNum.Text = String.Empty
            txtPreDecideAmount.Text = String.Empty
            txtKanendoSum.Text = String.Empty
            txtChgApplySum.Text = String.Empty
            txtChgApplyAmount.Text = String.Empty
            txtBalance.Text = String.Empty
            txtBikou.Text = String.Empty

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' データセットの値をもとに画面表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDispData(ByVal iDispMode As Integer)

        Dim lKanendoKingaku As Long = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]setDispData：開始")

            ' Requires at least one row in T_KOUFUINFO and in T_KANENDO_SIKYU_INFO. dataSearch
            ' fills these tables only when T_JKSDAITYO_BASE returned rows, so an empty search
            ' makes these lines throw.
            Dim drKoufuInfo As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            Dim drKanendoSikyuInfo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            ' The STATUS code becomes the display text shown in the grid's second column.
            Dim strDecideFlag As String = clsCommon.ConvCodeMaster(C_CATEGORY_DECIDE_FLAG, drKoufuInfo.Item("STATUS").ToString())

            '申請金額 APPLY_KINGAKU
            Dim lTmpKingaku As Long = 0
            ' g_lChgApplyAmount changes only when APPLY_KINGAKU is set and parses as a whole
            ' number. Otherwise it keeps whatever value it held before this call.
            If clsCommon.CheckSetValue(drKoufuInfo.Item("APPLY_KINGAKU")) _
                           AndAlso Long.TryParse(drKoufuInfo.Item("APPLY_KINGAKU").ToString(), lTmpKingaku) Then
                g_lChgApplyAmount = lTmpKingaku
            End If


            ' On CSV intake the past-year amount shown is the applied amount. In every other mode
            ' it is the decided amount. If the chosen column is empty or not numeric, the amount
            ' stays 0.
            If iDispMode = enDispMode.eCsvIn Then
                '過年度の申請金額をセット
                If clsCommon.CheckSetValue(drKanendoSikyuInfo.Item("APPLY_KINGAKU")) AndAlso Long.TryParse(drKanendoSikyuInfo.Item("APPLY_KINGAKU"), lTmpKingaku) Then
                    lKanendoKingaku = lTmpKingaku
                End If
            Else
                '過年度の決定金額をセット
                If clsCommon.CheckSetValue(drKanendoSikyuInfo.Item("DECIDE_KINGAKU")) AndAlso Long.TryParse(drKanendoSikyuInfo.Item("DECIDE_KINGAKU"), lTmpKingaku) Then
                    lKanendoKingaku = lTmpKingaku
                End If
            End If

            ' Grid row: previous decided amount, change applied amount, past-year amount, their
            ' sum, and the difference from the previous decision. Example: 1,000 previous, 1,200
            ' applied and 300 past-year give a sum of 1,500 and a difference of 500.
            dgvCsvIn.Rows.Add( _
                String.Empty, _
                strDecideFlag, _
                g_lPreDecideAmount, _
                g_lChgApplyAmount, _
                lKanendoKingaku, _
                g_lChgApplyAmount + lKanendoKingaku, _
                g_lChgApplyAmount + lKanendoKingaku - g_lPreDecideAmount)


            ' The saved document number and dates are loaded only in the decide and display modes.
            ' In the other modes the controls keep their current values, which after clearDispData
            ' are empty text and today's date.
            If iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then


                If clsCommon.CheckSetValue(drKoufuInfo.Item("DECIDE_BUNSYO_NO")) Then
                    txtDBunsyoNo.Text = drKoufuInfo.Item("DECIDE_BUNSYO_NO")
                Else
                    txtDBunsyoNo.Text = String.Empty
                End If

                If clsCommon.CheckSetValue(drKoufuInfo.Item("DECIDE_DAY").ToString()) Then
                    dtpDecideDay.Value = CDate(drKoufuInfo.Item("DECIDE_DAY").ToString())
                End If

                ' The notify date is stored in the SETVALUE9 column of the first application-info
                ' row, and is read only if such a row exists.
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                    Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(0)
                    '通知日 NOTIFY_DAY
                    If clsCommon.CheckSetValue(drShinseiInfo.Item("SETVALUE9").ToString()) Then
                        dtpNotifyDay.Value = CDate(drShinseiInfo.Item("SETVALUE9").ToString())
                    End If
                End If
            End If

            '過年度支給金額 KANENDO_KINGAKU
            txtKanendoSum.Text = lKanendoKingaku.ToString("\\#,0;\\-#,0")

            '備考 BIKOU
            If clsCommon.CheckSetValue(drKanendoSikyuInfo.Item("BIKOU")) Then
                txtBikou.Text = drKanendoSikyuInfo.Item("BIKOU")
            End If

            '対象学生数 TARGET_STUDENT_CNT
            txtStudentNum.Text = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString() & "人"

            '前回決定額 PRE_DECIDE_AMOUNT
            txtPreDecideAmount.Text = g_lPreDecideAmount.ToString("\\#,0;\\-#,0")

            '変更申請額 CHG_APPLY_AMOUNT
            txtChgApplyAmount.Text = g_lChgApplyAmount.ToString("\\#,0;\\-#,0")

            '変更申請額合計 CHG_APPLY_SUM
            txtChgApplySum.Text = (g_lChgApplyAmount + lKanendoKingaku).ToString("\\#,0;\\-#,0")

            '差額計 BALANCE
            txtBalance.Text = (g_lChgApplyAmount + lKanendoKingaku - g_lPreDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]setDispData：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 画面の値をもとにデータセットに反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDispData()

        Dim lKanendoDecideKingaku As Long

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]getDispData：開始")

            ' Requires the same single rows that setDispData reads, so this runs only after a
            ' search that found data.
            Dim drKoufuInfo As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            Dim drKanendoSikyuInfo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            '確定文書番号 DECIDE_BUNSYO_NO
            drKoufuInfo.Item("DECIDE_BUNSYO_NO") = txtDBunsyoNo.Text

            '個人交付情報の確定文書番号も更新する
            Dim drKojinKoufuInfo As DataRow
            ' Every personal grant row gets the same document number typed on the screen.
            For Each drKojinKoufuInfo In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                drKojinKoufuInfo.Item("DECIDE_BUNSYO_NO") = txtDBunsyoNo.Text
            Next

            '確定日 DECIDE_DAY
            drKoufuInfo.Item("DECIDE_DAY") = Format(CDate(dtpDecideDay.Text), "yyyy/MM/dd")

            '決定金額 DECIDE_KINGAKU
            '申請金額をコピーする
            drKoufuInfo.Item("DECIDE_KINGAKU") = drKoufuInfo.Item("APPLY_KINGAKU")

            '過年度情報の決定金額をクリア

            drKanendoSikyuInfo.Item("DECIDE_KINGAKU") = Nothing

            '表示している過年度金額が数値の場合にのみ決定金額を設定します。
            If clsCommon.CheckSetValue(txtKanendoSum.Text) Then
                ' Takes the first character of zero in the display format (the prefix), removes it
                ' and all commas, then parses what remains. Example: a displayed prefix plus
                ' "1,234" becomes "1234". A negative amount keeps its minus sign after the prefix
                ' is removed, so "-1234" still parses.
                If Long.TryParse(Replace(Replace(txtKanendoSum.Text, Mid((0).ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty), lKanendoDecideKingaku) Then
                    drKanendoSikyuInfo.Item("DECIDE_KINGAKU") = lKanendoDecideKingaku
                End If
            End If

            '備考 BIKOU
            If clsCommon.CheckSetValue(txtBikou.Text) Then
                drKanendoSikyuInfo.Item("BIKOU") = txtBikou.Text
            Else
                ' An empty remark is written as Nothing rather than as an empty string.
                drKanendoSikyuInfo.Item("BIKOU") = Nothing
            End If

            Dim drShinseiInfo As DataRow
            ' Every application-info row gets the decide date, the notify date in SETVALUE9 and
            ' the document number in SETVALUE10. csvFileOut later reads these from the first row.
            For Each drShinseiInfo In g_dstData.Tables("T_SHINSEIINFO").Rows

                '決定日 DECIDE_DAY
                drShinseiInfo.Item("DECIDE_DAY") = drKoufuInfo.Item("DECIDE_DAY")

                '通知日 NOTIFY_DAY
                drShinseiInfo.Item("SETVALUE9") = Format(CDate(dtpNotifyDay.Text), "yyyy/MM/dd")


                '確定文書番号 DECIDE_BUNSYO_NO
                drShinseiInfo.Item("SETVALUE10") = drKoufuInfo.Item("DECIDE_BUNSYO_NO")

            Next

            ' Marks every row as Unchanged, so the edits above stay in the DataSet but no longer
            ' carry a Modified state.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]getDispData：終了")
        End Try

    End Sub

    ''' <summary>
    ''' データセットにDB情報を反映
    ''' </summary>
    ''' <param name="g_dstData">ADO.NETデータセット</param>
    ''' <remarks></remarks>
    Private Sub dataSearch(ByRef g_dstData As DataSet, ByVal iDispMode As Integer)

        Try
            ' Opens a connection to g_strSchoolFile for the whole search. On any error it rolls
            ' back before rethrowing, and it always closes in Finally.
            Using dbCmn = New clsDBCommon

                Try
                    dbCmn.Open(g_strSchoolFile)

                    ' The parameter shadows the form field of the same name, so the inner overload
                    ' fills whatever DataSet the caller passes in.
                    dataSearch(dbCmn, g_dstData, iDispMode)

                Catch ex As Exception
                    dbCmn.Rollback()
                    Throw ex
                Finally
                    dbCmn.Close()
                End Try

            End Using

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' データセットにDB情報を反映
    ''' </summary>
    ''' <param name="pDbAcr">DBトランザクション</param>
    ''' <param name="dstData">ADO.NETデータセット</param>
    ''' <remarks></remarks>
    Private Sub dataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet, ByVal iDispMode As Integer _
                           )

        Dim iKoufuApplyTimes As Integer = 0
        Dim iTargetApplyTimes As Integer = 1
        Dim dtWork As New DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]dataSearch：開始")

            Dim dtJksState As New DataTable

            '授業料交付金のステータス一覧取得
            pDbAcr.Fill(createSQL_JksStateGetTouroku(), dtJksState)

            ' Uses the first status row's serial number, so the status query must return at least
            ' one row. The number is also placed at index 4 of the report parameter list.
            g_iSchoolSerialNo = dtJksState.Rows(0)("SERIAL_NUMBER")
            g_arReportsParam.Item(4) = g_iSchoolSerialNo

            '申請回数を取得
            pDbAcr.Fill(createSQL_KakuteiRecordHenkouKoufuGet(g_iSchoolSerialNo), dtWork)
            ' The target application count comes from the first row of this query and selects
            ' which grant and past-year records are loaded below.
            iTargetApplyTimes = dtWork.Rows(0).Item("APPLY_TIMES")

            '授業料台帳情報を取得する
            pDbAcr.Fill(createSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))

            '対象データが存在する場合にのみ続行する
            If dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then

                'CSVの変更回数を取得
                If iDispMode = enDispMode.eDisp _
                OrElse iDispMode = enDispMode.eDecide Then
                    pDbAcr.Fill(createSQL_SelectStateManageBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_STATE_MANAGE"))
                    If dstData.Tables("T_STATE_MANAGE").Rows.Count > 0 Then
                        ' Only the first state row's MODIFY_TIMES is kept. If no row exists,
                        ' g_iCsvModifyNo stays unchanged.
                        g_iCsvModifyNo = dstData.Tables("T_STATE_MANAGE").Rows(0).Item("MODIFY_TIMES")
                    End If
                End If

                pDbAcr.Fill(createSQL_SelectJksDaityo_Detail(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_DETAIL"))

                pDbAcr.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))
                pDbAcr.Fill(createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))
                pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                pDbAcr.Fill(createSQL_SelectKoufuInfo(iTargetApplyTimes), dstData.Tables("T_KOUFUINFO"))

                '過年度支給金額情報を取得する
                pDbAcr.Fill(createSQL_SelectKanendoSikyuInfo(iTargetApplyTimes), dstData.Tables("T_KANENDO_SIKYU_INFO"))

                '直前の確定済み申請回数を取得する
                If iDispMode <> enDispMode.eCsvIn Then

                    ' dtWork is reused from the count query above, so it is cleared before it is
                    ' filled again.
                    dtWork.Clear()
                    pDbAcr.Fill(createSQL_GetKakuteiRecordApplyTimes(iTargetApplyTimes), dtWork)
                    iKoufuApplyTimes = dtWork.Rows(0).Item("APPLY_TIMES").ToString()

                Else
                    '確定登録の場合には、今回の申請回数から値を取得する
                    iKoufuApplyTimes = iTargetApplyTimes

                End If

                '申請回数が１以上の場合に処理を実行
                If iKoufuApplyTimes > 0 Then

                    Dim dtwork2 As New DataTable
                    pDbAcr.Fill(createSQL_GetDecideAmount(iKoufuApplyTimes), dtwork2)
                    ' The previous decided total is the grant decided amount plus the past-year
                    ' decided amount from the first result row. Example: 800 plus 200 gives 1,000.
                    g_lPreDecideAmount = dtwork2.Rows(0).Item("KOUFU_DECIDE_KINGAKU") _
                                                        + dtwork2.Rows(0).Item("KANENDO_DECIDE_KINGAKU")
                End If


            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]dataSearch：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データセットからCSVファイル作成のために必要なデータを作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub csvFileOut()

        Dim arFileData As ArrayList
        Dim arRowData As ArrayList
        Dim row As DataRow
        Dim rowHeader As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]csvFileOut：開始")

            arFileData = New ArrayList
            arRowData = New ArrayList

            'ファイルデータ設定
            arFileData = clsCsvCommon.getCsvHeaderInfoArray(g_strCsvFileName, _
                                                            CDate(dtpNotifyDay.Text), _
                                                            clsDefine._intShoriNendo, _
                                                            g_iSchoolSerialNo, _
                                                            g_iModifyNo)

            'データ設定

            '交付情報
            rowHeader = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            'データ区分は１固定
            arRowData.Add("1")
            ' Record fields in order: the fixed kind "1", application count, application and
            ' decision document numbers, application and decision dates, student count, applied
            ' amount and decided amount. The two dates must hold parseable date text, otherwise
            ' CDate throws.
            arRowData.Add(rowHeader.Item("APPLY_TIMES").ToString())
            arRowData.Add(rowHeader.Item("APPLY_BUNSYO_NO").ToString())
            arRowData.Add(rowHeader.Item("DECIDE_BUNSYO_NO").ToString())
            arRowData.Add(Format(CDate(rowHeader.Item("APPLY_DAY").ToString()), "yyyy/MM/dd"))
            arRowData.Add(Format(CDate(rowHeader.Item("DECIDE_DAY").ToString()), "yyyy/MM/dd"))
            arRowData.Add(rowHeader.Item("TARGET_STUDENT_CNT").ToString())
            arRowData.Add(rowHeader.Item("APPLY_KINGAKU").ToString())
            arRowData.Add(rowHeader.Item("DECIDE_KINGAKU").ToString())
            arFileData.Add(arRowData.ToArray())
            arRowData.Clear()

            '過年度支給金額情報
            row = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            ' The past-year record has four fields: the fixed kind "1", applied amount, decided
            ' amount and remark. Empty values become empty strings through ToString.
            arRowData.Add("1")
            arRowData.Add(row.Item("APPLY_KINGAKU").ToString())
            arRowData.Add(row.Item("DECIDE_KINGAKU").ToString())
            arRowData.Add(row.Item("BIKOU").ToString())
            arFileData.Add(arRowData.ToArray())
            arRowData.Clear()

            '申請情報
            'データ区分は１固定
            row = g_dstData.Tables("T_SHINSEIINFO").Rows(0)
            ' The notify date and document number written here are the values getDispData stored
            ' in the first application-info row, so getDispData should run before this method.
            arRowData.Add("1")
            arRowData.Add(row.Item("SETVALUE9").ToString())
            arRowData.Add(row.Item("SETVALUE10").ToString())
            arFileData.Add(arRowData.ToArray())
            arRowData.Clear()

            ' The file is written only when the folder check succeeds. Otherwise the method
            ' returns without an error and no file is produced.
            If clsCommon.funcCheckFolder(g_OutputPath) Then
                'ファイル出力
                g_strCsvFullFileName = Path.Combine(g_OutputPath, g_strCsvFullFileName)

                clsCsvCommon.OutputCSV(g_strCsvFullFileName, arFileData, False, True)

            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]csvFileOut：終了")
        End Try

    End Sub

    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFOに対しデータを追加する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub createKojinGokeiInfoTable()

        Dim drInfo As DataRow
        Dim drDtl As DataRow()
        Dim drKoufu As DataRow()
        Dim drRow As DataRow
        Dim strCertificationId As String
        Dim i As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]createKojinGokeiInfoTable：開始")

            ' Adds one total row per base-ledger student, matching the detail and personal grant
            ' rows by certification ID.
            For Each drInfo In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                strCertificationId = drInfo.Item("CERTIFICATION_ID")

                '認定IDに対応する明細情報と個人交付情報を取得する
                drDtl = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & Replace(strCertificationId, "'", "''") & "' ")
                drKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & Replace(strCertificationId, "'", "''") & "' ")
                drRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow

                With drRow
                    .Item("CERTIFICATION_ID") = drInfo.Item("CERTIFICATION_ID")
                    ' The year and application count come from the first matching personal grant
                    ' row, so every student must have at least one such row or this index throws.
                    .Item("TARGET_YEAR") = drKoufu(0).Item("TARGET_YEAR")
                    .Item("APPLY_TIMES") = drKoufu(0).Item("APPLY_TIMES")
                    .Item("DELETE_FLG") = 0
                    If drDtl.Length > 0 Then
                        ' Copies the monthly columns TOTAL_AMOUNT_1 to TOTAL_AMOUNT_12 into SUM_1
                        ' to SUM_12. Only values that are set are copied, and the others keep the
                        ' column defaults.
                        For i = 1 To 12
                            If clsCommon.CheckSetValue(drDtl(0).Item("TOTAL_AMOUNT_" & i.ToString())) Then
                                .Item("SUM_" & i.ToString()) = drDtl(0).Item("TOTAL_AMOUNT_" & i.ToString())
                            End If
                        Next i
                        If clsCommon.CheckSetValue(drDtl(0).Item("ALL_TOTAL")) Then
                            .Item("DECIDE_SUM") = drDtl(0).Item("ALL_TOTAL")
                        End If
                    End If

                End With

                ' The new rows stay in the Added state, because this method does not call
                ' AcceptChanges.
                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(drRow)

            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]createKojinGokeiInfoTable：終了")
        End Try

    End Sub
#End Region

End Class
