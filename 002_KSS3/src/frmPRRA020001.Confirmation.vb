' Prepares an in-memory DataSet whose tables copy the schemas stored in strSchoolFile and add work
' columns, then confirms the reviewed per-credit certifications from that DataSet. The confirm
' button checks the inputs and calls DuplicateStateManegeSearch, then builds the CSV file name. It
' then calls dataInsert to rewrite each certification's rows in one database transaction, and
' csvOut to export the same rows. Finally it clears the display tables and reloads them through
' DataSearch. InitMakeTable must have filled dstData before any of these run, because every method
' looks tables up by the T_ table-name constants. chkParam and DuplicateDataSearch check the same
' DataSet against rows already stored.
Imports System.IO
Imports System.Math
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports

Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 作業データテーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        ' Each table takes its columns from the stored table's schema, so inserts built from these
        ' rows match the database columns. Then ROW_ID is added to all ten tables, STATUS to the
        ' income and base tables, and SHINSEIINFO_SETVALUE to the base table only. Exceptions go
        ' to subException and are not rethrown.
        Try
            Dim dtStateManage As DataTable
            Dim dtShinseiInfo As DataTable
            Dim dtJksSyunyu As DataTable
            Dim dtJksBase As DataTable
            Dim dtJksState As DataTable
            Dim dtJksKasan As DataTable
            Dim dtJksDetail As DataTable
            Dim dtJksTeishi As DataTable
            Dim dtGroupInfo As DataTable
            Dim dtJksTanni As DataTable

            ' Replacing the DataSet drops every row loaded earlier. Later code finds each table by
            ' its T_ constant, so the schema tables need to carry those names.
            dstData = New DataSet


            '状態管理テーブル作成
            dtStateManage = clsCommon.funcGetDBTableSchema(strSchoolFile, T_STATE_MANAGE)
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '申請者テーブル作成
            dtShinseiInfo = clsCommon.funcGetDBTableSchema(strSchoolFile, T_SHINSEIINFO)
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))


            '授業料・入学金テーブル
            dtJksSyunyu = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_SYUNYU)
            dtJksSyunyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            dtJksSyunyu.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            '住民テーブル
            dtJksBase = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            dtJksBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            dtJksBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))
            dtJksBase.Columns.Add("SHINSEIINFO_SETVALUE", Type.GetType("System.String"))

            '生活保護テーブル
            dtJksState = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_STATE)
            dtJksState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '加算テーブル
            dtJksKasan = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_KASAN)
            dtJksKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '上限/遡及額テーブル
            dtJksDetail = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_DETAIL)
            dtJksDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '停止・廃止テーブル
            dtJksTeishi = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_TEISHI)
            dtJksTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'グループ履修情報テーブル
            dtGroupInfo = clsCommon.funcGetDBTableSchema(strSchoolFile, T_GROUP_INFO)
            dtGroupInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '住民単位別テーブル
            dtJksTanni = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_UNITS)
            dtJksTanni.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Tables are added only after all ten are built, so a failing schema lookup leaves
            ' dstData as an empty DataSet rather than a partial one.
            dstData.Tables.Add(dtStateManage)
            dstData.Tables.Add(dtShinseiInfo)
            dstData.Tables.Add(dtJksSyunyu)
            dstData.Tables.Add(dtJksBase)
            dstData.Tables.Add(dtJksState)
            dstData.Tables.Add(dtJksKasan)
            dstData.Tables.Add(dtJksDetail)
            dstData.Tables.Add(dtJksTeishi)
            dstData.Tables.Add(dtGroupInfo)
            dstData.Tables.Add(dtJksTanni)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>データ登録</summary>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks></remarks>
    Private Function dataInsert() As Boolean

        ' The result becomes True only after Commit. Errors inside the inner Try are logged and
        ' rolled back, not thrown, so the caller sees only False.
        dataInsert = False
        Try
            Using dbAccess As New clsDBCommon()

                Try
                    'SQLite操作クラスインスタンス生成
                    dbAccess.Open(strSchoolFile)

                    ' Every delete and insert for every certification, plus the counter increment
                    ' below, share one transaction, so one failure undoes all of them.
                    dbAccess.BeginTransaction()

                    '状態管理データの連番をカウントアップ
                    dbAccess.Execute(CreateSQL_InsertSt())

                    ' Runs once per base row in dstData. A row whose CERTIFICATE_STATUS is "70" is
                    ' skipped, and its stored rows in every table stay as they were.
                    For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                        If drBase("CERTIFICATE_STATUS") <> "70" Then '認定結果が戻し以外
                            '申請者テーブル
                            Dim strCertificationID As String = drBase("CERTIFICATION_ID") '認定ID
                            Dim strRowId As String = drBase("ROW_ID") '前処理の行ID
                            Dim strStatus As String = drBase("STATUS") '前処理のステータス
                            Dim dtMax As DataTable
                            Dim MaxCnt As Integer
                            ' Doubling single quotes keeps an ID that contains a quote inside the
                            ' SQL string literal and inside the DataTable.Select filter, which
                            ' uses the same escaping. The unescaped ID is passed to the CreateSQL_
                            ' builders.
                            Dim strSqlCertificationID As String = strCertificationID.Replace("'", "''")

                            '申請者テーブル削除
                            dbAccess.Execute("DELETE FROM " & T_SHINSEIINFO & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")

                            '申請者テーブルのシリアルの最大値から
                            dtMax = New DataTable
                            ' The max query must return at least one row, because row 0 is read
                            ' directly on the next line.
                            dbAccess.Fill(CreateSQL_ShinseiInfoMaxGet(strCertificationID), dtMax)
                            ' MaxCnt is one past the current highest serial. For example, a
                            ' SERIAL_MAX of 5 gives serial 6 to the first applicant insert and 7
                            ' to the second.
                            MaxCnt = dtMax.Rows(0)("SERIAL_MAX") + 1


                            ' This delete runs after the maximum has been read, so rows removed
                            ' here cannot change the serials already chosen.
                            dbAccess.Execute(CreateSQL_ShinseiInfoDelete(strCertificationID))

                            'R03より人数が2040に変更になったので申請者情報テーブルに欠席日数が追加
                            '申請者テーブルにインサート　Serialは先頭
                            dbAccess.Execute(CreateSQL_InsertSinseiInfoSk(drBase, MaxCnt))

                            ' The income rows below are inserted with this same MaxCnt + 1 value.
                            dbAccess.Execute(CreateSQL_InsertSinseiInfoSy(drBase, MaxCnt + 1))

                            '授業料入学金
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_SYUNYU & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drSyunyu() As DataRow
                            drSyunyu = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drSyunyu
                                '入学金授業料テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_InsertSyunyu(drRow, MaxCnt + 1))
                            Next

                            '住民テーブル
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_BASE & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drJksBase() As DataRow
                            ' Select matches on ID only, so another base row with the same ID is
                            ' written here even if its status is "70".
                            drJksBase = dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drJksBase
                                '住民テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_InsertDaityouBase(drRow))
                            Next

                            '生活保護テーブル
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_STATE & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drJksState() As DataRow
                            drJksState = dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drJksState
                                '生活保護テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_IncJyuState(drRow))
                            Next

                            '加算テーブル
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_KASAN & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drJksKasan() As DataRow
                            drJksKasan = dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drJksKasan
                                '加算テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_IncJyuKasan(drRow))
                            Next

                            '上限/遡及額テーブル
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_DETAIL & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drJksDetail() As DataRow
                            drJksDetail = dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drJksDetail
                                '上限/遡及額テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_IncJyuDtl(drRow))
                            Next
                            'グループ履修情報テーブル'2025開放　6.グループ履修の対応
                            dbAccess.Execute("DELETE FROM " & T_GROUP_INFO & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drGroupInfo() As DataRow
                            drGroupInfo = dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drGroupInfo
                                'グループ履修情報テーブルを１件インサート
                                dbAccess.Execute(CreateSQL_IncGroupInfo(drRow))
                            Next
                            '住民単位別テーブル'2026改修③単位制支給対応
                            dbAccess.Execute("DELETE FROM " & T_JKSDAITYO_UNITS & " WHERE CERTIFICATION_ID = '" & strSqlCertificationID & "'")
                            Dim drJksUnits() As DataRow
                            drJksUnits = dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & strSqlCertificationID & "'")
                            For Each drRow As DataRow In drJksUnits
                                '住民単位別テーブルテーブルを１件インサート
                                dbAccess.Execute(CreateSQL_IncJyuTanni(drRow))
                            Next

                        End If

                    Next

                    ' Commit runs only after every base row has been processed. If a base row ID
                    ' appears twice, its delete-and-insert block runs twice within the
                    ' transaction.
                    dbAccess.Commit()

                    dataInsert = True

                Catch ex As Exception
                    ' After the error is logged and rolled back, the function returns False and
                    ' the caller shows its failure message.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    dbAccess.Rollback()
                Finally
                    dbAccess.Close()
                End Try

            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>Notice CSV Out</summary>
    ''' <remarks></remarks>
    Private Sub csvOut()
        ' Builds a list of string arrays: one header row, then for each base row one data-type "1"
        ' row and any data-type "2" group rows. OutputCSV then writes the list to OutputPath under
        ' strCSVFullFileName.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]csvOut：開始")

            Dim strFullPath As String
            Dim strCSVData As New ArrayList
            Dim strTmp As New ArrayList

            'ヘッダー行
            strTmp.Clear()
            strTmp.Add(strOutCsvName)
            ' The notice date text is converted to a Date before formatting, so text that does not
            ' parse as a date throws and no file is written.
            strTmp.Add(Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd"))
            strTmp.Add(clsDefine._intShoriNendo)
            strTmp.Add(iSinseiNo)
            strTmp.Add(iModifyNo)
            strCSVData.Add(strTmp.ToArray)
            strTmp.Clear()

            '３．単位制 支給対象者CSVファイル出力
            '住民テーブル件数分ループ
            For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                ' Only the first income row with a matching ID is used, because of Exit For. A
                ' base row with no income row gets no type "1" row, but its group rows below are
                ' still written.
                For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Rows

                    If drBase("CERTIFICATION_ID") = drSyunyu("CERTIFICATION_ID") Then
                        strTmp.Add("1")                         '①データ区分
                        strTmp.Add(clsDefine._strSchoolCode)    '②学校コード
                        strTmp.Add(drBase("CERTIFICATION_ID"))  '③認定ID
                        strTmp.Add(drBase("NAME"))              '④漢字氏名
                        strTmp.Add(drBase("NAME_KANA"))         '⑤かな氏名
                        strTmp.Add(drBase("CERTIFICATE_STATUS").ToString)    '⑥認定結果
                        strTmp.Add(drBase("REASON").ToString)                '⑦不認可区分
                        ' Only status "2" gets the approval document number and the certificate
                        ' date. Every other status, including "99", gets the disapproval number
                        ' and an empty date.
                        If drBase("CERTIFICATE_STATUS") = "2" Then  '【認定結果が認可の場合】
                            strTmp.Add(txtCBunSyoNoOk.Text)         '認定文書番号（認可）
                            strTmp.Add(Format(CType(dtpCertificateDay.Text, Date), "yyyy/MM/dd"))       '認定書通知日付
                        Else
                            strTmp.Add(txtCBunSyoNoNg.Text)     '【不認可の場合】認定文書番号（不認可）
                            strTmp.Add("")                      '【不認可の場合】認定書通知日付
                        End If
                        strTmp.Add(clsCommon.cnvDateTime(CType(drBase("BIRTHDAY"), String)))   '生年月日
                        strTmp.Add(drBase("ADDRESS"))                                '市区町村コード
                        strTmp.Add(drBase("COURSE"))                                 '学科コード
                        strTmp.Add(clsCommon.cnvDateTime(CType(drBase("APPLY_DAY"), String)))  '入学年月
                        strTmp.Add(drBase("CREDIT_UNIT_FEES"))                       '単位制単位当たり金額（全国統一単価）
                        strTmp.Add(drBase("CREDIT_REDUCE_FEES"))                     '授業料（学期分）単位数の軽減額
                        ' Both limit columns come from row 0 of drGendoMaster, so every record in
                        ' the file carries the same limit values.
                        strTmp.Add(drGendoMaster(0)("UNIT_GENDO"))                   '授業料（学期分）単位数の上限値
                        strTmp.Add(drBase("CREDIT_REGISTER_UNITS"))                  '登録単位数
                        strTmp.Add(drBase("PLAN_PAY_AMOUNT"))                        '支給額：収入状況より
                        strTmp.Add(drBase("ZANKIKAN"))                                '就学支援金等を充てた残りの期間
                        strTmp.Add(drGendoMaster(0)("YEAR_GENDO_UNITS"))         '年(累積)上限
                        strTmp.Add(drBase("ALL_UNITS"))                              '単位数(累積)
                        strTmp.Add(drSyunyu("SHINSEI_SHINAI_FLG"))                           '②所得判定結果
                        strTmp.Add(drSyunyu("GUARDIAN_1_KAKUNIN"))                           '③保護者等区分
                        strTmp.Add(drSyunyu("GUARDIAN_1_INCOME"))                            '④収入金額
                        strTmp.Add(drSyunyu("GUARDIAN_1_INCOME_2"))                          '就学支援金受給者の保護者等区分を記載
                        strTmp.Add(drSyunyu("GUARDIAN_2_KAKUNIN"))                           ' 保護者2
                        strTmp.Add(drSyunyu("GUARDIAN_2_INCOME"))
                        strTmp.Add(drSyunyu("GUARDIAN_2_INCOME_2"))
                        strTmp.Add(drSyunyu("KASAN_KBN"))                                    '加算対象
                        strTmp.Add(drBase("BIKOU"))                                  '備考
                        ' ToArray copies the current fields into a new array, so clearing strTmp
                        ' afterwards does not alter the stored row.
                        strCSVData.Add(strTmp.ToArray)
                        strTmp.Clear()
                        Exit For
                    End If


                Next

                'グループ履修情報
                For Each drGroup As DataRow In dstData.Tables(T_GROUP_INFO).Rows

                    If drBase("CERTIFICATION_ID") = drGroup("CERTIFICATION_ID") Then
                        strTmp.Add("2")                         '①データ区分
                        strTmp.Add(drGroup("CERTIFICATION_ID"))                     '認定ID
                        strTmp.Add(drGroup("GROUP_NAME"))                           'グループ名
                        strTmp.Add(drGroup("UNITS"))                                '単位数
                        strTmp.Add(clsCommon.cnvDateTime(CType(drGroup("START_YM"), String))) '開始年月
                        strTmp.Add(drGroup("REGISTER_KIKAN"))                       '登録期間（月数）
                        strTmp.Add(drGroup("BIKOU"))                                '備考

                        strCSVData.Add(strTmp.ToArray)
                        strTmp.Clear()
                    End If

                Next

            Next

            ' If the folder check fails, csvOut returns without writing or raising an error, so
            ' btnDecide_Click carries on as if the export had succeeded.
            If Not clsCommon.funcCheckFolder(OutputPath) Then
                Exit Sub
            End If


            ' strCSVFullFileName is set by btnDecide_Click before dataInsert runs, so csvOut
            ' relies on that order.
            strFullPath = System.IO.Path.Combine(OutputPath, Me.strCSVFullFileName)
            clsCsvCommon.OutputCSV(strFullPath, strCSVData, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]csvOut：終了")
        End Try

    End Sub

    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnDecide_Click：開始")

            ' Any Exit Sub inside the Try still runs the Finally block, which hides the progress
            ' display again.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '認定上進行をしますか？
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_009"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                If Not clsCommon.funcCheckFolder(OutputPath) Then
                    Exit Sub
                End If

                '審査結果チェック'2025改修⑤単位制支給対応
                For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                    ' Every base row still under review (status "99") must have a non-approval
                    ' reason. Only the first offending ID is reported before the handler stops.
                    If drBase("CERTIFICATE_STATUS") = "99" Then '認定結果が審査中のもの
                        If drBase("REASON").ToString = "" Then '不認可区分が空であれば、警告メッセージを出す
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", drBase("CERTIFICATION_ID").ToString()), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If
                    End If
                Next

                '認定文書番号（認可）チェック
                If IsNothing(txtCBunSyoNoOk.Text) Or Trim(txtCBunSyoNoOk.Text) = "" Then
                    'メッセージ出力
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可）"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                '認定文書番号（不認可）チェック
                If IsNothing(txtCBunSyoNoNg.Text) Or Trim(txtCBunSyoNoNg.Text) = "" Then
                    'メッセージ出力
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可）"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                '【CSV2024追加】文字数チェック
                '認定文書番号（認可）
                If Not clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                '認定文書番号（不認可）
                If Not clsCommon.CheckByteCount(txtCBunSyoNoNg.Text, 40) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' タブ含む文字が入力されていないかチェック
                If clsCommon.ContainsVbTabInTextControl(Me, False) Then
                    Exit Sub
                End If


                '状態管理テーブルから削除
                If Not DuplicateStateManegeSearch() Then
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                clsCsvCommon.funcMakeCSVFileName(strOutCsvName)
                ' The file name is whatever strOutCsvName holds after funcMakeCSVFileName, plus a
                ' suffix. For example, a name of X gives X_A-5-2.csv, and X also goes into the
                ' header row of the CSV.
                strCSVFullFileName = strOutCsvName & "_A-5-2.csv"

                '認定上登録処理
                If dataInsert() Then
                    '認定上登録が完了しました。
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    ' iSinseiNo is saved into the report parameters before the tables are cleared
                    ' and reloaded.
                    arReportsParam(4) = iSinseiNo
                    'CSV出力【3.Notice CSV】
                    csvOut()
                    '認定上進行後に、再度データを表示
                    '表示テーブルのクリア
                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()  '2026改修③単位制支給対応
                    dstData.Tables(T_GROUP_INFO).Rows.Clear()       '2025改修⑥グループ履修対応
                    dstData.AcceptChanges()
                    '再検索
                    DataSearch(dstData, True)
                    '部品の設定
                    setStatus()
                    'データグリッド設定
                    setDataGridView()
                    bDispFlg = True
                    '部品の制御
                    dispParts(False)
                    ' The confirm button is hidden after a successful run, so the reloaded set
                    ' cannot be confirmed a second time from this screen.
                    btnDecide.Hide()
                Else

                    '認定上登録が失敗しました。
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013"), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' dataInsert has already rolled back, so nothing from this attempt is stored.
                    Exit Sub
                End If

                '単位制支給基本情報
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                    btnPrint.Show()
                Else
                    btnPrint.Hide()
                End If

            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnDecide_Click：終了")
        End Try


    End Sub

    ''' <summary>
    ''' Returns False with a warning when any base row has STATUS 2 or 4. It then returns False when
    ''' DuplicateDataSearch finds an ID that is already stored. Otherwise it returns True.
    ''' </summary>
    Private Function chkParam() As Boolean
        Try

            '対象年度に認定済みデータが存在し、保留状態が残っている場合は確定させることができない
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=2").Length > 0 _
                Or dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=4").Length > 0 Then
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Return False
            End If


            '同じ認定を行う前に、前回承認ボタンを押して更新した状態がリセットされていないと、ここでエラーとなる。
            'アラームで一旦前処理まで戻してから異動モードでやり直す仕組み 2020開放改修で処理追加
            '２．重複データの確認　①から②へデータが移行している場合はエラーとする。エラーメッセージ文変更　後続追加対応
            If Not DuplicateDataSearch() Then
                'アラームで一旦前処理まで戻してから異動モードでやり直す
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_015"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' The progress display is hidden only on this branch.
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    '５－２．複雑なもの以外は「③上限／遡及額処理（1回目）」の制約の部分をコピーし改修

    ''' <summary>
    ''' 処理済みデータを検索
    ''' </summary>
    ''' <returns>True:処理実行／False:処理未実行</returns>
    ''' <remarks></remarks>
    Private Function DuplicateDataSearch() As Boolean

        ' Loads the rows returned by CreateSQL_OldJksData_Search into a table shaped like the base
        ' table. It then compares every current base row with every loaded row, and any ID found
        ' in both gives False. An empty search result gives True.
        Try
            Dim dstOldJksData As New DataSet
            Dim dt As DataTable

            'STEP1 単位制住民テーブルの全レコードを参照する。
            '参照したレコードの認定IDが、STEP2～の「単位制認定」でSTEP4にてデータが更新された認定IDの場合、エラーとする→そのまま
            '参照した単位制住民テーブルの状態（STATUS）が１のままとなっている＝処理済ではない

            '要件：単位制登録作業ファイルと世帯テーブル・単位制住民テーブルの更新処理の参照先は、
            '　　　学校連絡ファイルに紐付く『電子申請者連絡ファイル_****.sqlite』なので問題ない。

            '対象年度の所得の更新がされているのに、重複データチェックで引っかかるのでは。
            '単位制制住民テーブルの対象年度が更新されていた場合は、重複データチェックをかけないように→そもそものSTEP1 で参照する単位制住民テーブルの最新レコードが
            '更新されていると、処理済ではない＝STATUS=NEWであることを条件とし、参照先の学校連絡ファイルの単位制住民テーブルがSTATUS=1であることを
            '条件としておけば問題ないはず。

            'まず該当する認定データが単位制住民テーブルに存在するか　CERTIFICATION_ID 1をSqliteからPENDINGでも取るため個々でとる 2020開放改修
            '2020開放改修ではfuncGetDBTableSchemaにて作成し、DataAdapterからとってくる
            dt = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            ' These two columns give the target table the same extra columns as dstData's base
            ' table.
            dt.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            dt.Columns.Add("STATUS", Type.GetType("System.Decimal"))
            dstOldJksData.Tables.Add(dt)
            '単位制住民テーブル
            Using dbAccess As New clsDBCommon
                Try
                    'SQLite操作クラスインスタンス生成
                    dbAccess.Open(strSchoolFile)

                    dbAccess.Fill(CreateSQL_OldJksData_Search(), dstOldJksData.Tables(T_JKSDAITYO_BASE))

                    ' Close is reached only on success. On failure the exception is rethrown and
                    ' the Using block disposes the connection.
                    dbAccess.Close()
                Catch ex As Exception
                    Throw ex
                End Try

            End Using

            For Each drNewJksNendo As DataRow In Me.dstData.Tables(T_JKSDAITYO_BASE).Rows
                '2020開放改修 IDの存在チェック　SQL文にてGneratedStatus=2であるか確認し、重複を無くす
                For Each drOldJksNendo As DataRow In dstOldJksData.Tables(T_JKSDAITYO_BASE).Rows
                    ' Both values are Objects, so the comparison is late-bound and compares the ID
                    ' values, not the row references.
                    If drNewJksNendo("CERTIFICATION_ID") = drOldJksNendo("CERTIFICATION_ID") Then
                        '更新情報があった＝重複がある
                        Return False '2020開放改修 データの重複が確認された場合は処理しない
                    End If
                Next
            Next

        Catch ex As Exception
            ' The exception is reported through subException and then rethrown, so the caller also
            ' receives it.
            clsCommon.subException(Me, ex)
            Throw ex
        End Try

        Return True

    End Function


End Class
