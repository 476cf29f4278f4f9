' Drives the supply-qualification review screen: loading the review list, opening the per-row
' editor, confirming and printing the notices, saving the in-memory ledger back to the database,
' and writing the CSV export. The shared DataSet dstData holds the BASE, SYUNYU, STATE, KASAN and
' DETAIL tables; btnDisp_Click reloads them and the row editor changes them, and setDataGridView,
' dataInsert and csvOut all read them back. Row i of the SYUNYU table is read as belonging to row
' i of the BASE table throughout, so both tables must stay in the same order. bDispFlg decides
' whether printing first asks for confirmation and saves the print data.
Imports System.IO

Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

    '画面ID

    '共通項目


    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Every Exit Sub below leaves through the Finally block, so the progress bar is hidden and
        ' the end trace is written even when validation stops the click.
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnPrint_Click：開始", Nothing)

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '表示中の場合、処理実施確認
            If bDispFlg = False Then
                ' Answering No skips the validation and the save, but control still falls through
                ' to open the report viewer below.
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    '認定文書番号（認可）が未入力
                    If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    '認定文書番号（不認可）が未入力
                    If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '文字数チェック
                    If CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    If CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    'タブ文字のチェック
                    If ContainsVbTabInTextControl(Me, False) = True Then
                        Exit Sub
                    End If

                    ' A failed save only shows an error message; the report viewer is still opened
                    ' afterwards.
                    If UpdatePrintData() = True Then
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_018", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        funcShowMsgErr(GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If

            '帳票画面起動
            Dim frmCMFP020001Obj As New frmCMFP020001(arReportID, arReportsParam, bDispFlg)
            frmCMFP020001Obj.ShowDialog()
            ' The modal form is disposed as soon as it closes so that its resources are released
            ' on every print.
            frmCMFP020001Obj.Dispose()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnPrint_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 一覧クリック時イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvRegister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]dgvRegister_CellContentClick：開始", Nothing)

            '編集カラムを選択時起動
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then

                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

                ' The editor receives the whole shared DataSet and the grid row index, which
                ' matches the BASE row index because the grid is built in table order.
                Dim frmObj As New frmPRRA010002(dstData, e.RowIndex)
                frmObj.ShowDialog()
                frmObj.Dispose()

                '表示データ設定
                setDataGridView()
                ' The progress bar is hidden only on this branch; the Finally block here resets
                ' the cursor and logs but does not hide it.
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]dgvRegister_CellContentClick：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 表示押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnDisp_Click：開始", Nothing)

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                ' Any answer other than OK leaves the grid and tables untouched; the Finally block
                ' still hides the progress bar.
                Exit Sub
            End If

            ' The grid is emptied first, then all five ledger tables, so that DataSearch refills
            ' them from scratch instead of adding to old rows.
            dgvRegister.Rows.Clear()
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
            ' Marks the emptied DataSet as having no pending changes before it is reloaded.
            dstData.AcceptChanges()
            '再検索
            DataSearch(dstData, False)

            setStatus()

            ' Accepted again after setStatus so that the loaded and adjusted rows become the
            ' unchanged baseline for later edits.
            dstData.AcceptChanges()

            '表示データ設定
            setDataGridView()

            ' Clearing the flag makes the next print click ask for confirmation, validate and save
            ' before opening the viewer.
            bDispFlg = False
            Call dispParts(False)

            '通知対象者が存在しない場合
            If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then

                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                btnPrint.Hide()

            Else

                btnPrint.Show()

            End If

            ' The decide button is hidden after every completed reload, whatever the row count.
            btnDecide.Hide()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnDisp_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 一覧編集
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        ' Holds the value for the fourth grid column, which shows the certification ID only for
        ' rows whose effective status is "2".
        Dim strPreBukken As String = ""
        Dim i As Integer
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]setGridDataView：開始", Nothing)

            strPreBukken = ""
            dgvRegister.Rows.Clear()

            ''スクロールバー表示タイミング見やすくするため
            dgvRegister.ScrollBars = Windows.Forms.ScrollBars.None

            With dstData.Tables(T_JKSDAITYO_BASE)

                For i = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                    ' The effective status is SHINSEIINFO_SETVALUE when present, otherwise
                    ' CERTIFICATE_STATUS. For example, a null SETVALUE with CERTIFICATE_STATUS "2"
                    ' gives "2", so the ID fills both ID columns; SETVALUE "1" over
                    ' CERTIFICATE_STATUS "2" gives "1" and a blank column. IIf evaluates both
                    ' branches before choosing.
                    If IIf(IsDBNull(.Rows(i)("SHINSEIINFO_SETVALUE")), .Rows(i)("CERTIFICATE_STATUS"), .Rows(i)("SHINSEIINFO_SETVALUE")) = "2" Then
                        '認可の時にのみ設定
                        strPreBukken = .Rows(i)("CERTIFICATION_ID").ToString
                    Else
                        strPreBukken = ""
                    End If

                    'データグリッドに追加
                    dgvRegister.Rows.Add( _
                        False, _
                        "編集", _
                        .Rows(i)("CERTIFICATION_ID").ToString, _
                        strPreBukken, _
                        .Rows(i)("NAME").ToString, _
                        .Rows(i)("NAME_KANA").ToString, _
                        ConvCodeMaster(C_CATEGORY_NIS_ST, IIf(IsDBNull(.Rows(i)("SHINSEIINFO_SETVALUE")), .Rows(i)("CERTIFICATE_STATUS").ToString, .Rows(i)("SHINSEIINFO_SETVALUE").ToString)), _
                        .Rows(i)("REASON").ToString, _
                        cnvDateTime(.Rows(i)("BIRTHDAY").ToString), _
                        .Rows(i)("ADDRESS").ToString, _
                        ConvCodeMaster(C_CATEGORY_COURSE, .Rows(i)("COURSE").ToString), _
                        cnvDateYearMonth(.Rows(i)("APPLY_DAY").ToString), _
                        convArbChar(.Rows(i)("FEES").ToString), _
                        convArbChar(.Rows(i)("REDUCE_AMOUNT").ToString), _
                        convArbChar(drGendoMaster(0)("MONTH_GENDO").ToString), _
                        convArbChar(.Rows(i)("PLAN_PAY_AMOUNT").ToString), _
                        convArbChar(.Rows(i)("ZANKIKAN").ToString), _
                         ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("SHINSEI_SHINAI_FLG").ToString), _
                         ConvCodeMaster(C_CATEGORY_INCOME, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_KAKUNIN").ToString), _
                         convArbChar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME").ToString), _
                         convArbChar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME_2").ToString), _
                         ConvCodeMaster(C_CATEGORY_INCOME, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_KAKUNIN").ToString), _
                         convArbChar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME").ToString), _
                         convArbChar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME_2").ToString), _
                         cnvMoneyArbCharTotal(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME").ToString, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_1_INCOME_2").ToString, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME").ToString, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("GUARDIAN_2_INCOME_2").ToString), _
                         ConvSyotokuGendoName(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i).Item("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                         .Rows(i)("BIKOU").ToString)

                    '取込データは赤
                    If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS")) Then
                        ' The grid row index i matches the BASE row index because the grid was
                        ' cleared before the loop and rows are added in table order; rows with a
                        ' null STATUS keep the default colours.
                        dgvChangeRowsColor(dgvRegister, i, CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS")))
                    End If
                Next
            End With

            dgvRegister.ScrollBars = Windows.Forms.ScrollBars.Both

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]setGridDataView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every BASE row whose status is not "70", together with its related rows, back to the
    ''' database in one transaction. It returns True only after Commit succeeds; on any error inside
    ''' the transaction it logs, rolls back and returns False.
    ''' </summary>
    Private Function dataInsert() As Boolean

        dataInsert = False

        Try

            Using objDB As New clsDBCommon
                Try
                    objDB.Open(strSchoolFile)

                    '"トランザクション開始"
                    objDB.BeginTransaction()

                    '審査状態マスタ削除＆作成
                    objDB.Execute(CreateSQL_InsertSt)

                    Dim drBaseRecord As DataRow             'T_JKSDAITYO_BASEレコード
                    Dim strCertification_ID As String
                    Dim strSqlID As String
                    Dim strRowID As String
                    Dim strDataStatus As String
                    Dim dtShinseiInfo As DataTable
                    Dim intSerialNo As Integer

                    ' Rows with CERTIFICATE_STATUS "70" are skipped entirely, so their database
                    ' records stay as they are.
                    For Each drBaseRecord In dstData.Tables(T_JKSDAITYO_BASE).Rows               '給付台帳_基本レコード

                        '支給資格審査中の行を対象に処理
                        If drBaseRecord("CERTIFICATE_STATUS") <> "70" Then

                            strCertification_ID = drBaseRecord("CERTIFICATION_ID")
                            ' Single quotes are doubled so that the ID stays one literal both in
                            ' the SQL strings and in the DataTable.Select filters below.
                            strSqlID = Replace(strCertification_ID, "'", "''")
                            strRowID = drBaseRecord("ROW_ID")
                            strDataStatus = drBaseRecord("STATUS").ToString

                            objDB.Execute("DELETE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strSqlID & "'")   '申請情報の削除
                            '申請情報に現在登録されているデータのSERIAL_NOの最大値を取得する
                            dtShinseiInfo = New DataTable
                            objDB.Fill(CreateSQL_ShinseiInfoMaxGet(strCertification_ID), dtShinseiInfo)
                            ' The new application-info rows take the next two serial numbers. For
                            ' example, a SERIAL_MAX of 4 gives 5 for the Sk insert and 6 for the
                            ' Sy insert, and the income rows are written with 6 as well. This
                            ' needs the query to return at least one row.
                            intSerialNo = dtShinseiInfo.Rows(0).Item("SERIAL_MAX") + 1

                            objDB.Execute(CreateSQL_ShinseiInfoDelete(strCertification_ID))                 '削除フラグをたてる
                            objDB.Execute(CreateSQL_InsertSinseiInfoSk(drBaseRecord, intSerialNo))          'インサートの際、キーとなるSERIAL_NO+1
                            objDB.Execute(CreateSQL_InsertSinseiInfoSy(drBaseRecord, intSerialNo + 1))

                            ' Each ledger table follows the same pattern: delete the
                            ' certification's database rows, then insert its in-memory rows again,
                            ' so the database ends up matching dstData for that ID.
                            objDB.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strSqlID & "'")    '台帳収入の削除
                            Dim drSyunyuRecord As DataRow
                            For Each drSyunyuRecord In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strSqlID & "'")   '台帳収入レコード
                                objDB.Execute(CreateSQL_InsertSyunyu(drSyunyuRecord, intSerialNo + 1))
                            Next

                            objDB.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                            Dim drJKSDAITYO_BASERecord As DataRow
                            For Each drJKSDAITYO_BASERecord In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strSqlID & "'")  '給付台帳_基本
                                objDB.Execute(CreateSQL_InsertDaityouBase(drJKSDAITYO_BASERecord))
                            Next

                            objDB.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                            Dim drStateRecord As DataRow
                            For Each drStateRecord In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strSqlID & "'")    '給付台帳_認定
                                objDB.Execute(CreateSQL_IncJyuState(drStateRecord))
                            Next

                            objDB.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                            Dim drKasanRecord As DataRow
                            For Each drKasanRecord In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strSqlID & "'")    '給付台帳_加算
                                objDB.Execute(CreateSQL_IncJyuKasan(drKasanRecord))
                            Next

                            objDB.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                            Dim drDetailRecord As DataRow
                            For Each drDetailRecord In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strSqlID & "'")  '給付台帳_内訳
                                objDB.Execute(CreateSQL_IncJyuDtl(drDetailRecord))
                            Next

                            ' Group and unit rows for the certification are only deleted; none are
                            ' inserted again here.
                            objDB.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                            objDB.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strSqlID & "'")
                        End If

                    Next

                    '"COMMIT"
                    objDB.Commit()

                    dataInsert = True

                Catch ex As Exception
                    clsLogCommon.WriteLog(enmLogType.LOG_ERROR, "[例外処理]", ex)
                    objDB.Rollback()

                Finally
                    ' The connection is closed on both success and failure before the Using block
                    ' disposes it.
                    objDB.Close()
                End Try
            End Using

        Catch ex As Exception
            ' Exceptions that escape the inner handler are passed on to the caller.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds one header record and one record per BASE row, then writes them to strCSVFullFileName
    ''' under OutputPath. Unlike the grid, it writes the raw code values and reads only
    ''' CERTIFICATE_STATUS, not SHINSEIINFO_SETVALUE.
    ''' </summary>
    Private Sub csvOut()
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]csvOut：開始", Nothing)

            'CSV出力用データ
            Dim arData As ArrayList = New ArrayList()
            ' One list is reused for every record; ToArray copies its contents into a new array,
            ' so clearing it afterwards does not change records already added.
            Dim dataList As ArrayList = New ArrayList()

            '項目名称行
            dataList.Clear()
            dataList.Add(strOutCsvName)
            ' CDate throws if the notice-date text cannot be parsed, and the Catch then reports it
            ' without writing any file.
            dataList.Add(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd"))
            dataList.Add(clsDefine._intShoriNendo)
            dataList.Add(iSinseiNo)
            dataList.Add(iModifyNo)
            arData.Add(dataList.ToArray())

            dataList.Clear()
            For intCnt As Integer = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                ' Every data record starts with "1", which sets it apart from the header record.
                dataList.Add("1")
                dataList.Add(clsDefine._strSchoolCode)                                 '学校コード
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("CERTIFICATION_ID").ToString)                                 '認定ID
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("NAME").ToString)                                 '児童氏名
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("NAME_KANA").ToString)                                 '児童氏名カナ
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("CERTIFICATE_STATUS").ToString)            '審査状態
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("REASON").ToString)                        '理由
                ' Status "2" takes the approval document number and the formatted certificate
                ' date; every other status takes the rejection number and an empty date.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("CERTIFICATE_STATUS") = "2" Then
                    dataList.Add(txtCBunSyoNoOk.Text)                                     '決議文書番号（認可）
                    dataList.Add(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd"))     '決議日
                Else
                    dataList.Add(txtCBunSyoNoNg.Text)                                     '決議文書番号（不認可）
                    dataList.Add("")                                                      '決議日（不認可のため空白）
                End If
                dataList.Add(cnvDateTime(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("BIRTHDAY").ToString))              '児童生年月日
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("ADDRESS").ToString)                       '住所
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("COURSE").ToString)                       '課程
                dataList.Add(cnvDateTime(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("APPLY_DAY").ToString))  '開始期日
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("FEES").ToString)              '月額保育料
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("REDUCE_AMOUNT").ToString) '月額減額
                dataList.Add(drGendoMaster(0)("MONTH_GENDO").ToString)  '月額限度額
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("PLAN_PAY_AMOUNT").ToString)              '給付予定月額
                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("ZANKIKAN").ToString)                     '残期間
                ' The income fields come from the SYUNYU row at the same index as the BASE row.
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("SHINSEI_SHINAI_FLG").ToString)             '申請しない人（希望しない人）

                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_1_KAKUNIN").ToString)             '所得（保護者1課税状況）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_1_INCOME").ToString)             '所得（保護者1所得額）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_1_INCOME_2").ToString)             '所得（保護者1所得額2）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_2_KAKUNIN").ToString)             '所得（保護者2課税状況）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_2_INCOME").ToString)             '所得（保護者2所得額）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("GUARDIAN_2_INCOME_2").ToString)             '所得（保護者2所得額2）
                dataList.Add(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intCnt)("KASAN_KBN").ToString)             '所得（優先する分類）

                dataList.Add(dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("BIKOU").ToString)                       '備考

                arData.Add(dataList.ToArray())
                dataList.Clear()
            Next

            'フォルダ確認
            If funcCheckFolder(OutputPath) = False Then
                Exit Sub
            End If

            '出力ファイル名作成
            Dim strFilePath As String = Path.Combine(OutputPath, strCSVFullFileName)

            'CSV出力
            OutputCSV(strFilePath, arData, False, True)


        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]csvOut：終了", Nothing)
        End Try
    End Sub

End Class
