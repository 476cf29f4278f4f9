' Supports the income-status notification screen: it loads work data from the school database,
' lists the certificate-status choices, exports applicant income rows to CSV, and imports such a
' CSV back into the shared dataset. Load and import both end the same way: the child calculation
' tables are emptied and each application row is recalculated through ClsCalcCommon. The standard
' or credit-based routine is chosen by the student's credit flag. All of this works on the
' form-wide g_dstData and g_dstCopy, together with g_drGendoMaster, g_strSchoolFile and
' g_intDispMode. Import first fetches the students named in the file by calling DataSearch with
' batched ID lists, then overwrites the matching rows with the CSV values.
Imports KSS3.clsDefine
Imports KSS3.clsDMCommon
Imports KSS3.clsUIDMCommon
Imports KSS3.clsMent
Imports KSS3.clsCsvCommon
Imports System.IO
Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

#Region "定数宣言"

#End Region
#Region "変数宣言"

#End Region

#Region "ワークデータを検索する"
    ''' <summary>
    ''' ワークデータを検索する
    ''' </summary>
    ''' <param name="dstData">[IO]データセット</param>
    ''' <param name="iDispMode">[IN]検索モード（0:新規 1:更新）</param>
    ''' <remarks></remarks>
    Private Sub WorkDataSearch(ByRef dstData As DataSet, ByVal iDispMode As Integer)

        Dim strCertificationId As String
        Dim drTmp As DataRow
        Dim intBef As Integer

        Dim strCreditFlg As String
        Dim dr As DataRow

        '内部変数初期化
        dstData.Clear()

        'DBオブジェクトを生成する
        Using db As New clsDBCommon

            ' The Finally block closes the connection and writes the end trace even when a fill or
            ' calculation throws; the exception is rethrown to the caller.
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "SearchWorkData：開始", Nothing)


                'SCHOOLDBに接続する
                db.Open(g_strSchoolFile)

                '生徒基本テーブルの履歴と最新の情報取得
                db.Fill(CreateSQL_SearchWorkShinseiInfo(), dstData.Tables(clsDefine.T_SHINSEIINFO))

                ' With no application rows, none of the other tables are filled, so they stay
                ' empty after the Clear above.
                If dstData.Tables(clsDefine.T_SHINSEIINFO).Rows.Count <> 0 Then

                    For Each drTmp In g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows
                        ' The far-future month acts as a "no start month" marker; turning it into
                        ' DBNull makes ToString return an empty string, so the recalculation loop
                        ' below skips these rows.
                        If drTmp("START_YM") = "9999/12/01" Then
                            drTmp("START_YM") = DBNull.Value
                        End If
                    Next


                    '条件テーブルの履歴と最新の情報取得
                    db.Fill(CreateSQL_SearchJksBase(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_BASE))               '支援対象状態テーブル
                    db.Fill(CreateSQL_SearchJksState(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_STATE))			'状態テーブル


                    db.Fill(CreateSQL_SearchJksKasan(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_KASAN))
                    db.Fill(CreateSQL_SearchJksTeishi(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_TEISHI))


                    db.Fill(CreateSQL_SearchJksDetail(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_DETAIL))
                    db.Fill(CreateSQL_SearchGroupInfo(iDispMode, ""), dstData.Tables(clsDefine.T_GROUP_INFO))
                    db.Fill(CreateSQL_SearchJksUnits(iDispMode, ""), dstData.Tables(clsDefine.T_JKSDAITYO_UNITS))		'単位数・入力固定値テーブル
                    'ワークデータから直接データ取得する形式
                    db.Fill(CreateSQL_SearchWorkJksSyunyu(), dstData.Tables(clsDefine.T_JKSDAITYO_SYUNYU))              '支援対象収入テーブル

                    '計算用ワークテーブル１を生成します。
                    g_dstCopy = g_dstData.Copy()

                    '計算用ワークテーブル２を生成します。
                    g_dstData.Tables(clsDefine.T_JKSDAITYO_STATE).Clear()

                    ' These child tables are emptied after g_dstCopy has taken its snapshot. The
                    ' per-row calculations then receive g_dstData and the unchanged copy, while
                    ' the snapshot keeps the values loaded from the database.
                    g_dstData.Tables(clsDefine.T_JKSDAITYO_KASAN).Clear()
                    g_dstData.Tables(clsDefine.T_JKSDAITYO_DETAIL).Clear()
                    g_dstData.Tables(clsDefine.T_JKSDAITYO_UNITS).Clear()
                    g_dstData.Tables(clsDefine.T_GROUP_INFO).Clear()

                    ' intBef is a row position, not an ID; it is handed to the calculation
                    ' routines, so the row order of the application table must not change while
                    ' this loop runs.
                    For intBef = 0 To dstData.Tables(clsDefine.T_SHINSEIINFO).Rows.Count - 1
                        strCertificationId = dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item(clsDefine.C_CERTIFICATION_ID).ToString
                        dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item(clsDefine.C_DGV_STATUS) = DataCheck(strCertificationId)

                        ' Rows whose DataCheck status is 2, or that have no start month, get no
                        ' income calculation; their status column is still updated above.
                        If dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item(clsDefine.C_DGV_STATUS) = 2 OrElse dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item("START_YM").ToString.Equals(String.Empty) Then
                            Continue For
                        End If

                        '単位制フラグの取得
                        strCreditFlg = "0"
                        ' The student is matched on the first column of the base table; if no row
                        ' matches, the flag stays "0" and the standard calculation is used.
                        For Each dr In g_dstData.Tables(clsDefine.T_JKSDAITYO_BASE).Rows
                            If dr(0).ToString.Equals(strCertificationId) Then
                                strCreditFlg = dr(clsDefine.C_CREDIT_FLAG).ToString
                                Exit For
                            End If
                        Next

                        ' A flag of "0" selects the standard calculation; any other value,
                        ' including an empty string from a null column, selects the credit-based
                        ' (unit) calculation.
                        If strCreditFlg.Equals("0") Then
                            ClsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intBef, False)

                        Else

                            ClsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intBef, False)

                        End If
                    Next

                End If

            Catch ex As Exception
                Throw ex
            Finally
                db.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "SearchWorkData：終了", Nothing)

            End Try

        End Using

    End Sub
#End Region

#Region "証明書ステータスコンボボックス初期設定"
    ''' <summary>
    ''' 証明書ステータスコンボボックス初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitCmbCertificateStatus()
        Dim dtTmpList As DataTable
        Dim drwCertificateStatus As DataRow

        '変数の初期化
        dtTmpList = New DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "InitCmbCertificateStatus：開始", Nothing)
            ' The combo's Tag holds an ArrayList of codes parallel to its display items, so each
            ' removal below takes out both the name and its code to keep the two lists aligned.
            clsCommon.MakeComboCodeMaster(cmbCertificateStatus, C_CATEGORY_STATUS, True)
            '取り消しと処理完了のステータスは削除
            cmbCertificateStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "1"))
            DirectCast(cmbCertificateStatus.Tag, ArrayList).Remove("1")
            cmbCertificateStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "70"))
            DirectCast(cmbCertificateStatus.Tag, ArrayList).Remove("70")
            cmbCertificateStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "81"))
            DirectCast(cmbCertificateStatus.Tag, ArrayList).Remove("81")

            '失権のステータスも削除
            cmbCertificateStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "0"))
            DirectCast(cmbCertificateStatus.Tag, ArrayList).Remove("0")

            ' Selecting index 0 needs at least one item left after the four status codes are
            ' removed.
            cmbCertificateStatus.SelectedIndex = 0
        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "InitCmbCertificateStatus：終了", Nothing)

        End Try

    End Sub
#End Region
#Region "未来年度の収入状況届出の有無を確認する"
    ''' <summary>
    ''' 未来年度の収入状況届出の有無を確認する
    ''' </summary>
    ''' <param name="pDbAcr">[IN]DBオブジェクト</param>
    ''' <param name="pStrCertificationId">[IN]認定ID</param>
    ''' <param name="pStrTargetYear">[IN]対象年度</param>
    ''' <param name="pStrKikanKbn">[IN]期間区分</param>
    ''' <returns><c>True</c>:存在する<c>False</c>:存在しない</returns>
    ''' <remarks></remarks>
    Private Function CheckFutureJksSyunyuExist(ByRef pDbAcr As clsDBCommon, ByVal pStrCertificationId As String, ByVal pStrTargetYear As String, ByVal pStrKikanKbn As String) As Boolean
        Dim blIsExist As Boolean = True

        Try
            ' The result is set to False before returning, so every caller proceeds as if no
            ' later-year notification exists; neither the DB object nor the arguments are read.
            blIsExist = False

            Return blIsExist
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#Region "直前の開始年月系列をチェックする"
    ''' <summary>
    ''' 直前の開始年月系列をチェックする
    ''' </summary>
    ''' <param name="pStrCertificationId">[IN]認定ID</param>
    ''' <param name="pDtStartYm">[IN]収入状況開始年月</param>
    ''' <returns><c>True</c>：チェック正常<c>False</c>：チェック異常</returns>
    ''' <remarks></remarks>
    Private Function CheckStartYmSeries(ByVal pStrCertificationId As String, ByVal pDtStartYm As Date) As Boolean

        Using DbCom As New clsDBCommon
            Try
                Dim DtListKikankbn As DataTable
                Dim strKikanKbn As String
                Dim iYear As Integer
                Dim drPre() As DataRow   '2010/07/08
                Dim drLast() As DataRow   '2010/07/08

                ' The function opens its own connection instead of sharing one; the Using block
                ' together with Finally closes it on every path.
                DbCom.Open(g_strSchoolFile)

                '年度取得
                iYear = clsCalcCommon.funcDate2year(pDtStartYm)

                '期間区分取得
                strKikanKbn = clsCommon.funcGetKikanKbn(pDtStartYm)

                DtListKikankbn = New DataTable
                ' The query returns nearby income records for this student; the DataTable.Select
                ' calls below then classify them in memory by target year and period code.
                DbCom.Fill(CreateSQL_SearchNearJksSyunyu(pStrCertificationId, iYear, strKikanKbn), DtListKikankbn)

                If DtListKikankbn.Rows.Count > 0 Then
                    '一件または複数が存在した場合、同じ期間区分のデータが存在するか

                    drLast = DtListKikankbn.Select("TARGET_YEAR = " & iYear & " AND KIKAN_KBN = '" & strKikanKbn & "'")
                    ' A record for the same year and period means the new start month continues an
                    ' existing series, so the check passes regardless of the month.
                    If drLast.Count > 0 Then
                        CheckStartYmSeries = True
                    Else
                        '一つ前の期間区分なら和暦年度が１つ前の下期側中で開始年月が７月以前（連続している）　2010/07/08
                        '　7月が下期中の4月の場合は除外
                        drPre = DtListKikankbn.Select("TARGET_YEAR = " & iYear - 1 & " AND KIKAN_KBN = '02'")
                        drLast = DtListKikankbn.Select("TARGET_YEAR = " & iYear & " AND KIKAN_KBN = '01'")
                        If drPre.Count > 0 OrElse drLast.Count > 0 Then
                            ' The test is only on the calendar month, so January through July all
                            ' count as continuous.
                            If pDtStartYm.Month <= 7 Then
                                CheckStartYmSeries = True
                            Else
                                CheckStartYmSeries = False
                            End If
                        End If
                    End If
                Else
                    ' No nearby records at all fails the check. When the fallback finds neither
                    ' period, the return value is never assigned and the function returns the
                    ' Boolean default, False.
                    CheckStartYmSeries = False
                End If

            Catch ex As Exception
                Throw ex
            Finally
                DbCom.Close()
            End Try

        End Using

    End Function
#End Region
#Region "単位制フラグ名称を取得する"
    ''' <summary>
    ''' 単位制フラグ名称を取得する
    ''' </summary>
    ''' <param name="pStrCodeValue">[IN]単位制フラグのコード</param>
    ''' <returns>取得した単位制フラグの名称</returns>
    ''' <remarks></remarks>
    Private Function GetCreditFlagName(ByVal pStrCodeValue As String) As String
        Dim strRet As String = String.Empty

        Try
                ' A code of "0" means "none" and produces an empty name rather than a code-master
                ' lookup, so that value needs no entry in the credit-flag category.
                If pStrCodeValue = "0" Then
                    'なしのとき
                    strRet = String.Empty
                Else
                    strRet = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, pStrCodeValue)
                End If

            Return strRet
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Builds one CSV line per application row whose certification ID has both a base row and an
    ''' income row; rows missing either are silently left out. Only the first match in each table is
    ''' used.
    ''' </summary>
    Private Sub OutputCsvFileForCsvOut()

        Dim strCsvFile As String
        Dim strCsvDir As String
        Dim strFileName As String
        Dim arrData As New ArrayList
        Dim arrRowData As New ArrayList
        Dim DrSeito() As DataRow
        Dim DrSyunyu() As DataRow


        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "OutputCsvFileForCsvOut：開始", Nothing)

            arrRowData.Clear()
            arrData.Clear()

            For Each dr As DataRow In g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows
                DrSeito = g_dstData.Tables(clsDefine.T_JKSDAITYO_BASE).Select("CERTIFICATION_ID = '" & dr(clsDefine.C_CERTIFICATION_ID) & "' ")
                DrSyunyu = g_dstData.Tables(clsDefine.T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID = '" & dr(clsDefine.C_CERTIFICATION_ID) & "' ")

                '生徒取得パターン
                If DrSeito.Length <> 0 AndAlso DrSyunyu.Length <> 0 Then
                    ' Each exported line has 12 columns in this fixed order: ID, name and
                    ' certificate status from the base row, then the start month, then seven
                    ' income fields, then the remark. An import reads its columns by position, so
                    ' the order must not change.
                    arrRowData.Add(DrSeito(0)(clsDefine.C_CERTIFICATION_ID))
                    arrRowData.Add(DrSeito(0)(clsDefine.C_NAME))
                    arrRowData.Add(DrSeito(0)(clsDefine.C_CERTIFICATE_STATUS))
                    ' An empty or null start month exports as an empty column instead of going
                    ' through cnvDateTime.
                    If dr(clsDefine.C_START_YM).ToString.Equals(String.Empty) Then
                        arrRowData.Add("")
                    Else
                        arrRowData.Add(clsCommon.cnvDateTime(dr(clsDefine.C_START_YM)))
                    End If

                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_SHINSEI_SHINAI_FLG))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_1_KAKUNIN))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_1_INCOME))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_1_INCOME_2))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_2_KAKUNIN))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_2_INCOME))
                    arrRowData.Add(DrSyunyu(0)(clsDefine.C_GUARDIAN_2_INCOME_2))
                    arrRowData.Add(dr(clsDefine.C_BIKOU))

                    ' ToArray copies the current values, so clearing arrRowData afterwards can
                    ' reuse the same list for the next line.
                    arrData.Add(arrRowData.ToArray)
                    arrRowData.Clear()
                End If
            Next


            strCsvDir = clsDefine._strConfCsvOutFolder & "\00_生徒情報"
            ' The file name embeds a 14-digit timestamp (year, month, day, hours, minutes,
            ' seconds), so two exports within the same second resolve to the same path.
            strCsvFile = "syunyu_@.csv".ToString.Replace("@", DateTime.Now.ToString("yyyyMMddHHmmss"))
            strFileName = Path.Combine(strCsvDir, strCsvFile)

            clsCsvCommon.OutputCSV(strFileName, arrData, False, False)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "OutputCsvFileForCsvOut：終了", Nothing)

        End Try


    End Sub

#Region "入力したCSVデータをデータセットへ変換する"
    ''' <summary>
    ''' 入力したCSVデータをデータセットへ変換する
    ''' </summary>
    ''' <param name="strFileName">[IN]書込するファイル名をフルパスで指定する</param>
    ''' <returns><c>True</c>:取得成功<c>False</c>取得失敗</returns>
    ''' <remarks></remarks>
    Private Function setCsv2DSet(ByVal strFileName As String) As Boolean
        Dim strMeisai As String = String.Empty

        Dim alList As New ArrayList     '読込んだ情報配列
        Dim blRet As Boolean            '関数戻り値
        Dim intErrLine As Integer       'CSVファイルの読込み行数（エラーメッセージ表示用）
        Dim blRtnCode As Boolean        '判定処理の復帰情報
        Dim strErrItem As String        'エラー発生項目（エラーメッセージ表示用）
        Dim strCertification_ID As String   '認定ID

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "setCsv2DSet：開始", Nothing)

            strCertification_ID = ""
            'CSVファイルを読み込み
            intErrLine = 0
            strErrItem = ""
            blRtnCode = True

            ' On success alList holds the parsed csvInSyunyuCsv records. On failure intErrLine and
            ' strErrItem identify where reading stopped, for the MSG_028 message below.
            blRet = clsCsvCommon.InputCSV(8, strFileName, alList, intErrLine, strErrItem)

            'CSVデータをテーブルに再取得
            If blRet Then
                'データセットクリア（全てのテーブルをクリア）
                g_dstData.Clear()

                'CSV読込データで人数分ループ
                Dim csvinData As csvInSyunyuCsv = alList(0)
                ' Reading alList(0) directly requires at least one parsed record whenever InputCSV
                ' reports success.
                Dim NinteiList As New ArrayList
                'すべての認定ＩＤをリストに入れる（重複しない）
                NinteiList.Clear()
                ' Blank IDs and repeats are dropped, so each student is searched once even if the
                ' file lists them several times.
                For Each csvinData In alList
                    If clsCommon.CheckSetValue(csvinData.strNinteiNo) Then
                        If Not NinteiList.Contains(csvinData.strNinteiNo) Then
                            NinteiList.Add(csvinData.strNinteiNo)
                        End If
                    End If
                Next
                'ソート
                NinteiList.Sort()
                Dim sQueryID As New System.Text.StringBuilder
                Dim lngNinteiCnt As Integer = 0
                Dim lngNinteiCode As Integer = 0
                '認定ＩＤで一覧検索
                For Each strCode As String In NinteiList
                    lngNinteiCnt += 1
                    ' Single quotes inside an ID are doubled before quoting, so the batch can be
                    ' embedded as a quoted, comma-separated list.
                    sQueryID.Append("'" & strCode.Replace("'", "''") & "' ")
                    ' lngNinteiCode receives the remainder of count / 100. A search is issued at
                    ' every 100th ID and at the last one, so 250 IDs give three DataSearch calls
                    ' covering 100, 100 and 50 IDs, all passed the same g_dstData.
                    Math.DivRem(lngNinteiCnt, 100, lngNinteiCode)
                    If lngNinteiCode = 0 OrElse lngNinteiCnt = NinteiList.Count Then ' 100条件毎に発行
                        DataSearch(g_dstData, g_intDispMode, sQueryID.ToString)
                        sQueryID.Clear()
                    Else
                        sQueryID.Append(", ")
                    End If
                Next

                For Each csvinData In alList
                    strCertification_ID = csvinData.strNinteiNo
                    'CSVファイルから該当レコードを読込んでデータセットへ登録
                    Dim DrTmpseito As DataRow = Nothing         '生徒基本データ
                    Dim DrTmpJoken As DataRow = Nothing         '条件情報データ
                    Dim DrTmpSyunyu As DataRow = Nothing        '収入状況届出データ
                    Dim blFind As Boolean = False
                    ' Only a base-row match sets blFind. Once it is found, the code writes to the
                    ' application row and the income row without null checks, so both must also
                    ' exist for the ID.
                    For Each DrTmp As DataRow In g_dstData.Tables(clsDefine.T_JKSDAITYO_BASE).Rows
                        If DrTmp(0).ToString.Equals(strCertification_ID) Then
                            DrTmpseito = DrTmp
                            blFind = True
                            Exit For
                        End If
                    Next

                    '認定ＩＤから生徒情報取得
                    For Each DrTmp As DataRow In g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows
                        If DrTmp(0).ToString.Equals(strCertification_ID) Then
                            DrTmpJoken = DrTmp
                            Exit For
                        End If
                    Next
                    '生徒の収入状況届出情報をチェック
                    For Each DrTmp As DataRow In g_dstData.Tables(clsDefine.T_JKSDAITYO_SYUNYU).Rows
                        If DrTmp(0).ToString.Equals(strCertification_ID) Then
                            DrTmpSyunyu = DrTmp
                            Exit For
                        End If
                    Next

                    '基本情報が存在すれば
                    If blFind Then

                        ' The remark is overwritten even when the CSV column is blank, unlike the
                        ' income columns below, which keep their loaded values when the CSV field
                        ' is empty.
                        DrTmpJoken(clsDefine.C_BIKOU) = csvinData.strBikou

                        If Not csvinData.strStartYm.ToString.Equals(String.Empty) Then
                            ' A non-blank start month also sets the target year to the processing
                            ' year and derives the period and income-period codes. Date.Parse uses
                            ' the current culture and throws on text it cannot parse, which ends
                            ' the import through the Catch.
                            DrTmpJoken(clsDefine.C_START_YM) = csvinData.strStartYm
                            DrTmpSyunyu(clsDefine.C_TARGET_YEAR) = clsDefine._intShoriNendo
                            DrTmpSyunyu(clsDefine.C_KIKAN_KBN) = clsCommon.funcGetKikanKbn(Date.Parse(csvinData.strStartYm))
                            DrTmpSyunyu(clsDefine.C_INCOME_KIKAN) = clsCommon.funcGeIncomeKikan(Date.Parse(csvinData.strStartYm))

                        End If

                        '判定用フラグの初期設定
                        blRtnCode = True
                        '削除フラグの初期化
                        DrTmpSyunyu(clsDefine.C_DELETE_FLG) = 0

                        Dim BlCheckShinseiShinaiHitoflg As Boolean = False

                        ' A non-blank "not applying" mark is copied and clears blRtnCode. Income
                        ' limits are then never recalculated for this row, and its addition
                        ' category is blanked further down.
                        If Not csvinData.strShinseiShinaiHito.ToString.Equals(String.Empty) Then
                            DrTmpSyunyu(clsDefine.C_SHINSEI_SHINAI_FLG) = csvinData.strShinseiShinaiHito
                            blRtnCode = False
                            BlCheckShinseiShinaiHitoflg = True
                        End If

                        ' Under the "not applying" mark, blRtnCode is set False once more and the
                        ' CSV values are copied only where present. Without the mark, a blank
                        ' confirmation column fails the row.
                        If BlCheckShinseiShinaiHitoflg Then

                            blRtnCode = False
                            If Not csvinData.strShotokuKakuninP1.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_KAKUNIN) = csvinData.strShotokuKakuninP1
                            End If
                        Else
                            If Not csvinData.strShotokuKakuninP1.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_KAKUNIN) = csvinData.strShotokuKakuninP1
                            Else
                                blRtnCode = False
                            End If
                        End If


                        If BlCheckShinseiShinaiHitoflg Then

                            blRtnCode = False
                            '所得額のCSV取込必要

                            If Not csvinData.strShotokuP1.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME) = csvinData.strShotokuP1
                            End If

                            If Not csvinData.strShotokuP1_2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME_2) = csvinData.strShotokuP1_2
                            End If

                        Else

                            ' Without the "not applying" mark, a blank income fails the row only
                            ' when the confirmation value is "1". Example: confirmation "1" with a
                            ' blank income gives blRtnCode False, so KASAN_KBN is cleared. The
                            ' confirmation is read from the row after the CSV value was written.
                            If Not csvinData.strShotokuP1.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME) = csvinData.strShotokuP1
                            ElseIf DrTmpSyunyu(clsDefine.C_GUARDIAN_1_KAKUNIN).ToString = "1" Then
                                blRtnCode = False
                            End If

                            If Not csvinData.strShotokuP1_2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME_2) = csvinData.strShotokuP1_2
                            End If

                        End If

                        If BlCheckShinseiShinaiHitoflg Then

                            blRtnCode = False
                            If Not csvinData.strShotokuKakuninP2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_KAKUNIN) = csvinData.strShotokuKakuninP2
                            End If
                        Else
                            ' Guardian 2 follows the same rules as guardian 1, so a blank
                            ' guardian-2 confirmation also blocks the recalculation.
                            If Not csvinData.strShotokuKakuninP2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_KAKUNIN) = csvinData.strShotokuKakuninP2
                            Else
                                blRtnCode = False
                            End If
                        End If


                        If BlCheckShinseiShinaiHitoflg Then

                            blRtnCode = False
                            '所得額のCSV取込必要
                            If Not csvinData.strShotokuP2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME) = csvinData.strShotokuP2
                            End If
                            If Not csvinData.strShotokuP2_2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME_2) = csvinData.strShotokuP2_2
                            End If
                        Else

                            If Not csvinData.strShotokuP2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME) = csvinData.strShotokuP2
                            ElseIf DrTmpSyunyu(clsDefine.C_GUARDIAN_2_KAKUNIN).ToString = "1" Then
                                blRtnCode = False
                            End If

                            If Not csvinData.strShotokuP2_2.ToString.Equals(String.Empty) Then
                                DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME_2) = csvinData.strShotokuP2_2
                            End If

                        End If

                        ' Only a row with complete confirmations and required incomes is passed to
                        ' the income-limit calculation; all other rows have their addition
                        ' category cleared.
                        If blRtnCode Then
                            '所得額上限額を取得して処理パネルで表示させる
                            Dim strTargmonth As String = String.Empty
                            ' The limit lookup month is the CSV start month as yyyyMM. If it is
                            ' missing or not a date, April of the processing year is used, e.g.
                            ' processing year N gives N followed by "04".
                            If Not csvinData.strStartYm.ToString.Equals(String.Empty) AndAlso IsDate(csvinData.strStartYm.ToString) Then
                                strTargmonth = CDate(csvinData.strStartYm.ToString).ToString("yyyyMM")
                            Else
                                strTargmonth = clsDefine._intShoriNendo.ToString & "04"
                            End If

                            Dim strWkIncome As ArrayList

                            strWkIncome = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strTargmonth, _
                                                                           DrTmpSyunyu(clsDefine.C_GUARDIAN_1_KAKUNIN), DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME), DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME_2), _
                                                                           DrTmpSyunyu(clsDefine.C_GUARDIAN_2_KAKUNIN), DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME), DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME_2), _
                                                                           DrTmpseito(clsDefine.C_CERTIFICATION_ID_FLG).ToString)

                            ' The returned list is read by position: items 0 to 3 replace the four
                            ' income columns and item 4 becomes KASAN_KBN. The stored incomes are
                            ' therefore the calculated values, not the raw CSV text.
                            DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME) = strWkIncome(0).ToString
                            DrTmpSyunyu(clsDefine.C_GUARDIAN_1_INCOME_2) = strWkIncome(1).ToString
                            DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME) = strWkIncome(2).ToString
                            DrTmpSyunyu(clsDefine.C_GUARDIAN_2_INCOME_2) = strWkIncome(3).ToString
                            DrTmpSyunyu(clsDefine.C_KASAN_KBN) = strWkIncome(4).ToString

                        Else
                            '加算区分を空にする
                            DrTmpSyunyu(clsDefine.C_KASAN_KBN) = ""
                        End If

                        ' The display status is recomputed after the merge, and the recalculation
                        ' loop below reads it to decide whether the row is skipped.
                        DrTmpJoken(clsDefine.C_DGV_STATUS) = DataCheck(strCertification_ID)
                    Else
                        'データが存在しない場合
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_027", csvinData.strNinteiNo, "", ""), _
                                                            MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        ' One unknown ID abandons the whole import: the mode is reset and both
                        ' datasets are cleared, discarding rows already merged from earlier CSV
                        ' records.
                        g_intDispMode = enDispMode.eDefault
                        g_dstData.Clear()
                        g_dstCopy.Clear()

                        Return False

                    End If
                Next
                ' AcceptChanges marks the merged values as unchanged rows before the child tables
                ' are rebuilt.
                g_dstData.AcceptChanges()

                '子テーブルをクリア
                g_dstData.Tables(clsDefine.T_JKSDAITYO_STATE).Clear()
                ' As in WorkDataSearch, the child calculation tables are emptied, and the loop
                ' below recalculates each eligible row with the current g_dstCopy passed
                ' alongside.
                g_dstData.Tables(clsDefine.T_JKSDAITYO_KASAN).Clear()
                g_dstData.Tables(clsDefine.T_JKSDAITYO_DETAIL).Clear()
                g_dstData.Tables(clsDefine.T_JKSDAITYO_UNITS).Clear()
                g_dstData.Tables(clsDefine.T_GROUP_INFO).Clear()

                For intBef As Integer = 0 To g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows.Count - 1
                    ' The row position intBef is what the calculation routines receive, so the
                    ' application table's order must stay fixed during this loop.
                    strCertification_ID = g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item(clsDefine.C_CERTIFICATION_ID)
                    If g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item(clsDefine.C_DGV_STATUS) = 2 OrElse g_dstData.Tables(clsDefine.T_SHINSEIINFO).Rows(intBef).Item("START_YM").ToString.Equals(String.Empty) Then
                        Continue For
                    End If

                    '単位制フラグの取得
                    Dim strCreditFlg As String = "0"
                    For Each DrTmp As DataRow In g_dstData.Tables(clsDefine.T_JKSDAITYO_BASE).Rows
                        If DrTmp(0).ToString.Equals(strCertification_ID) Then
                            strCreditFlg = DrTmp(clsDefine.C_CREDIT_FLAG).ToString
                            Exit For
                        End If
                    Next

                    If strCreditFlg.Equals("0") Then
                        ClsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intBef, False)
                    Else

                        ClsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intBef, False)
                    End If
                Next
                ' A second AcceptChanges covers the rows the calculation routines added or
                ' changed.
                g_dstData.AcceptChanges()

                '取り込み正常終了時CSV保存先フォルダク名全削除
                clsCsvCommon.funcRemoveFolderCSV(strFileName)


            Else
                '読込み失敗（エラーメッセージ表示）
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_028", intErrLine.ToString, strErrItem, ""), _
                                                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Return False

            End If

            ' blRet is True on this path, since failures have already returned False.
            Return blRet

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[収入状況届出]" & "setCsv2DSet：終了", Nothing)
        End Try


    End Function
#End Region


End Class
