' Searches the income status report tables into a shared DataSet and, on a decision, rewrites each
' listed certification ID's application, income, state, reduction, detail and unit records in one
' transaction. DataSearch fills g_dstData and refreshes the snapshot g_dstCopy, and DataInsert
' reads both, so a search must have run first. DataInsert takes new serial numbers, writes the
' rows and recalculates, then searches again and calls OutputCsvFileForDecide before it commits.
' If any step fails, it rolls back and deletes the CSV. setDisplayMode sets which buttons and grid
' columns each screen mode shows, and CheckDecideData checks each loaded row before a decision.
Imports GrapeCity.ActiveReports
Imports System.IO


Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------
    '
    '   variable area
    '
    '------------------------------------------------------------------------------------------------------------
    'form id

    '検索結果

    '画面モード

    '学校DBファイル名

    '出力先パス
    '出力ファイル名

#Region "収入状況届出データ検索処理"
    ''' <summary>
    ''' 収入状況届出データ検索処理
    ''' </summary>
    ''' <param name="pDbAcr"></param>
    ''' <param name="pDstData"></param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef pDbAcr As clsDBCommon, _
                              ByRef pDstData As System.Data.DataSet, _
                                      ByVal pIntDisp As Integer, _
                              Optional ByVal pStrCertificationIdList As String = "")

        ' Each table is filled by its own CreateSQL_* query, built from the display mode and the
        ' optional certification ID list. All fills run inside one Try, so the end-of-search trace
        ' is logged even when a query fails.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]DataSearch：開始")

            ' 収入状況基本（T_JKSDAITYO_BASE）
            pDbAcr.Fill(CreateSQL_SearchJksBase(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_BASE"))
            ' When the base query finds no rows, none of the other tables are queried.
            If pDstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then

            Else
                ' 申請情報（T_SHINSEIINFO）
                pDbAcr.Fill(CreateSQL_SearchShinseiInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_SHINSEIINFO"))
                ' 収入状況届出_収入（T_JKSDAITYO_SYUNYU）
                pDbAcr.Fill(CreateSQL_SearchJksSyunyu(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_SYUNYU"))

                ' Only the INS, NEW and MOD_SUP modes load state, reduction, stop, detail, group
                ' and unit rows. In other modes this call leaves those tables unfilled, so the CSV
                ' group records and DataInsert's update loops get nothing new from it.
                Select Case pIntDisp
                    '未決定・不承認の場合のみ以下を検索する
                    Case C_DispMode.INS, C_DispMode.NEW, C_DispMode.MOD_SUP
                        ' 収入状況届出_状態（T_JKSDAITYO_STATE）
                        pDbAcr.Fill(CreateSQL_SearchJksState(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_STATE"))
                        ' 収入状況届出_減免（T_JKSDAITYO_KASAN）
                        pDbAcr.Fill(CreateSQL_SearchJksKasan(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_KASAN"))
                        ' 収入状況届出_停止（T_JKSDAITYO_TEISHI）
                        pDbAcr.Fill(CreateSQL_SearchJksTeishi(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_TEISHI"))
                        ' 収入状況届出_明細（T_JKSDAITYO_DETAIL）
                        pDbAcr.Fill(CreateSQL_SearchJksDetail(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_DETAIL"))
                        ' 群情報（T_GROUP_INFO）
                        pDbAcr.Fill(CreateSQL_SearchGroupInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_GROUP_INFO"))
                        ' 収入状況届出_科目（T_JKSDAITYO_UNITS）
                        pDbAcr.Fill(CreateSQL_SearchJksUnits(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_UNITS"))
                End Select

            End If
            ' The snapshot is always taken from g_dstData, whichever DataSet was passed in.
            ' DataInsert reads the new-ID flag and the remaining-period inputs from this copy.
            g_dstCopy = g_dstData.Copy

        Catch ex As Exception
            ' The exception is rethrown to the caller; the Finally block still writes the end
            ' trace.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]DataSearch：終了")

        End Try

    End Sub
#End Region

#Region "収入状況届出データ挿入"
    ''' <summary>
    ''' 収入状況届出データ挿入
    ''' </summary>
    Private Function DataInsert() As Boolean

        ' Stays False unless every step up to the commit succeeds; a failure raises an exception
        ' rather than returning False.
        Dim RtnBln As Boolean = False

        ' The Using block disposes the connection object even when the Catch rethrows.
        Using db As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]DataInsert：開始")

                'DBオープン
                db.Open(g_strSchoolFile)

                'トランザクション開始
                db.BeginTransaction()

                '①T_JKSDAITYO_BASEテーブルの項目'A0025 収入届出SRL'をMAX値で更新
                Dim dtJksStateMax As New DataTable
                ' Assumes the max query returns exactly one row. For example, SRL_MAX 41 gives
                ' g_intSinseiNo 42, which goes into the CSV header.
                db.Fill(CreateSQL_GetJksStateMax(), dtJksStateMax)
                g_intSinseiNo = dtJksStateMax.Rows(0)("SRL_MAX") + 1

                ' The modification number is derived the same way, as MDFY_MAX plus 1, and is also
                ' written into the CSV header.
                Dim dtModifyMax As New DataTable
                db.Fill(CreateSQL_GetModifyMax(), dtModifyMax)
                g_intModifyNo = dtModifyMax.Rows(0)("MDFY_MAX") + 1

                ' Runs once before the per-ID loop and is paired with CreateSQL_DeleteWorkSt after
                ' the loop, all inside the same transaction.
                db.Execute(CreateSQL_InsertSt())

                ' Each application row is handled in turn; every write below is keyed by that
                ' row's certification ID.
                For Each drShnsesInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    ' The column value is converted to String implicitly.
                    Dim strCertificationId As String = drShnsesInfo.Item("CERTIFICATION_ID")
                    Dim strCreditFlag As String = "0"

                    '新規・変更の場合
                    Dim datStartYm As Date = drShnsesInfo.Item("START_YM")
                    ' The processing year comes from the start month. Its string form is later
                    ' compared as text against the year column of each state, reduction, detail
                    ' and unit row.
                    Dim intShoriNendo As Integer = clsCalcCommon.funcDate2year(datStartYm)
                    Dim strShoriNendo As String = intShoriNendo.ToString

                    Dim dtShsesInfoMax As New DataTable
                    db.Fill(CreateSQL_GetShinseiInfoMax(strCertificationId), dtShsesInfoMax)
                    ' This is the next free serial for this ID. For example, SERIAL_MAX 3 gives 4.
                    Dim intSerialMax As Integer = dtShsesInfoMax.Rows(0)("SERIAL_MAX") + 1

                    '申請情報（ワーク）、申請情報を削除
                    db.Execute(CreateSQL_DeleteWorkJksSyunyu(strCertificationId))
                    ' The work rows and the stored application info for the ID are deleted first,
                    ' so the inserts below don't add to old rows.
                    db.Execute(CreateSQL_DeleteWorkShinseiInfo(strCertificationId))
                    db.Execute(CreateSQL_DeleteShinseiInfo(strCertificationId))

                    Dim dtFeesDtl As New DataTable

                    Dim strNewFlg As String = String.Empty
                    ' The True default is always replaced by the CheckFutureJksSyunyuExist result
                    ' below.
                    Dim blnFutureJksSyunyuExist As Boolean = True
                    Dim blnNewSk As Boolean = False

                    ' The first column is treated as the certification ID. If no snapshot row
                    ' matches, strNewFlg stays empty and the ID is treated as not new.
                    For Each drSyunyu As DataRow In g_dstCopy.Tables("T_JKSDAITYO_BASE").Rows

                        If drSyunyu.Item(0).ToString.Equals(strCertificationId) Then
                            strNewFlg = drSyunyu.Item("CERTIFICATION_ID_FLG")
                            Exit For
                        End If
                    Next

                    ' Uses the global processing year and the period division derived from the
                    ' start month. The result goes into the base-table update.
                    blnFutureJksSyunyuExist = CheckFutureJksSyunyuExist(db, strCertificationId, clsDefine._intShoriNendo, clsCommon.funcGetKikanKbn(datStartYm))
                    If strNewFlg.Equals("1") Then
                        blnNewSk = True
                    End If

                    '残り期間を求める
                    Dim strZanKikan As String = clsCalcCommon.funcGetZankikan(strCertificationId, datStartYm, g_dstCopy.Tables("T_JKSDAITYO_BASE"), g_dstCopy.Tables("T_JKSDAITYO_TEISHI"), g_dstCopy.Tables("T_JKSDAITYO_STATE"))


                    '2.申請情報追加（新規のみ）
                    If blnNewSk Then
                        ' New IDs get an extra application record first, and the serial is then
                        ' advanced. For example, with a max of 3 the new record is serial 4 and
                        ' the income-change record is serial 5; otherwise the income-change record
                        ' alone is serial 4. Every later write for this ID uses the final
                        ' intSerialMax.
                        db.Execute(CreateSQL_InsertSinseiInfoSk(drShnsesInfo, intSerialMax, strZanKikan))
                        intSerialMax += 1
                    End If

                    '3.申請情報追加（収入変更）
                    db.Execute(CreateSQL_InsertSinseiInfoSy(drShnsesInfo, intSerialMax, blnNewSk, strZanKikan))

                    '4.申請情報（以前の金額）更新
                    Dim strSqlCertificationId As String = strCertificationId.Replace("'", "''")
                    ' Single quotes in the ID are doubled for the literal SQL. The detail rows are
                    ' read from the database before the detail updates further down, so the stored
                    ' "previous amounts" reflect the values before this decision.
                    db.Fill("SELECT * FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strSqlCertificationId & "'", dtFeesDtl)
                    ' Existing previous-amount rows for this ID and serial are deleted first, so
                    ' repeating the step doesn't duplicate them.
                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID = '" & strSqlCertificationId & "' AND SERIAL_NUMBER = '" & intSerialMax & "'")
                    db.Execute(CreateSQL_InsertSinseiInfoBefKingaku(dtFeesDtl, strCertificationId, intSerialMax, datStartYm))

                    ' The per-detail previous-amount rows are cleared the same way, then one is
                    ' inserted for each detail row read above.
                    db.Execute("DELETE FROM T_SHINSEIINFO_BEF_KINGAKU_DTL WHERE CERTIFICATION_ID = '" & strSqlCertificationId & "' AND SERIAL_NUMBER = '" & intSerialMax & "'")
                    For Each drDtl As DataRow In dtFeesDtl.Rows
                        db.Execute(CreateSQL_InsertSinseiInfoBefKingakuDtl(drDtl, strCertificationId, intSerialMax))
                    Next

                    'T_JKSDAITYO_SYUNYUテーブルに収入情報がある場合
                    db.Execute(CreateSQL_DeleteJksSyunyu(strCertificationId, intSerialMax))
                    ' Stays empty if the ID has no income row. The empty value then flows into the
                    ' status conversion and the base update.
                    Dim strKasanKbn As String = String.Empty
                    For Each drSyunyu As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows

                        ' Only the first matching income row is re-inserted under the new serial,
                        ' and its reduction code is kept for the base update.
                        If drSyunyu.Item(0).ToString.Equals(strCertificationId) Then
                            strKasanKbn = drSyunyu.Item("KASAN_KBN").ToString
                            ' T_JKSDAITYO_SYUNYU情報を新しいシリアルで追加
                            db.Execute(CreateSQL_InsertSyunyu(drSyunyu, intSerialMax))
                            Exit For
                        End If
                    Next

                    '①を元に、T_JKSDAITYO_BASEテーブルの項目'A0027 適用区分'を更新
                    '         「対象年度」が現在処理対象年度と異なる場合、決定区分を「2．処理月以外」に更新
                    For Each drBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                        ' The credit flag is captured here and decides the units step later; it
                        ' stays "0" when no base row matches.
                        If drBase.Item(0).ToString.Equals(strCertificationId) Then
                            strCreditFlag = drBase.Item("CREDIT_FLAG")
                            ' The certificate status is converted from the current status and the
                            ' reduction code, with the fixed third argument "2".
                            Dim strCertificateStatus As String = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(drBase.Item("CERTIFICATE_STATUS").ToString, strKasanKbn, "2")
                            db.Execute(CreateSQL_UpdateJksBase(drBase, blnFutureJksSyunyuExist, strCertificateStatus, blnNewSk, strKasanKbn))
                            Exit For
                        End If
                    Next

                    '②を元に、T_JKSDAITYO_STATEテーブルを更新
                    For Each drState As DataRow In g_dstData.Tables("T_JKSDAITYO_STATE").Rows

                        ' The year column is compared as text, which orders correctly only for
                        ' year strings of equal length. For example, "2024" >= "2023" is updated,
                        ' while "2022" is skipped.
                        If drState.Item(0).ToString.Equals(strCertificationId) AndAlso drState.Item(1).ToString >= strShoriNendo Then
                            db.Execute(CreateSQL_UpdateJksState(drState, datStartYm))
                        End If
                    Next

                    '③を元に、T_JKSDAITYO_KASANテーブルを更新
                    For Each drKasan As DataRow In g_dstData.Tables("T_JKSDAITYO_KASAN").Rows

                        ' A fresh table holds each reduction row's count query result.
                        Dim dtKasanCount As New DataTable
                        If drKasan.Item(0).ToString.Equals(strCertificationId) AndAlso drKasan.Item(1).ToString >= strShoriNendo Then
                            Dim intKasanCount As Integer = 0
                            ' Counts the stored reduction rows for this ID and TARGET_YEAR. The
                            ' row is updated if any exist and inserted if none do.
                            db.Fill(CreateSQL_CountJksKasan(strCertificationId, drKasan.Item("TARGET_YEAR")), dtKasanCount)
                            intKasanCount = dtKasanCount.Rows(0)("COUNT")
                            If intKasanCount > 0 Then
                                db.Execute(CreateSQL_UpdateJksKasan(drKasan, datStartYm))
                            Else
                                db.Execute(CreateSQL_InsertJksKasan(drKasan))
                            End If
                        End If
                    Next

                    '④を元に、T_JKSDAITYO_DETAILテーブルを更新
                    For Each drDetail As DataRow In g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows

                        ' Detail rows use the same ID and year-as-text filter as the state rows.
                        If drDetail.Item(0).ToString.Equals(strCertificationId) AndAlso drDetail.Item(1).ToString >= strShoriNendo Then
                            db.Execute(CreateSQL_UpdateJksDetail(drDetail, datStartYm))
                        End If
                    Next

                    '⑤を元に、T_JKSDAITYO_UNITSテーブルを更新
                    If strCreditFlag = "1" Then
                        For Each drUnits As DataRow In g_dstData.Tables("T_JKSDAITYO_UNITS").Rows

                            If drUnits.Item(0).ToString.Equals(strCertificationId) AndAlso drUnits.Item(2).ToString >= strShoriNendo Then
                                db.Execute(CreateSQL_UpdateJksUnits(drUnits, datStartYm))
                            End If
                        Next
                    End If

                Next


                ' Closes the work step opened before the loop, once every ID has been written.
                db.Execute(CreateSQL_DeleteWorkSt())

                ' Detail and unit recalculation for each ID runs only after all IDs are written,
                ' inside the same transaction.
                For Each drRow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    Dim strCertifyId As String = drRow("CERTIFICATION_ID")
                    ' 収入状況届出_明細、収入状況届出_科目作成
                    clsCalcCommon.funcCalcJKSDaityoDetailAndUnits(db, strCertifyId)
                Next


                '検索処理実行
                g_dstData.Clear()
                ' The DataSet is cleared and its changes accepted, then searched again in the
                ' current mode without an ID list. This reloads the grid data and g_dstCopy.
                g_dstData.AcceptChanges()
                DataSearch(db, g_dstData, g_intDispMode)

                For Each drRow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' Status 4 is one of the values that make CheckDecideData warn and return
                    ' False.
                    drRow("DGV_STATUS") = 4
                Next

                ' The completion message appears before the CSV is written and before the commit,
                ' so a later failure can still roll everything back.
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ' The CSV is written while the transaction is still open. The Catch rolls back and
                ' removes the file named by g_strCSVFileName.
                OutputCsvFileForDecide()

                'コミット
                db.Commit()
                ' Reached only after a successful commit.
                RtnBln = True

            Catch ex As Exception

                'ロールバック
                db.Rollback()
                'CSVファイル削除
                clsCsvCommon.DeleteFile(g_strCSVFileName)
                ' After the rollback and file deletion, the exception goes to the caller; the
                ' Finally still closes the connection.
                Throw ex

            Finally

                'DBクローズ
                db.Close()

                ' The end trace is logged whether the method commits or fails.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]DataInsert：終了")

            End Try

        End Using

        ' Only a fully committed run returns True.
        Return RtnBln

    End Function
#End Region

#Region "承認時の帳票用CSV出力"

    ''' <summary>
    ''' Builds one CSV from the current g_dstData. A header line comes first, then for each
    ''' application row a type-1 record followed by its type-2 group records.
    ''' </summary>
    Private Sub OutputCsvFileForDecide()
        Dim lstCsv As ArrayList
        Dim lstLine As ArrayList
        Dim dtTmp As DateTime
        Dim SelectDataSrlList() As DataRow
        Dim SelectSyunyuList() As DataRow
        Dim drGroup As DataRow
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]OutputCsvFileForDecide：開始")

            'CSVファイル名（フルパス）
            Dim strCsvFileName As String
            ' Both lists are reused throughout: lstLine collects one record's fields and is
            ' cleared after each record is stored in lstCsv.
            lstCsv = New ArrayList
            lstLine = New ArrayList

            lstLine.Clear()
            lstCsv.Clear()
            '出力するCSVの一行目を作成
            lstCsv = clsCsvCommon.getCsvHeaderInfoArray(g_strCSVFileName, CDate(Me.dtpCertificateDay.Text), clsDefine._intShoriNendo, g_intSinseiNo, g_intModifyNo)

            '認定IDリスト分ループ
            For Each drSinseiInfo As DataRow In Me.g_dstData.Tables("T_SHINSEIINFO").Rows

                ' Finds this ID's base rows, and its income rows for the same ID whose serial
                ' matches this application row's SERIAL_NUMBER.
                SelectDataSrlList = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drSinseiInfo("CERTIFICATION_ID") & "' ")
                SelectSyunyuList = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & drSinseiInfo("CERTIFICATION_ID") & "' AND SERIAL_NUMBER = " & drSinseiInfo("SERIAL_NUMBER"))


                ' A type-1 record is written only when both lookups find a row. It uses the first
                ' match of each, and the field order below fixes the CSV column layout.
                If SelectDataSrlList.Length <> 0 AndAlso SelectSyunyuList.Length <> 0 Then
                    lstLine.Add("1")

                    'V0028.学校(5)
                    lstLine.Add(clsDefine._strSchoolCode)
                    'V0030.認定ID(12)　所得情報の申請情報[認定ID]
                    lstLine.Add(SelectDataSrlList(0)("CERTIFICATION_ID"))

                    ' A receiving serial of 0 means none is set, so the application serial is
                    ' written instead. For example, JUKYU 0 and SERIAL 5 write "5", while JUKYU 3
                    ' writes "3".
                    If drSinseiInfo("JUKYU_SERIAL_NUMBER") = 0 Then
                        lstLine.Add(drSinseiInfo("SERIAL_NUMBER").ToString)
                    Else
                        lstLine.Add(drSinseiInfo("JUKYU_SERIAL_NUMBER").ToString)
                    End If
                    'V0036.クレジットフラグ(1)　収入状況届出_基本[クレジットフラグ]
                    lstLine.Add(SelectDataSrlList(0)("CREDIT_FLAG"))
                    'V0037.処理番号(8)　所得情報の基本情報[処理番号]
                    lstLine.Add(SelectDataSrlList(0)("REGISTER_ID"))
                    'V0038.学生名漢字(60)　所得情報の基本情報[氏名]
                    lstLine.Add(SelectDataSrlList(0)("NAME"))
                    'V0039.学生名カナ(60)　所得情報の基本情報[読み仮名]
                    lstLine.Add(SelectDataSrlList(0)("NAME_KANA"))
                    'V0040.事由(4)　項目設定なし(可変小計)
                    lstLine.Add("")
                    'V0041.事由名(30)　項目設定なし(可変小計)
                    lstLine.Add("")
                    'V0042.有効期間開始年月日(8)　項目設定なし(可変小計)
                    lstLine.Add("")
                    'V0043.有効期間終了年月日(8)　項目設定なし(可変小計)
                    lstLine.Add("")
                    'V0044.生年月日(8)　所得情報の基本情報[生年月日]
                    lstLine.Add(clsCommon.cnvDateTime(SelectDataSrlList(0)("BIRTHDAY")))
                    'V0045.住所(300)　所得情報の基本情報[住所]
                    lstLine.Add(SelectDataSrlList(0)("ADDRESS"))
                    'V0046.コース(2)　所得情報の基本情報[コース]
                    lstLine.Add(SelectDataSrlList(0)("COURSE"))
                    'V0047.申請日　所得情報の基本情報[申請日]
                    lstLine.Add(clsCommon.cnvDateTime(SelectDataSrlList(0)("APPLY_DAY")))
                    'V0048.開始年月　所得情報の申請情報[開始年月]
                    lstLine.Add(clsCommon.cnvDateTime(drSinseiInfo("START_YM")))
                    'V0049.授業料    所得情報の基本情報[授業料単価]
                    lstLine.Add(SelectDataSrlList(0)("CREDIT_UNIT_FEES"))
                    'V0050.軽減額    所得情報の基本情報[授業料軽減額単価]
                    lstLine.Add(SelectDataSrlList(0)("CREDIT_REDUCE_FEES"))
                    'V0052.1年次履修科目上限単位数  所得情報の金額限度[単位数限度]
                    lstLine.Add(g_drGendoMaster(0)("UNIT_GENDO"))
                    'V0053.履修単位数　所得情報の基本情報[登録済単位]
                    lstLine.Add(SelectDataSrlList(0)("CREDIT_REGISTER_UNITS"))
                    ' The fees and reduction amount sit between the registered units and the
                    ' monthly limit; their position fixes the column layout.
                    lstLine.Add(SelectDataSrlList(0)("FEES"))
                    lstLine.Add(SelectDataSrlList(0)("REDUCE_AMOUNT"))
                    'V0056.1月額上限額　所得金額の金額限度[月額限度]
                    lstLine.Add(g_drGendoMaster(0)("MONTH_GENDO"))
                    'V0057.年間計画支払額  所得情報の基本情報[年間計画支払額]
                    lstLine.Add(SelectDataSrlList(0)("PLAN_PAY_AMOUNT"))
                    'V0058.残期間数　所得情報の基本情報[残期間数]
                    lstLine.Add(SelectDataSrlList(0)("ZANKIKAN"))
                    'V0059.年間履修科目上限単位数  所得情報の金額限度[通年単位数限度]
                    lstLine.Add(g_drGendoMaster(0)("YEAR_GENDO_UNITS"))
                    'V0060.全履修単位数　所得情報の基本情報[登録済全単位数]
                    lstLine.Add(SelectDataSrlList(0)("ALL_UNITS"))
                    'V0066.申請しない者　所得情報の基本情報[申請漏れ区分]
                    lstLine.Add(SelectSyunyuList(0)("SHINSEI_SHINAI_FLG"))
                    'V0067.第1保証者等_家計分離確認済み(1)　収入状況届出_収入[第一保証者等_家計分離確認済フラグ]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_1_KAKUNIN"))
                    'V0068.第1保証者等_収入額(9)　収入状況届出_収入[第一保証者等_収入額]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_1_INCOME"))
                    'V0069.第1保証者等_収入額2(9)　収入状況届出_収入[第一保証者等_収入額2]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_1_INCOME_2"))
                    'V0070.第2保証者等_家計分離確認済み(1)　収入状況届出_収入[第二保証者等_家計分離確認済フラグ]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_2_KAKUNIN"))
                    'V0071.第2保証者等_収入額(9)　収入状況届出_収入[第二保証者等_収入額]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_2_INCOME"))
                    'V0072.第2保証者等_収入額2(9)　収入状況届出_収入[第二保証者等_収入額2]
                    lstLine.Add(SelectSyunyuList(0)("GUARDIAN_2_INCOME_2"))
                    'V0072.1種別　収入状況届出_収入[加算区分]
                    lstLine.Add(SelectSyunyuList(0)("KASAN_KBN"))
                    'V0073.備考　所得情報の基本情報[備考]
                    lstLine.Add(drSinseiInfo("BIKOU").ToString)

                    '配列へ保持
                    lstCsv.Add(lstLine.ToArray)
                    '配列ｸﾘｱ
                    lstLine.Clear()
                End If


                ' Group records are written for every group row of the ID, even when no type-1
                ' record was written. Group rows exist only after a search in the INS, NEW or
                ' MOD_SUP modes.
                For Each drGroup In g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & drSinseiInfo("CERTIFICATION_ID") & "' ")
                    lstLine.Add("2")
                    '認定ID(12)
                    lstLine.Add(drGroup("CERTIFICATION_ID"))
                    '受講群(30)
                    lstLine.Add(drGroup("GROUP_NAME"))
                    '単位数(10)
                    lstLine.Add(drGroup("UNITS"))
                    '開始年月日(6)
                    lstLine.Add(clsCommon.cnvDateTime(drGroup("START_YM")))
                    '登録期間(30)
                    lstLine.Add(drGroup("REGISTER_KIKAN"))
                    '備考50
                    lstLine.Add(drGroup("BIKOU"))
                    '配列へ保持
                    lstCsv.Add(lstLine.ToArray)
                    '配列クリア
                    lstLine.Clear()
                Next
            Next
            'CSVファイルを出力
            strCsvFileName = Me.g_strOutputPath & "\" & Me.g_strCSVFullFileName
            ' All lines, header included, go out in one call to the combined output path and file
            ' name.
            clsCsvCommon.OutputCSV(Path.Combine(Me.g_strOutputPath, Me.g_strCSVFullFileName), lstCsv, False, True)

        Catch ex As Exception

            ' Errors go to the caller; when called from DataInsert, that triggers the rollback and
            ' CSV deletion.
            Throw ex

        Finally

            ' The end trace is logged even when writing fails.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]OutputCsvFileForDecide：終了")

        End Try

    End Sub

#End Region

    '------------------------------------------------------------------------------------------------------------
    '
    '   setDisplayMode - 表示モードによる設定
    '
    '   <Argument>  dispMode    : 表示モード
    '   <Return>    なし
    '
    '------------------------------------------------------------------------------------------------------------
    Private Sub setDisplayMode(ByVal dispMode As Integer)

        ' Shows or hides the action buttons, the select-all box and the first two grid columns for
        ' the given mode; any unknown mode hides them all.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]setDisplayMode：開始")


            ' Select-all is unchecked on every mode change, before the mode-specific settings.
            Me.chkAll.Checked = False

            Select Case dispMode

                '新規モード
                Case enDispMode.eDefault

                    ' Default mode allows saving only and keeps the search fields as they are.
                    btnStore.Show()
                    btnDelete.Hide()
                    btnPrint.Hide()
                    btnDecide.Hide()
                    btnCsvOut.Hide()

                    chkAll.Show()

                    dgvRegister.Columns(0).Visible = True
                    dgvRegister.Columns(1).Visible = True

                    '未決定モード
                Case C_DispMode.INS

                    ' INS allows save, delete, decide and CSV and, unlike the modes below, leaves
                    ' the ID and status search fields untouched.
                    btnStore.Show()
                    btnDelete.Show()
                    btnPrint.Hide()
                    btnDecide.Show()
                    btnCsvOut.Show()

                    chkAll.Show()

                    dgvRegister.Columns(0).Visible = True
                    dgvRegister.Columns(1).Visible = True

                    '不承認
                Case C_DispMode.NEW

                    ' NEW shows the same buttons as INS but resets the ID text and status
                    ' selection.
                    btnStore.Show()
                    btnDelete.Show()
                    btnPrint.Hide()
                    btnDecide.Show()
                    btnCsvOut.Show()

                    txtCertificationId.Clear()
                    cmbCertificateStatus.SelectedIndex = 0

                    chkAll.Show()

                    dgvRegister.Columns(0).Visible = True
                    dgvRegister.Columns(1).Visible = True

                    '決定
                Case C_DispMode.UPD

                    ' UPD is read-only: only print and CSV remain, and select-all and the first
                    ' two grid columns are hidden.
                    btnStore.Hide()
                    btnDelete.Hide()
                    btnPrint.Show()
                    btnDecide.Hide()
                    btnCsvOut.Show()

                    txtCertificationId.Clear()
                    cmbCertificateStatus.SelectedIndex = 0

                    chkAll.Hide()

                    dgvRegister.Columns(0).Visible = False
                    dgvRegister.Columns(1).Visible = False

                Case C_DispMode.MOD

                    ' MOD uses the same settings as UPD.
                    btnStore.Hide()
                    btnDelete.Hide()
                    btnPrint.Show()
                    btnDecide.Hide()
                    btnCsvOut.Show()

                    txtCertificationId.Clear()
                    cmbCertificateStatus.SelectedIndex = 0

                    chkAll.Hide()

                    dgvRegister.Columns(0).Visible = False
                    dgvRegister.Columns(1).Visible = False

                Case C_DispMode.MOD_SUP

                    ' MOD_SUP uses the same settings as NEW, matching the modes DataSearch loads
                    ' the full table set for.
                    btnStore.Show()
                    btnDelete.Show()
                    btnPrint.Hide()
                    btnDecide.Show()
                    btnCsvOut.Show()

                    txtCertificationId.Clear()
                    cmbCertificateStatus.SelectedIndex = 0

                    chkAll.Show()

                    dgvRegister.Columns(0).Visible = True
                    dgvRegister.Columns(1).Visible = True

                Case Else

                    ' Any other mode hides every action and both grid columns, and clears the
                    ' search fields.
                    btnStore.Hide()
                    btnDelete.Hide()
                    btnPrint.Hide()
                    btnDecide.Hide()
                    btnCsvOut.Hide()

                    txtCertificationId.Clear()
                    cmbCertificateStatus.SelectedIndex = 0

                    chkAll.Hide()

                    dgvRegister.Columns(0).Visible = False
                    dgvRegister.Columns(1).Visible = False

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]setDisplayMode：終了")

        End Try

    End Sub

    ''' <summary>
    ''' Stores DataCheck's result in each row's DGV_STATUS and stops at the first row whose status
    ''' is 2 or 4, showing a warning with that ID. Rows after it keep their previous status, and an
    ''' empty table returns True.
    ''' </summary>
    Private Function CheckDecideData() As Boolean


        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]CheckDecideData：開始")


            For Each drRow As DataRow In Me.g_dstData.Tables("T_SHINSEIINFO").Rows
                drRow!DGV_STATUS = DataCheck(drRow!CERTIFICATION_ID.ToString)

                ' DataInsert sets every reloaded row to 4, so a second decision on the same rows
                ' is refused at the first row checked.
                If drRow!DGV_STATUS = 2 OrElse drRow!DGV_STATUS = 4 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", drRow!CERTIFICATION_ID.ToString, "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

            Next


            ' Reached only when every row passed, which lets the decision go ahead.
            Return True

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]CheckDecideData：終了")

        End Try

    End Function

End Class
