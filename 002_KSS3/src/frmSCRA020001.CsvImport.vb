' Handles the three buttons of a certification-result screen, which load, show and confirm records
' kept in five tables of the form's dstData DataSet. The import handler finds the newest matching
' CSV. It turns each data record into a base row and an income row, adds per-year state rows,
' add-on rows and detail rows computed by clsCalcCommon, then accepts the changes, fills the grid
' and deletes the file. The display handler empties the same tables and reloads them through
' DataSearch. The confirm handler checks the two document numbers, runs the duplicate and student
' checks, calls updateDB and reloads. Form-level state shared by the three (bDispFlg, iSinseiNo,
' RowId and which of Decide and Print is visible) steers the flow, and in this code Decide is
' shown only after a successful import.
Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

#End Region

#Region "変数定義"

#End Region

    ''' <summary>
    ''' Imports the newest certification-result CSV into the five in-memory tables without touching
    ''' the database; writing to the database is left to btnDecide_Click, which works on the rows
    ''' built here.
    ''' </summary>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        Dim strCsvFolder As String = Nothing


        Dim fifilename As String = Nothing
        Dim mansyu As String
        Dim gakusyu As ArrayList = Nothing

        Dim pankey As ArrayList = Nothing

        Dim intMax As Integer
        Dim intNew As Integer

        ' Used only as the parameter of the MSG_005 warning shown when the read fails or returns
        ' nothing.
        mansyu = "資格認定結果"

        ''DB登録用
        Dim dtr As DataRow
        Dim dtrSyunyu As DataRow

        '登録日
        Dim dtmTouroku As Date
        '終了期間
        Dim dtmEndKikan As Date
        '比較後の終了期間
        Dim dtmCompEndKikan As Date
        '残期間
        Dim dtiZankikan As Integer

        Dim decJugyouryo As Decimal
        Dim decSikyuGendogaku As Decimal
        Dim decGendogaku As Decimal

        Dim dtb As DataTable

        Dim hshJokyo As Hashtable
        Dim hshKasan As Hashtable
        Dim dtbAddJokyo As Hashtable

        Dim decKingaku_1 As Decimal
        Dim decKingaku_2 As Decimal
        Dim decKingaku_3 As Decimal

        Dim intKbnLoop As Integer
        Dim dtrJokyo As DataRow
        Dim j As Integer
        Dim i As Integer
        Dim intDispGetu As Integer
        Dim dtrKasan As DataRow
        Dim intKasanGetu As Integer
        Dim intKasanKbn As Integer

        Dim strCertificationIdFlg1 As String

        ''try start↓---------------------------------------------------------------------------------
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnCsvIn_Click：開始", Nothing)

            'プログレスバー表示開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「実行してもよろしいですか？」メッセージ呼び出し
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then
                ' Exit Sub inside the Try still runs the Finally block, so the progress bar is
                ' hidden and the end trace is logged even when the user cancels.
                Exit Sub
            End If

            ' The grid and all five tables are emptied before any folder or file check, so any
            ' later early exit leaves the screen empty rather than showing a previous import.
            dgvRegister.Rows.Clear()

            'データテーブル初期化
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

            'ファイルの選択をしてないときは何もしない（OK、もしくは、キャンセル押下）
            Dim bFileSelectFlg As Boolean = False
            Dim strKariCsvName As String = Nothing

            '認定通知確認CSV格納フォルダ設定
            strCsvFolder = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "02_資格認定結果")
            ' Both the CSV folder and its already-imported subfolder must pass funcCheckFolder; if
            ' either fails, the handler stops here with no message of its own.
            If Not clsCommon.funcCheckFolder(strCsvFolder) Then
                Exit Sub
            End If
            If Not clsCommon.funcCheckFolder(System.IO.Path.Combine(strCsvFolder, "99_取込済みCSV")) Then
                Exit Sub
            End If

            '認定通知確認CSVファイル名取得処理
            clsCsvCommon.funcMakeCSVFileName(fifilename)

            '項目を更新
            fifilename = fifilename.Substring(0, 15) + "*_A-5.csv"

            'ファイル一覧から最後に更新されたファイルを取得する
            fifilename = clsCommon.getLatestFilePath(strCsvFolder, fifilename)

            ' Whatever path the newest-file lookup returns, it must exist on disk; if not, the
            ' user is warned, Decide and Print are hidden, and the tables stay empty.
            If Not System.IO.File.Exists(fifilename) Then

                '「該当するファイルがありません」メッセージ呼び出し
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.btnDecide.Hide()
                Me.btnPrint.Hide()
                Exit Sub
            End If

            ' Stores the result of geFileName for the chosen path in the form-level CsvName.
            CsvName = geFileName(fifilename)

            'データの入力
            gakusyu = New ArrayList()
            strKariCsvName = fifilename
            ' InputCSV reports success as a Boolean and fills gakusyu with one record object per
            ' CSV line; the leading 3 is passed as it stands.
            bFileSelectFlg = clsCsvCommon.InputCSV(3, strKariCsvName, gakusyu, 0, "")

            ' Both conditions are needed: a successful read that produced no records takes the
            ' warning branch. With exactly one record (Count = 1), the loop below runs zero times
            ' and the success path still runs with empty tables.
            If bFileSelectFlg And Not (gakusyu.Count = 0) Then
                '読み込むCSVファイル名を取得
                strInCsvName = gakusyu.Item(0).strCSVFileName
                '通知日
                dtpTuutibi = gakusyu.Item(0).strCerDay
                '申請回、更正回の取得
                iSinseiNo = gakusyu.Item(0).strSinSeiKai
                iModifyNo = gakusyu.Item(0).strSyuuseiKai

                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

                ' Starts at 1 because item 0 holds the file-level values, not a person.
                For i = 1 To gakusyu.Count - 1 '１行目は除く
                    ' The base and income rows are only added to their tables at the end of this
                    ' iteration, after the state, add-on and detail rows for the same person.
                    dtr = Me.dstData.Tables(T_JKSDAITYO_BASE).NewRow
                    dtrSyunyu = Me.dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

                    '認定ID
                    strCertificationIdFlg1 = gakusyu(i).strNinteiNo
                    ' The certification ID is the key copied into every income, state, add-on and
                    ' detail row created for this record.
                    dtr("CERTIFICATION_ID") = strCertificationIdFlg1

                    '氏名
                    dtr("NAME") = gakusyu(i).strName

                    'フリガナ
                    dtr("NAME_KANA") = gakusyu(i).strKana

                    '限度額認定区分
                    dtr("CERTIFICATE_STATUS") = gakusyu(i).strKahi


                    '理由
                    dtr("REASON") = gakusyu(i).strKahiRiyuu


                    '文書番号
                    dtr("CBUNSYO_NO_OK") = gakusyu(i).strBunshoBangou

                    '生年月日
                    dtr("BIRTHDAY") = gakusyu(i).strBirthDay

                    '住所
                    dtr("ADDRESS") = gakusyu(i).strAddress

                    '入所年度
                    dtr("COURSE") = gakusyu(i).strKatei

                    '入所　施設入所 ...etc
                    dtr("APPLY_DAY") = gakusyu(i).strStartDay

                    '料金 
                    dtr("FEES") = gakusyu(i).strJugyou

                    ''自己負担限度額
                    dtr("REDUCE_AMOUNT") = gakusyu(i).strGenmengaku

                    '負担限度額
                    dtr("PLAN_PAY_AMOUNT") = gakusyu(i).strSikyuugaku

                    '残期間
                    dtr("ZANKIKAN") = gakusyu(i).strSikyuuGendo

                    '本人申請の有無
                    dtrSyunyu("SHINSEI_SHINAI_FLG") = gakusyu(i).strShinseiShinaiHito

                    '保護者１ 確認
                    dtrSyunyu("GUARDIAN_1_KAKUNIN") = gakusyu(i).strShotokuKakuninP1

                    '保護者１　所得区分
                    dtrSyunyu("GUARDIAN_1_INCOME") = gakusyu(i).strShotokuP1
                    dtrSyunyu("GUARDIAN_1_INCOME_2") = gakusyu(i).strShotokuP1_2

                    '保護者２   確認
                    dtrSyunyu("GUARDIAN_2_KAKUNIN") = gakusyu(i).strShotokuKakuninP2

                    '保護者2　所得区分
                    dtrSyunyu("GUARDIAN_2_INCOME") = gakusyu(i).strShotokuP2
                    dtrSyunyu("GUARDIAN_2_INCOME_2") = gakusyu(i).strShotokuP2_2


                    '加算区分
                    dtrSyunyu("KASAN_KBN") = gakusyu(i).strKasanKubun

                    '備考
                    dtr("BIKOU") = gakusyu(i).strBikou


                    '資格認定状態＝2(認定)の場合、認定日を登録する
                    If dtr("CERTIFICATE_STATUS") = "2" Then
                        ' Only status "2" gets a certification day; for any other status,
                        ' CERTIFICATE_DAY is left unset.
                        dtr("CERTIFICATE_DAY") = gakusyu(i).strNinteibi
                    End If

                    'DB登録に使用する項目
                    dtrSyunyu("CERTIFICATION_ID") = strCertificationIdFlg1

                    dtr("STATUS") = 1

                    ' A fresh empty Hashtable for each person, handed to funcCalcJKSDaityoDetail
                    ' below.
                    hshJokyo = New Hashtable()
                    ''期間の生成
                    'T_JKSDAITYO_BASE.APPLY_DAY 申請日（入所日）
                    dtmTouroku = CDate(dtr("APPLY_DAY"))

                    '残期間を取得
                    dtiZankikan = CType(dtr("ZANKIKAN"), Integer)

                    'T_JKSDAITYO_BASE.APPLY_DAY 申請日（入所日）＋残期間－１ = 100%負担の終了期間
                    dtmEndKikan = DateAdd(DateInterval.Month, dtiZankikan - 1, dtmTouroku)

                    '給付状況を生成する
                    dtbAddJokyo = clsCalcCommon.funcMakeJKSDaityoState(dtmTouroku, dtmEndKikan, "0")

                    'T_JKSDAITYO_BASE.APPLY_DAY 適用開始月～3年後月応答の期間
                    Dim strStartKikan As Date = clsCommon.funcStartKikan(dtr("APPLY_DAY"))
                    Dim strEndKikan As Date = clsCommon.funcEndKikan(dtr("APPLY_DAY"))
                    ' The comparison end date is derived from the period end and the three-year
                    ' window end; it bounds the status overwrite below.
                    dtmCompEndKikan = clsCommon.funcCompEndKikan(dtmEndKikan, strEndKikan)

                    ''状況管理の更新
                    'T_JKSDAITYO_BASE.CERTIFICATE_STATUS＝２？
                    If dtr("CERTIFICATE_STATUS") = "2" Then
                        ' From the apply day up to the comparison end date, the months are
                        ' re-marked with "2" for certified records and "99" for all others.
                        dtbAddJokyo = clsCalcCommon.funcModJKSDaityoState(dtmTouroku, dtmCompEndKikan, "2", dtbAddJokyo)
                    Else
                        dtbAddJokyo = clsCalcCommon.funcModJKSDaityoState(dtmTouroku, dtmCompEndKikan, "99", dtbAddJokyo)
                    End If

                    '加算状態に申請日～３年目の末日までの期間を登録する
                    hshKasan = clsCalcCommon.funcMakeJKSDaityoKasan(strStartKikan, strEndKikan, dtrSyunyu("KASAN_KBN"))

                    decJugyouryo = CType(dtr("FEES"), Decimal)
                    decSikyuGendogaku = CType(dtr("REDUCE_AMOUNT"), Decimal)
                    ' strGendogaku is a form-level string; CType throws if it is not numeric, as
                    ' it does for FEES and REDUCE_AMOUNT above.
                    decGendogaku = CType(strGendogaku, Decimal)
                    ' Returns a table of detail rows computed from the period, the fee and limit
                    ' amounts and the state and add-on tables; its rows are copied into the detail
                    ' table further down.
                    dtb = clsCalcCommon.funcCalcJKSDaityoDetail(dstData.Tables(T_JKSDAITYO_DETAIL), dtmTouroku, dtmEndKikan, decJugyouryo, decSikyuGendogaku, decGendogaku, dtbAddJokyo, hshJokyo, hshKasan)

                    '支給月額の計算を行う
                    decKingaku_1 = clsCalcCommon.funcGetSikyuGetsugaku(dtmTouroku, dtb, 3)
                    dtr("PLAN_BASE_AMOUNT") = decKingaku_1
                    decKingaku_2 = clsCalcCommon.funcGetSikyuGetsugaku(dtmTouroku, dtb, 4)
                    dtr("PLAN_ADD_AMOUNT") = decKingaku_2
                    decKingaku_3 = clsCalcCommon.funcGetSikyuGetsugaku(dtmTouroku, dtb, 5)
                    dtr("PLAN_PAY_AMOUNT") = decKingaku_3

                    '暫定支給額の登録
                    dtr("CREDIT_FLAG") = "0"

                    '要認定、認定時共通項目
                    '校種
                    dtr("SCHOOL_SYU") = clsDefine._strSchoolShu
                    '校種記号(学校コード)
                    dtr("SCHOOL_ID") = clsDefine._strSchoolCode

                    '適用開始年月
                    dtr("START_DT") = dtr("APPLY_DAY")

                    '２か月以上のショートステイがあるか
                    dtr("CERTIFICATION_ID_FLG") = 0

                    ' The income row is tied to the current processing year from clsDefine.
                    dtrSyunyu("TARGET_YEAR") = clsDefine._intShoriNendo

                    '期間区分
                    dtrSyunyu("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dtr("START_DT"))

                    '収入の期間区分
                    dtrSyunyu("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtr("START_DT"))

                    intMax = dtbAddJokyo.Count - 1

                    ' One state row per year key. Hashtable keys come back in no sorted order, so
                    ' rows are added in hash order, not by year.
                    For j = 0 To dtbAddJokyo.Keys.Count - 1
                        intNew = dtbAddJokyo.Keys(j)

                        '給付状況に１年度ずつ登録する
                        dtrJokyo = Me.dstData.Tables(T_JKSDAITYO_STATE).NewRow()

                        '対象年度の設定
                        dtrJokyo("TARGET_YEAR") = intNew

                        ' Month positions 1 to 12 map directly onto columns JUKYU_STATE_1 to
                        ' JUKYU_STATE_12.
                        For intDispGetu = 1 To 12 '配列番号
                            dtrJokyo("JUKYU_STATE_" & intDispGetu.ToString()) = dtbAddJokyo(intNew)(intDispGetu)
                        Next

                        dtrJokyo("CERTIFICATION_ID") = strCertificationIdFlg1


                        ' RowId is not changed inside this handler, so every state, add-on and
                        ' detail row of one import carries the same value.
                        dtrJokyo("ROW_ID") = RowId

                        'データテーブルへ追加
                        Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(dtrJokyo)

                    Next

                    '加算区分に１年度ずつ登録する
                    For intKasanGetu = 0 To hshKasan.Keys.Count - 1
                        intKasanKbn = hshKasan.Keys(intKasanGetu)

                        dtrKasan = Me.dstData.Tables(T_JKSDAITYO_KASAN).NewRow()

                        '対象年度の設定
                        dtrKasan("TARGET_YEAR") = intKasanKbn

                        For intDispGetu = 1 To 12 '配列番号
                            dtrKasan("KASAN_KBN_" & intDispGetu.ToString()) = hshKasan(intKasanKbn)(intDispGetu)
                        Next

                        dtrKasan("CERTIFICATION_ID") = strCertificationIdFlg1


                        dtrKasan("ROW_ID") = RowId

                        'データテーブルへ追加
                        Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(dtrKasan)
                    Next

                    ' Each computed detail row gets the person's ID and RowId and is then copied
                    ' into the detail table with ImportRow, which copies the values and row state.
                    For intKbnLoop = 0 To dtb.Rows.Count - 1
                        dtb.Rows(intKbnLoop)("CERTIFICATION_ID") = strCertificationIdFlg1
                        dtb.Rows(intKbnLoop)("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtb.Rows(intKbnLoop))
                    Next

                    'データテーブルへ追加
                    Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(dtr)
                    Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(dtrSyunyu)

                Next

                ' AcceptChanges marks every imported row as Unchanged before the grid is filled
                ' from the tables.
                setStatus()
                dstData.AcceptChanges()
                setDataGridView()
                Me.dgvRegister.ClearSelection()

                'ボタン等の活性化・非活性化
                Me.btnDecide.Show()
                ' Cleared after an import; btnDecide_Click sets it back to True after a successful
                ' save.
                bDispFlg = False

                'CSVファイル削除
                clsCsvCommon.funcRemoveFolderCSV(fifilename)

                '「取込が完了しました」メッセージ呼び出し
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Else
                ' Covers both a failed read and a read that returned no records; Decide stays
                ' hidden so nothing can be confirmed.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", mansyu, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.btnDecide.Hide()
            End If
            ' Print is hidden after every import attempt that gets this far; only display or a
            ' successful confirm shows it again.
            Me.btnPrint.Hide()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Call clsCommon.subException(Me, ex)

        Finally
            'プログレスバー表示終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnCsvIn_Click：終了", Nothing)
        End Try
        ''try end↑---------------------------------------------------------------------------------
    End Sub

#Region "btnDisp_Click"

    ''' <summary>
    ''' btnDisp_Click() クエリ条件を指定し、表示を行う。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        ''try start↓---------------------------------------------------------------------------------
        Try
            ' Reloads saved data instead of a CSV: tables are emptied and accepted, filled by
            ' DataSearch with False, then shown read-only with Decide hidden.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnDisp_Click：開始", Nothing)

            'プログレスバー表示開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「表示してもよろしいですか？」メッセージ呼び出し
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then
                ' As in the import handler, leaving here still runs the Finally block that hides
                ' the progress bar.
                Exit Sub
            End If

            ''データテーブルをクリアする。
            '用途：「表示」ボタン押下時に表示されるデータのクリア用

            Me.dgvRegister.Rows.Clear()

            'データテーブル初期化
            Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()

            ' Accepting the cleared tables leaves no pending deletions behind before DataSearch
            ' refills them.
            Me.dstData.AcceptChanges()

            '検索処理 
            Call DataSearch(dstData, False)

            '文書番号を変数化
            Call setDispBunsyoNo()

            ' Same refresh order as the import: status, accept, then grid.
            setStatus()
            Me.dstData.AcceptChanges()
            setDataGridView()


            'ボタン等の活性化・非活性化
            bDispFlg = False

            'データがないとき
            If Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then '更新データがない
                ' With no base rows, the user is warned and Print stays hidden; otherwise Print is
                ' offered.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.btnPrint.Hide()
            Else
                Me.btnPrint.Show()
            End If

            ' Decide is hidden after a display, so only rows staged by an import can be confirmed.
            Me.btnDecide.Hide()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Call clsCommon.subException(Me, ex)
        Finally
            'プログレスバー表示終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnDisp_Click：終了", Nothing)
        End Try
        ''try end↑---------------------------------------------------------------------------------
    End Sub

#End Region

#Region "btnDecide_Click"
    ''' <summary>
    ''' btnDecide_Click(),登録処理を行う。
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click

        ' Holds the result of updateDB, which decides between reload and the error message.
        Dim blnRet As Boolean = False

        Try
            ' Checks run in order and any failure stops before updateDB: both document numbers
            ' present, each within 40 bytes, no tab in text controls, no duplicate state, then
            ' optional student checks.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnDecide_Click：開始", Nothing)

            'プログレスバー表示開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「確定してもよろしいですか？」メッセージ呼び出し
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then
                Exit Sub
            End If


            '文書番号（認可）の未入力チェック
            If (IsNothing(Me.txtCBunSyoNoOk.Text) Or Trim(Me.txtCBunSyoNoOk.Text) = "") Then
                '「認定文書番号（認可）が未入力です」
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            '文書番号（不認可）の未入力チェック
            If (IsNothing(Me.txtCBunSyoNoNg.Text) Or Trim(Me.txtCBunSyoNoNg.Text) = "") Then
                '「認定文書番号（不認可）が未入力です」
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（不認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub

            End If

            '文書番号（認可）入力値バイト数チェック
            If clsCommon.CheckByteCount(Me.txtCBunSyoNoOk.Text, 40) = False Then
                ' The byte-limit message comes from the clsCsvCommon message set, with the field
                ' name and 40 as its parameters.
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return
            End If
            '文書番号（不認可）入力値バイト数チェック
            If clsCommon.CheckByteCount(Me.txtCBunSyoNoNg.Text, 40) = False Then
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return
            End If

            'タブコード文字チェック
            If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                ' Returns without showing a message of its own when a tab character is found in a
                ' text control.
                Return
            End If

            '状況管理テーブルの重複チェック
            If DuplicateStateManegeSearch() = True Then
                ' A duplicate in the state management table blocks the save.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                'プログレスバー表示終了
                Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                Exit Sub
            End If

            '状況管理テーブルの認定区分をみて学籍状態を判断する。
            If DisideStateManegeSearch() = True Then
                ''' 「確定した時点で学籍が作成されますがよろしいですか？」メッセージ呼び出し
                If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK) Then
                    'プログレスバー表示終了
                    Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                ''' 学籍作成用チェック処理
                If StudentShinseiCheck() = False Then  '認定チェックエラーあり
                    'プログレスバー表示終了
                    Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

            End If

            'トランザクション開始
            blnRet = updateDB()

            If blnRet = True Then '更新処理が完了 
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ' After a successful save, the tables are emptied and accepted, then reloaded by
                ' DataSearch with True and redisplayed.
                Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

                Me.dstData.AcceptChanges()

                ' The application number read from the imported file is stored in slot 4 of the
                ' report parameters before the reload.
                arReportsParam(4) = iSinseiNo

                Call DataSearch(dstData, True)

                '文書番号を変数化
                Call setDispBunsyoNo()
                setStatus()
                setDataGridView()
                ' Marks the screen as showing saved data, the reverse of the False set by import
                ' and display.
                bDispFlg = True
                Me.btnDecide.Hide()
            Else
                clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' The Finally block still hides the progress bar and logs the end.
                Exit Sub
            End If


            'データ件数が0件の場合

            If Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                ' Print is offered only when the reload returned base rows.
                Me.btnPrint.Show()
            Else
                Me.btnPrint.Hide()
            End If

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        Finally
            'プログレスバー表示終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
