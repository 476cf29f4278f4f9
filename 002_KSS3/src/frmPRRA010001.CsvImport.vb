'----------------------------------------------------------------------
'[クラス]frmPRRA010001
'
'[機  能]授業料等軽減費支給資格認定審査帳票
'
'[備  考]
'----------------------------------------------------------------------
'[変更履歴]
'
'
'----------------------------------------------------------------------
Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form


#Region " 定数定義 "

#End Region

#Region "変数"

    '表示データ件数格納用データセット

    '読込CSVファイル名
    '申請日
    '申請回

#End Region

#Region " コントロール "

#End Region

#Region " CSV取込処理（前処理） "

    '----------------------------------------------------------------------
    '[機  能]選択されたCSVファイルをデータセットに取込み
    '
    '[備  考]
    '----------------------------------------------------------------------
    '[変更履歴]
    '
    '
    '----------------------------------------------------------------------
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        ' The import is guarded by a confirmation prompt and by checks that the input folder and
        ' its archive subfolder exist. All parsing and table building is handed to setCsv2DSet,
        ' and this handler only sets the Decide and Print buttons and shows the result message.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnCsvIn_Click：開始", Nothing)

            ' The progress display appears before the confirmation prompt, so even a Cancel
            ' reaches the Finally block that hides it again.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '　取込CSVファイル名
            Dim strInCsvFileName As String
            '　取込CSVファイルデータ格納配列
            Dim ary2Row As ArrayList
            Dim ary3Row As ArrayList

            '↓取込フォルダがない場合は処理終了
            Dim strFolder As String        'フォルダパス名

            ' Only OK continues; with Button2 as the default, pressing Enter cancels, and nothing
            ' has been cleared yet at that point.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            'データグリッドビューの初期化
            Me.dgvRegister.Rows.Clear()

            '表示データ件数格納用データセットのクリア
            Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            ' The grid and the tables are cleared before the file lookup, so a missing file leaves
            ' an empty screen rather than the previous import. setCsv2DSet clears them again after
            ' a successful read.
            Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            ''↓201809 仕様変更対応 追加
            Me.dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            ''↑201809 仕様変更対応
            strInCsvFileName = ""
            ary2Row = New ArrayList
            ary3Row = New ArrayList

            ' The input folder sits under the configured CSV root, and setCsv2DSet builds the same
            ' path on its own.
            strFolder = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請")

            ' A False result ends the handler with no message from this method; the Finally block
            ' still hides the progress display.
            If clsCommon.funcCheckFolder(strFolder) = False Then
                Exit Sub
            End If


            ' The archive subfolder must already exist before any import starts, because the
            ' imported CSV is moved aside at the end of setCsv2DSet.
            If clsCommon.funcCheckFolder(System.IO.Path.Combine(strFolder, "99_取込済みCSV")) = False Then
                Exit Sub
            End If

            '↓CSVファイルの存在チェック
            'CSV更新フォルダに申請書ファイルが無い場合
            ''対象年度(2バイト) + 学校種別(2バイト) + 学校コード(2バイト) + 帳票種別(2バイト) + [1:審定依頼書/3:支給認定証/4:受給資格者名簿 */A-1*/A-2*/A-3*/A-4* 
            clsCsvCommon.funcMakeCSVFileName(strInCsvFileName)
            '帳票種別を変更
            strInCsvFileName = strInCsvFileName.Substring(0, 15) + "*_A-1.csv"
            ' The generated base name is cut to its first 15 characters and "*_A-1.csv" is
            ' appended to make a wildcard, and getLatestFilePath picks one matching path. A base
            ' name shorter than 15 characters makes Substring throw, and the Catch block reports
            ' it.
            strInCsvFileName = clsCommon.getLatestFilePath(strFolder, strInCsvFileName)
            ' With no usable file, both Decide and Print are hidden, so neither can act on the
            ' tables that were just cleared.
            If System.IO.File.Exists(strInCsvFileName) = False Then
                'メッセージ表示
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ''ボタン非表示
                Me.btnDecide.Hide()
                Me.btnPrint.Hide()
                ' Return in a Sub still runs the Finally block, so the progress display is hidden
                ' and the end trace is written.
                Return
            End If

            'CSV⇒データセットの取り込み
            If setCsv2DSet() Then

                ' Decide is shown only when setCsv2DSet returns True. The file search above is
                ' only a precheck, because setCsv2DSet repeats the same lookup itself.
                Me.btnDecide.Show()
                Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            Else

                ' A False result also covers exceptions inside setCsv2DSet, so the user then sees
                ' that method's exception handling followed by this warning.
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            End If

            '印刷印を非表示
            Me.btnPrint.Hide()

        Catch ex As Exception
            ' Exceptions from the prompts, folder checks or name building end here, and the
            ' Finally block still runs.
            Call clsCommon.subException(Me, ex)
        Finally
            ' This runs on every path, including the early Exit Sub returns, so it pairs with the
            ' subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) call above.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub

    '----------------------------------------------------------------------
    '[機  能]CSVファイルの内容を各内部データテーブルに展開する(全部)
    '
    '[備  考]
    '----------------------------------------------------------------------
    '[変更履歴]
    '
    '
    '----------------------------------------------------------------------
    Private Function setCsv2DSet() As Boolean
        ' The newest A-1 CSV is read into ary2Row, file-level values are taken from element 0, and
        ' each applicant record from element 3 on is expanded into one BASE row, one SYUNYU row,
        ' and several STATE, KASAN and DETAIL rows. The rows of one applicant share a new RowId.
        ' Elements 1 and 2 go to the office and school updates after the loop.
        Dim strInCsvFileName As String
        Dim dbRow As DataRow
        Dim blnRet As Boolean
        Dim aryRsltSyotoku As ArrayList
        Dim strFolder As String        'フォルダパス名
        Dim dtStartK As DateTime
        Dim decJugyoryoOnce As Decimal
        Dim decGenmengaku As Decimal
        Dim strGetsugaku As Decimal

        strInCsvFileName = ""
        Dim ary2Row As ArrayList = New ArrayList
        '台帳ファイルの内容
        Dim ary3Row As ArrayList = New ArrayList

        ' The default result is True; only a failed read or a caught exception returns False.
        setCsv2DSet = True

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]setCsv2DSet：開始", Nothing)

            ' 20210208 概算・確定対応
            strFolder = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請")

            'CSV更新フォルダから申請書ファイルを取得。
            clsCsvCommon.funcMakeCSVFileName(strInCsvFileName)
            '帳票種別を変更
            strInCsvFileName = strInCsvFileName.Substring(0, 15) + "*_A-1.csv"
            ' The lookup matches btnCsvIn_Click exactly, so it finds the file the caller already
            ' checked, unless the folder changed in between.
            strInCsvFileName = clsCommon.getLatestFilePath(strFolder, strInCsvFileName)

            ' The leading 2 and the trailing arguments are passed through unchanged. On success,
            ' each element of ary2Row is a record object whose properties are read late-bound
            ' below.
            blnRet = clsCsvCommon.InputCSV(2, strInCsvFileName, ary2Row, 0, "")
            'CSV⇒データセットの取り込みに成功した場合
            If blnRet = True Then

                'データグリッドビューの初期化
                Me.dgvRegister.Rows.Clear()
                'CSVファイル名格納
                Me.strInCsvName = ary2Row(0).strCSVFileName
                ' The file name, application date, application round and correction count come
                ' only from element 0 and are kept on the form for later steps.
                Me.dtpSinseibi = ary2Row(0).strCerDay
                Me.iSinseiNo = ary2Row(0).strSinSeiKai
                Me.iModifyNo = ary2Row(0).strSyuuseiKai

                '表示データ件数格納用データセットのクリア
                Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                ' The tables are cleared again because this method can be reached with rows still
                ' present; every row added below is new.
                Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                ''↓201809 仕様変更対応 追加
                Me.dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

                '２行目は学校情報なのでスキップする
                For iCnt As Integer = 3 To ary2Row.Count - 1
                    'データセットへ格納
                    Dim strNinteiNo As String '認定No

                    '表示データ件数格納用データセットの行設定
                    dbRow = Me.dstData.Tables(T_JKSDAITYO_BASE).NewRow
                    ' Each applicant gets exactly one SYUNYU row next to its BASE row, linked by
                    ' CERTIFICATION_ID and ROW_ID.
                    Dim dbRowSyunyu As DataRow = Me.dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

                    ' The certification number is kept in a local because it is stamped onto the
                    ' rows of every child table for this applicant.
                    strNinteiNo = ary2Row(iCnt).strNinteiNo
                    '認定Noを格納
                    dbRow.Item("CERTIFICATION_ID") = strNinteiNo
                    '整理番号を格納(ファイラの値)
                    dbRow.Item("REGISTER_ID") = ary2Row(iCnt).strToosiNo
                    '氏名を格納
                    dbRow.Item("NAME") = ary2Row(iCnt).strName
                    '氏名（カナ）を格納
                    dbRow.Item("NAME_KANA") = ary2Row(iCnt).strKana
                    '申請書添付理由が「1：就学支援金と同時申請」の場合、
                    If ary2Row(iCnt).strKasanKubun = "1" Then
                        'ステータスを99(加算申請)
                        dbRow.Item("CERTIFICATE_STATUS") = "99"
                    Else
                        'ステータスを2(審定依頼)
                        dbRow.Item("CERTIFICATE_STATUS") = "2"
                    End If
                    '申請しない人が「1」の場合、
                    If ary2Row(iCnt).strShinseiShinaiHito = "1" Then
                        'ステータスを99(不認定)
                        dbRow.Item("CERTIFICATE_STATUS") = "99"
                    End If
                    '処理事由
                    dbRow.Item("REASON") = ""
                    '生年月日を格納
                    dbRow.Item("BIRTHDAY") = ary2Row(iCnt).strBirthDay
                    '住所を格納
                    dbRow.Item("ADDRESS") = ary2Row(iCnt).strAddress
                    '課程を格納
                    dbRow.Item("COURSE") = ary2Row(iCnt).strKatei
                    '申請を格納
                    dbRow.Item("APPLY_DAY") = ary2Row(iCnt).strStartDay

                    '通信業務授業料(単位修得数加算適用分を含む)を格納
                    dbRow.Item("FEES") = ary2Row(iCnt).strJugyou
                    '減免額を格納
                    dbRow.Item("REDUCE_AMOUNT") = ary2Row(iCnt).strGenmengaku
                    '支給額を格納
                    dbRow.Item("PLAN_PAY_AMOUNT") = ary2Row(iCnt).strSikyuugaku
                    '残期間を格納
                    dbRow.Item("ZANKIKAN") = ary2Row(iCnt).strSikyuuGendo
                    '学資保証機構においてシステムに登録された備考欄の申請書記載事項を格納
                    dbRow.Item("BIKOU") = ary2Row(iCnt).strBikou


                    ' The guardian income fields are stored as read from the CSV. For applicants
                    ' who are not flagged as non-applying, they are replaced by the results of
                    ' funcRsltSyotokuGendo below.
                    dbRowSyunyu.Item("CERTIFICATION_ID") = strNinteiNo
                    '修正（申請しない人：保護者１の所得額＝0の時）
                    dbRowSyunyu.Item("SHINSEI_SHINAI_FLG") = ary2Row(iCnt).strShinseiShinaiHito
                    dbRowSyunyu.Item("GUARDIAN_1_KAKUNIN") = ary2Row(iCnt).strShotokuKakuninP1
                    dbRowSyunyu.Item("GUARDIAN_1_INCOME") = ary2Row(iCnt).strShotokuP1
                    dbRowSyunyu.Item("GUARDIAN_1_INCOME_2") = ary2Row(iCnt).strShotokuP1_2
                    dbRowSyunyu.Item("GUARDIAN_2_KAKUNIN") = ary2Row(iCnt).strShotokuKakuninP2
                    dbRowSyunyu.Item("GUARDIAN_2_INCOME") = ary2Row(iCnt).strShotokuP2
                    dbRowSyunyu.Item("GUARDIAN_2_INCOME_2") = ary2Row(iCnt).strShotokuP2_2
                    ' The raw KASAN_KBN is kept so it can be compared with element 4 of the
                    ' income-limit result, and it is also the selector for funcMakeJKSDaityoKasan.
                    dbRowSyunyu.Item("KASAN_KBN") = ary2Row(iCnt).strKasanKubun
                    '20170621 START
                    '行ID
                    '' 20210209 概算・確定対応
                    RowId = RowId + 1
                    ' RowId is a form-level counter that is raised once per applicant and not
                    ' reset in this method. The same value goes on the BASE, SYUNYU, STATE, KASAN
                    ' and DETAIL rows of that applicant so they can be joined.
                    dbRow.Item("ROW_ID") = RowId
                    dbRowSyunyu.Item("ROW_ID") = RowId
                    '20170621 END

                    ' ↓[ 2009追加 ] 所得制限判定
                    If ary2Row(iCnt).strShinseiShinaiHito <> "1" Then

                        '申請日より集約対象年度算出
                        Dim strShinseiDay As String = String.Empty
                        ' The month handed to the income-limit check is the application date as
                        ' yyyyMM, or the processing year followed by "04" when APPLY_DAY is empty
                        ' or not a date.
                        Dim dtShinseiShuyakuDay As Date

                        ' This fallback serves only the income check. The period calculation
                        ' further down converts APPLY_DAY to a Date directly, so an unusable date
                        ' raises there, and the method returns False.
                        If Not String.IsNullOrEmpty(dbRow.Item("APPLY_DAY").ToString) AndAlso IsDate(dbRow.Item("APPLY_DAY").ToString) Then
                            dtShinseiShuyakuDay = CDate(dbRow.Item("APPLY_DAY").ToString)
                            strShinseiDay = dtShinseiShuyakuDay.ToString("yyyyMM")
                        Else
                            '申請日なしの場合、日を仮に今年の4月でセット
                            strShinseiDay = clsDefine._intShoriNendo.ToString & "04"
                        End If

                        ' The school type, the course and the six guardian values go in. Elements
                        ' 0 to 3 of the result replace the four income values, and element 4 is
                        ' compared with KASAN_KBN.
                        aryRsltSyotoku = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strShinseiDay,
                                                                                                         dbRowSyunyu.Item("GUARDIAN_1_KAKUNIN"),
                                                                                                         dbRowSyunyu.Item("GUARDIAN_1_INCOME"),
                                                                                                         dbRowSyunyu.Item("GUARDIAN_1_INCOME_2"),
                                                                                                         dbRowSyunyu.Item("GUARDIAN_2_KAKUNIN"),
                                                                                                         dbRowSyunyu.Item("GUARDIAN_2_INCOME"),
                                                                                                         dbRowSyunyu.Item("GUARDIAN_2_INCOME_2"),
                                                                                                         "1")

                        '2017/10/18(2017夏の異動対応 End)
                        dbRowSyunyu.Item("GUARDIAN_1_INCOME") = aryRsltSyotoku(0).ToString
                        dbRowSyunyu.Item("GUARDIAN_1_INCOME_2") = aryRsltSyotoku(1).ToString
                        dbRowSyunyu.Item("GUARDIAN_2_INCOME") = aryRsltSyotoku(2).ToString
                        ' After the overwrite, a KASAN_KBN equal to element 4 gives STATUS 1, and
                        ' any difference gives STATUS 3.
                        dbRowSyunyu.Item("GUARDIAN_2_INCOME_2") = aryRsltSyotoku(3).ToString
                        '２．所得制限策定額に基づく 加算対象外判定
                        '（加算適用されていたが、所得制限の結果加算外となった場合）
                        If dbRowSyunyu.Item("KASAN_KBN") = aryRsltSyotoku(4).ToString Then
                            '「加算なし」の支給額を採用する
                            dbRow.Item("STATUS") = 1
                        Else
                            '「加算」の支給額を採用する
                            dbRow.Item("STATUS") = 3
                        End If
                        ' ↑[ 2009追加 ] 所得制限判定
                        '***最大審査までに不認定が判明している場合は状態を不認定とする。***
                        '保護者１の所得額確認＝3　or　保護者２の所得額確認＝3のとき
                        If dbRowSyunyu.Item("GUARDIAN_1_KAKUNIN") = "3" _
                        Or dbRowSyunyu.Item("GUARDIAN_2_KAKUNIN") = "3" Then
                            ' A KAKUNIN value of "3" for either guardian forces status "99",
                            ' whatever the add flag decided earlier.
                            dbRow.Item("CERTIFICATE_STATUS") = "99"
                        End If
                    Else
                        '申請しない人が「1」の場合、
                        dbRow.Item("STATUS") = 1
                        ' Non-applicants skip the income-limit check and always end with STATUS 1
                        ' and status "99".
                        dbRow.Item("CERTIFICATE_STATUS") = "99"
                    End If
                    '↓備考の編集
                    If dbRow.Item("CERTIFICATE_STATUS").ToString = "99" Then
                        '→ステータスが不認定の場合、不認定理由を設定
                        If dbRowSyunyu.Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                            ' The reasons are checked in a fixed order: non-applicant, then
                            ' KASAN_KBN "1", then KAKUNIN "3". Each way this method reaches "99"
                            ' matches one branch, so every "99" row gets a REASON. If both
                            ' KASAN_KBN "1" and KAKUNIN "3" hold, the income-limit reason wins.
                            dbRow.Item("REASON") = clsDefine._strFuninteiRiyuShinseiNashi
                        ElseIf dbRowSyunyu.Item("KASAN_KBN").ToString = "1" Then
                            dbRow.Item("REASON") = clsDefine._strFuninteiRiyuSyotokuSeigen
                        ElseIf dbRowSyunyu.Item("GUARDIAN_1_KAKUNIN").ToString = "3" Or dbRowSyunyu.Item("GUARDIAN_2_KAKUNIN").ToString = "3" Then
                            dbRow.Item("REASON") = clsDefine._strFuninteiRiyuSyoruiFubi
                        End If
                    End If

                    ''↓201809 仕様変更対応 追加 

                    'WORK用状態テーブル
                    Dim hasJksState As New Hashtable
                    ' ↓ 支給が出ない期間をデフォルトで作成
                    '１．認定期間中の状態を取得する。
                    Dim dtFrom4 As Date
                    ' The period runs from the application month for ZANKIKAN months inclusive.
                    ' For example, ZANKIKAN 12 from an April start gives dtTo4 in the following
                    ' March, because 12 - 1 = 11 months are added.
                    dtFrom4 = dbRow.Item("APPLY_DAY")
                    Dim iKikanMonth4 As Integer
                    iKikanMonth4 = dbRow.Item("ZANKIKAN")
                    Dim dtTo4 As Date
                    dtTo4 = CDate(DateAdd(DateInterval.Month, iKikanMonth4 - 1, dtFrom4))
                    ' dictFgs is used below as a map from year keys to month values indexed 1 to
                    ' 12, all set to "0" at first.
                    Dim dictFgs As Hashtable = clsCalcCommon.funcMakeJKSDaityoState(dtFrom4, dtTo4, "0")

                    '▽▽通信 2011追加 2014.12.10 修正
                    dtStartK = clsCommon.funcStartKikan(dbRow.Item("APPLY_DAY"))
                    Dim dtEndK As Date = clsCommon.funcEndKikan(dbRow.Item("APPLY_DAY"))
                    '↑↑通信 2011追加 2014.12.10 修正
                    Dim dtModiTo4 As Date
                    ' Only the state update below uses this adjusted end date; the detail
                    ' calculation receives the unadjusted dtTo4.
                    dtModiTo4 = clsCommon.funcCompEndKikan(dtTo4, dtEndK)

                    ' Status "2" marks the covered months "2", and any other status, including
                    ' "99", marks them "99".
                    If dbRow.Item("CERTIFICATE_STATUS") = "2" Then
                        ' ↑ 支給が出ない期間をデフォルトで作成
                        ' ステータス更新
                        dictFgs = clsCalcCommon.funcModJKSDaityoState(dtFrom4, dtModiTo4, "2", dictFgs)
                    Else
                        dictFgs = clsCalcCommon.funcModJKSDaityoState(dtFrom4, dtModiTo4, "99", dictFgs)
                    End If

                    Dim hasKasan As Hashtable
                    '通信業に変更 2011.09.26
                    '２．認定期間中の状態中加算日数を取得する。
                    hasKasan = clsCalcCommon.funcMakeJKSDaityoKasan(dtStartK, dtEndK, dbRowSyunyu.Item("KASAN_KBN"))

                    decJugyoryoOnce = dbRow.Item("FEES")
                    decGenmengaku = dbRow.Item("REDUCE_AMOUNT")
                    ' The form's strGendogaku limit is the same value for every applicant in the
                    ' file.
                    strGetsugaku = Me.strGendogaku
                    '−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−−
                    '３ 授業料等軽減費支給額を求める

                    '２ 授業料(亦、加算日数を反映したもの)/認定期間から
                    '  →　3.4. 7月資料請求時の　増額／通常支給月額を求める
                    Dim dbDtl As DataTable
                    ' The empty hasJksState Hashtable and both maps are passed together with fees,
                    ' reduction and limit. The returned table provides the monthly amounts read
                    ' below and the rows copied into DETAIL.
                    dbDtl = clsCalcCommon.funcCalcJKSDaityoDetail( _
                                                    dstData.Tables(T_JKSDAITYO_DETAIL), _
                                                    dtFrom4, _
                                                    dtTo4, _
                                                    decJugyoryoOnce, _
                                                    decGenmengaku, _
                                                    strGetsugaku, _
                                                    dictFgs, _
                                                    hasJksState, _
                                                    hasKasan)

                    '基本額
                    Dim decSikyuKihon As Decimal
                    ' Three reads of dbDtl at dtFrom4, with selectors 3, 4 and 5, supply the base,
                    ' increase and pay amounts.
                    decSikyuKihon = clsCalcCommon.funcGetSikyuGetsugaku(dtFrom4, dbDtl, 3)
                    dbRow.Item("PLAN_BASE_AMOUNT") = decSikyuKihon
                    '増額
                    Dim decKasan As Decimal
                    decKasan = clsCalcCommon.funcGetSikyuGetsugaku(dtFrom4, dbDtl, 4)
                    dbRow.Item("PLAN_ADD_AMOUNT") = decKasan

                    '↑↑201809 仕様変更対応 追加

                    '支給月額を設定
                    Dim decSikyuGetsugaku As Decimal
                    decSikyuGetsugaku = clsCalcCommon.funcGetSikyuGetsugaku(dtFrom4, dbDtl, 5)
                    ' The PLAN_PAY_AMOUNT taken from the CSV earlier is replaced here by the
                    ' calculated monthly amount.
                    dbRow.Item("PLAN_PAY_AMOUNT") = decSikyuGetsugaku
                    dbRow.Item("CREDIT_FLAG") = "0"
                    dbRow.Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                    dbRow.Item("SCHOOL_ID") = clsDefine._strSchoolCode
                    ' START_DT copies APPLY_DAY, and the period category and income period below
                    ' are both derived from it.
                    dbRow.Item("START_DT") = dbRow.Item("APPLY_DAY")
                    dbRow.Item("CERTIFICATION_ID_FLG") = 0

                    dbRowSyunyu.Item("TARGET_YEAR") = clsDefine._intShoriNendo  '対象年度
                    dbRowSyunyu.Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dbRow.Item("START_DT"))
                    dbRowSyunyu.Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dbRow.Item("START_DT"))

                    'フィールド　２〜のセット
                    '--------------------------------------
                    '   年度ごとにfor
                    '   　月ごとにfor
                    '           状態テーブルへ書きこみ
                    'next
                    'next
                    '--------------------------------------
                    Dim intKeys As Integer
                    intKeys = dictFgs.Count - 1
                    ' Each year key in dictFgs becomes one STATE row, with JUKYU_STATE_1 to 12
                    ' filled from month indexes 1 to 12. Hashtable key order is not defined, so
                    ' the year order of these rows is not fixed.
                    For i As Integer = 0 To dictFgs.Keys.Count - 1
                        '       年度アサイン
                        Dim iNendo As Integer
                        iNendo = dictFgs.Keys(i)
                        ' *** 対象年度. 1年目 テーブル列の設定
                        Dim dbDtlRowJks As DataRow
                        dbDtlRowJks = Me.dstData.Tables(T_JKSDAITYO_STATE).NewRow

                        dbDtlRowJks.Item("TARGET_YEAR") = iNendo
                        For j As Integer = 1 To 12
                            dbDtlRowJks("JUKYU_STATE_" & j.ToString) = dictFgs(iNendo)(j)
                        Next
                        dbDtlRowJks.Item("CERTIFICATION_ID") = strNinteiNo
                        dbDtlRowJks.Item("ROW_ID") = RowId
                        Me.dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(dbDtlRowJks)

                    Next

                    'フィールド　２〜のセット
                    '--------------------------------------
                    '   年度ごとにfor
                    '   　月ごとにfor
                    '           加算テーブルへ書きこみ
                    'next
                    'next
                    '--------------------------------------
                    For i As Integer = 0 To hasKasan.Keys.Count - 1
                        '       年度アサイン
                        Dim iNendo As Integer
                        ' The KASAN rows follow the same one-row-per-year pattern, with
                        ' KASAN_KBN_1 to 12 taken from hasKasan.
                        iNendo = hasKasan.Keys(i)
                        ' *** 対象年度. 1年目 テーブル列の設定
                        Dim dbDtlRowJks As DataRow
                        dbDtlRowJks = Me.dstData.Tables(T_JKSDAITYO_KASAN).NewRow

                        dbDtlRowJks.Item("TARGET_YEAR") = iNendo
                        For j As Integer = 1 To 12

                            dbDtlRowJks("KASAN_KBN_" & j.ToString) = hasKasan(iNendo)(j)


                        Next
                        dbDtlRowJks.Item("CERTIFICATION_ID") = strNinteiNo
                        dbDtlRowJks.Item("ROW_ID") = RowId
                        Me.dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(dbDtlRowJks)

                    Next


                    'フィールド　２〜のセット
                    '--------------------------------------
                    '   年度ごとにfor
                    '   　月ごとにfor
                    '           明細テーブルへ書きこみ
                    'next
                    'next
                    '--------------------------------------
                    For intRowCnt = 0 To dbDtl.Rows.Count - 1
                        ' Each detail row is stamped with the applicant's keys before ImportRow
                        ' copies it into the dataset's DETAIL table.
                        dbDtl.Rows(intRowCnt).Item("CERTIFICATION_ID") = strNinteiNo
                        dbDtl.Rows(intRowCnt).Item("ROW_ID") = RowId
                        Me.dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dbDtl.Rows(intRowCnt))
                    Next


                    ''↑201809 仕様変更対応 追加 
                    '台帳基本
                    Me.dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(dbRow)
                    '台帳所得
                    Me.dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(dbRowSyunyu)


                Next

                ' setStatus runs once all applicants are added. AcceptChanges then marks every
                ' imported row unchanged, so later change tracking starts from the imported state.
                Call setStatus()
                Me.dstData.AcceptChanges()

                '事業所マスタからパラメータ設定
                Call Me.UpdateSclSettisya(ary2Row(1))

                '学校マスタからパラメータ設定
                Call Me.UpdateSchool(ary2Row(2))

                'データグリッドビューの設定
                Call setDataGridView()

                'フラグ設定
                bDispFlg = False
                ' The screen parts are switched only after the grid is filled from the finished
                ' tables.
                Call dispParts(True)

                'フォルダ内に取込まれたCSVファイルを退避移動させる
                clsCsvCommon.funcRemoveFolderCSV(strInCsvFileName)
            Else
                ' A failed read returns False without a message here; the caller shows the failure
                ' warning.
                Return False
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
            ' After subException reports the error, the caller also shows its failure warning
            ' because False is returned.
            Return False
        Finally
            ' The end trace is written on every exit, including both False returns.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]setCsv2DSet：終了", Nothing)
        End Try

    End Function

#End Region

End Class
