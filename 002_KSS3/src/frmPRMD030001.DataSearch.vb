' Loads the data this form reports on and writes its updates back through clsDBCommon. The outer
' DataSearch opens the database named by g_strSchoolFile and hands the open connection to the
' inner overload. That overload fills the request table first. Only when that table holds rows
' does it fill the requester base, state, detail, stop and addition tables, plus the optional
' group, unit and pre-resumption amount tables. It then keeps a full copy of the data set in
' g_dstCopy. setShinseiInfo_BefKingakuDtl and getKasanKubun read and write g_dstData tables, so
' those tables must already be loaded, and each update method runs one generated SQL statement
' against the g_strMasterFile database inside its own transaction.
Imports KSS3.clsDefine


Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form


#Region " 定数・変数定義 "

#End Region


#Region " データ編集 "

    ''' <summary>
    ''' 帳票出力用データテーブル（再支給前金額）の生成（事業所DB）
    ''' </summary>
    ''' <param name="p_dtDetail">詳細レコード</param>
    ''' <param name="p_strCertificationId">認定有効期間ID</param>
    ''' <param name="p_intSerialNo">通し番号</param>
    Private Sub setShinseiInfo_BefKingakuDtl(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer)
        ' Copies every detail row that belongs to one certification ID into
        ' T_SHINSEIINFO_BEF_KINGAKU_DTL of g_dstData, field for field, and stamps each copy with
        ' the given ID and serial number. All copies made by one call share the same serial
        ' number, and if no detail row matches, nothing is added.
        Dim insRow As DataRow
        Dim wRow As DataRow

        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setShinseiInfo_BefKingakuDtl：開始")

            '' 帳票出力用データテーブル（再支給前金額）の生成
            Dim wRows As DataRow() = p_dtDetail.Select("CERTIFICATION_ID='" & p_strCertificationId & "'")

            ' The ID is placed between single quotes in the Select filter, so it must not contain
            ' a quote itself; otherwise the expression fails to parse and the exception goes on to
            ' the caller.
            For I As Integer = 0 To wRows.Length - 1
                wRow = wRows(I)

                insRow = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").NewRow
                ' The ID and serial number come from the arguments rather than from the source
                ' row.
                insRow.Item("CERTIFICATION_ID") = p_strCertificationId                          ' 認定有効期間ID
                insRow.Item("SERIAL_NUMBER") = p_intSerialNo                                    ' 通し番号

                ' The month columns run from 1 to 12 with five amounts each (fee, reduction,
                ' payment, addition, total), followed by the five yearly totals. The target table
                ' must define every one of these column names, or Item throws.
                insRow.Item("TARGET_YEAR") = wRow.Item("TARGET_YEAR")                           ' 対象年度
                insRow.Item("FEES_AMOUNT_1") = wRow.Item("FEES_AMOUNT_1")                       ' 報酬の額（単位数）（1月）
                insRow.Item("REDUCE_AMOUNT_1") = wRow.Item("REDUCE_AMOUNT_1")                   ' 減算額（単位数）（1月）
                insRow.Item("PAY_AMOUNT_1") = wRow.Item("PAY_AMOUNT_1")                         ' 支給額（単位数）（1月）
                insRow.Item("ADD_AMOUNT_1") = wRow.Item("ADD_AMOUNT_1")                         ' 加算額（単位数）（1月）
                insRow.Item("TOTAL_AMOUNT_1") = wRow.Item("TOTAL_AMOUNT_1")                     ' 合計額（単位数）（1月）
                insRow.Item("FEES_AMOUNT_2") = wRow.Item("FEES_AMOUNT_2")                       ' 報酬の額（単位数）（2月）
                insRow.Item("REDUCE_AMOUNT_2") = wRow.Item("REDUCE_AMOUNT_2")                   ' 減算額（単位数）（2月）
                insRow.Item("PAY_AMOUNT_2") = wRow.Item("PAY_AMOUNT_2")                         ' 支給額（単位数）（2月）
                insRow.Item("ADD_AMOUNT_2") = wRow.Item("ADD_AMOUNT_2")                         ' 加算額（単位数）（2月）
                insRow.Item("TOTAL_AMOUNT_2") = wRow.Item("TOTAL_AMOUNT_2")                     ' 合計額（単位数）（2月）
                insRow.Item("FEES_AMOUNT_3") = wRow.Item("FEES_AMOUNT_3")                       ' 報酬の額（単位数）（3月）
                insRow.Item("REDUCE_AMOUNT_3") = wRow.Item("REDUCE_AMOUNT_3")                   ' 減算額（単位数）（3月）
                insRow.Item("PAY_AMOUNT_3") = wRow.Item("PAY_AMOUNT_3")                         ' 支給額（単位数）（3月）
                insRow.Item("ADD_AMOUNT_3") = wRow.Item("ADD_AMOUNT_3")                         ' 加算額（単位数）（3月）
                insRow.Item("TOTAL_AMOUNT_3") = wRow.Item("TOTAL_AMOUNT_3")                     ' 合計額（単位数）（3月）
                insRow.Item("FEES_AMOUNT_4") = wRow.Item("FEES_AMOUNT_4")                       ' 報酬の額（単位数）（4月）
                insRow.Item("REDUCE_AMOUNT_4") = wRow.Item("REDUCE_AMOUNT_4")                   ' 減算額（単位数）（4月）
                insRow.Item("PAY_AMOUNT_4") = wRow.Item("PAY_AMOUNT_4")                         ' 支給額（単位数）（4月）
                insRow.Item("ADD_AMOUNT_4") = wRow.Item("ADD_AMOUNT_4")                         ' 加算額（単位数）（4月）
                insRow.Item("TOTAL_AMOUNT_4") = wRow.Item("TOTAL_AMOUNT_4")                     ' 合計額（単位数）（4月）
                insRow.Item("FEES_AMOUNT_5") = wRow.Item("FEES_AMOUNT_5")                       ' 報酬の額（単位数）（5月）
                insRow.Item("REDUCE_AMOUNT_5") = wRow.Item("REDUCE_AMOUNT_5")                   ' 減算額（単位数）（5月）
                insRow.Item("PAY_AMOUNT_5") = wRow.Item("PAY_AMOUNT_5")                         ' 支給額（単位数）（5月）
                insRow.Item("ADD_AMOUNT_5") = wRow.Item("ADD_AMOUNT_5")                         ' 加算額（単位数）（5月）
                insRow.Item("TOTAL_AMOUNT_5") = wRow.Item("TOTAL_AMOUNT_5")                     ' 合計額（単位数）（5月）
                insRow.Item("FEES_AMOUNT_6") = wRow.Item("FEES_AMOUNT_6")                       ' 報酬の額（単位数）（6月）
                insRow.Item("REDUCE_AMOUNT_6") = wRow.Item("REDUCE_AMOUNT_6")                   ' 減算額（単位数）（6月）
                insRow.Item("PAY_AMOUNT_6") = wRow.Item("PAY_AMOUNT_6")                         ' 支給額（単位数）（6月）
                insRow.Item("ADD_AMOUNT_6") = wRow.Item("ADD_AMOUNT_6")                         ' 加算額（単位数）（6月）
                insRow.Item("TOTAL_AMOUNT_6") = wRow.Item("TOTAL_AMOUNT_6")                     ' 合計額（単位数）（6月）
                insRow.Item("FEES_AMOUNT_7") = wRow.Item("FEES_AMOUNT_7")                       ' 報酬の額（単位数）（7月）
                insRow.Item("REDUCE_AMOUNT_7") = wRow.Item("REDUCE_AMOUNT_7")                   ' 減算額（単位数）（7月）
                insRow.Item("PAY_AMOUNT_7") = wRow.Item("PAY_AMOUNT_7")                         ' 支給額（単位数）（7月）
                insRow.Item("ADD_AMOUNT_7") = wRow.Item("ADD_AMOUNT_7")                         ' 加算額（単位数）（7月）
                insRow.Item("TOTAL_AMOUNT_7") = wRow.Item("TOTAL_AMOUNT_7")                     ' 合計額（単位数）（7月）
                insRow.Item("FEES_AMOUNT_8") = wRow.Item("FEES_AMOUNT_8")                       ' 報酬の額（単位数）（8月）
                insRow.Item("REDUCE_AMOUNT_8") = wRow.Item("REDUCE_AMOUNT_8")                   ' 減算額（単位数）（8月）
                insRow.Item("PAY_AMOUNT_8") = wRow.Item("PAY_AMOUNT_8")                         ' 支給額（単位数）（8月）
                insRow.Item("ADD_AMOUNT_8") = wRow.Item("ADD_AMOUNT_8")                         ' 加算額（単位数）（8月）
                insRow.Item("TOTAL_AMOUNT_8") = wRow.Item("TOTAL_AMOUNT_8")                     ' 合計額（単位数）（8月）
                insRow.Item("FEES_AMOUNT_9") = wRow.Item("FEES_AMOUNT_9")                       ' 報酬の額（単位数）（9月）
                insRow.Item("REDUCE_AMOUNT_9") = wRow.Item("REDUCE_AMOUNT_9")                   ' 減算額（単位数）（9月）
                insRow.Item("PAY_AMOUNT_9") = wRow.Item("PAY_AMOUNT_9")                         ' 支給額（単位数）（9月）
                insRow.Item("ADD_AMOUNT_9") = wRow.Item("ADD_AMOUNT_9")                         ' 加算額（単位数）（9月）
                insRow.Item("TOTAL_AMOUNT_9") = wRow.Item("TOTAL_AMOUNT_9")                     ' 合計額（単位数）（9月）
                insRow.Item("FEES_AMOUNT_10") = wRow.Item("FEES_AMOUNT_10")                     ' 報酬の額（単位数）（10月）
                insRow.Item("REDUCE_AMOUNT_10") = wRow.Item("REDUCE_AMOUNT_10")                 ' 減算額（単位数）（10月）
                insRow.Item("PAY_AMOUNT_10") = wRow.Item("PAY_AMOUNT_10")                       ' 支給額（単位数）（10月）
                insRow.Item("ADD_AMOUNT_10") = wRow.Item("ADD_AMOUNT_10")                       ' 加算額（単位数）（10月）
                insRow.Item("TOTAL_AMOUNT_10") = wRow.Item("TOTAL_AMOUNT_10")                   ' 合計額（単位数）（10月）
                insRow.Item("FEES_AMOUNT_11") = wRow.Item("FEES_AMOUNT_11")                     ' 報酬の額（単位数）（11月）
                insRow.Item("REDUCE_AMOUNT_11") = wRow.Item("REDUCE_AMOUNT_11")                 ' 減算額（単位数）（11月）
                insRow.Item("PAY_AMOUNT_11") = wRow.Item("PAY_AMOUNT_11")                       ' 支給額（単位数）（11月）
                insRow.Item("ADD_AMOUNT_11") = wRow.Item("ADD_AMOUNT_11")                       ' 加算額（単位数）（11月）
                insRow.Item("TOTAL_AMOUNT_11") = wRow.Item("TOTAL_AMOUNT_11")                   ' 合計額（単位数）（11月）
                insRow.Item("FEES_AMOUNT_12") = wRow.Item("FEES_AMOUNT_12")                     ' 報酬の額（単位数）（12月）
                insRow.Item("REDUCE_AMOUNT_12") = wRow.Item("REDUCE_AMOUNT_12")                 ' 減算額（単位数）（12月）
                insRow.Item("PAY_AMOUNT_12") = wRow.Item("PAY_AMOUNT_12")                       ' 支給額（単位数）（12月）
                insRow.Item("ADD_AMOUNT_12") = wRow.Item("ADD_AMOUNT_12")                       ' 加算額（単位数）（12月）
                insRow.Item("TOTAL_AMOUNT_12") = wRow.Item("TOTAL_AMOUNT_12")                   ' 合計額（単位数）（12月）
                insRow.Item("FEES_TOTAL") = wRow.Item("FEES_TOTAL")                             ' 報酬の額合計（単位数）
                insRow.Item("REDUCE_TOTAL") = wRow.Item("REDUCE_TOTAL")                         ' 減算額合計（単位数）
                insRow.Item("PAY_TOTAL") = wRow.Item("PAY_TOTAL")                               ' 支給額合計（単位数）
                insRow.Item("ADD_TOTAL") = wRow.Item("ADD_TOTAL")                               ' 加算額合計（単位数）
                insRow.Item("ALL_TOTAL") = wRow.Item("ALL_TOTAL")                               ' 総合計（単位数）

                g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Rows.Add(insRow)
            Next

            ' AcceptChanges marks the added rows, and any other pending rows in this table, as
            ' Unchanged, so a later GetChanges or adapter update will not treat them as inserts.
            ' It runs even when the loop added nothing.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setShinseiInfo_BefKingakuDtl：終了")
        End Try
    End Sub


#End Region


#Region " データ検索 "
    ''' <summary>
    ''' 帳票出力用データの検索
    ''' </summary>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_intDispMode">モード(1：月報入力画面起動、2：月報確認画面起動）</param>
    ''' <param name="p_strCreditFlag">単位利用フラグ(1：単位利用、0：単位利用なし)</param>
    ''' <param name="p_strCertificationIdList">(IN)CSVファイルで取込済の認定ID一覧</param>
    Private Sub DataSearch(ByRef p_dstData As DataSet, ByVal p_intDispMode As Integer, Optional ByVal p_strCreditFlag As String = "0", Optional ByVal p_strCertificationIdList As String = "")
        ' Owns the connection for a single search: it opens the school database, delegates the
        ' fills to the overload that takes an open clsDBCommon, and closes the connection in
        ' Finally, so it is released whether or not a fill fails. Errors are passed on to the
        ' caller.
        Using dbAcr As New clsDBCommon

            Try
                ' データベースオープン
                dbAcr.Open(g_strSchoolFile)

                ' データの検索
                DataSearch(dbAcr, p_dstData, p_intDispMode, p_strCreditFlag, p_strCertificationIdList)

            Catch ex As Exception
                Throw ex

            Finally
                ' データベースクローズ
                dbAcr.Close()

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 帳票出力用データの検索
    ''' </summary>
    ''' <param name="dbAcr">データベースクラスオブジェクト</param>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_intDispMode">モード(1：月報入力画面起動、2：月報確認画面起動）</param>
    ''' <param name="p_strCreditFlag">単位利用フラグ(1：単位利用、0：単位利用なし)</param>
    ''' <param name="p_strCertificationIdList">(IN)CSVファイルで取込済の認定ID一覧</param>
    Private Sub DataSearch(ByRef dbAcr As clsDBCommon, ByRef p_dstData As DataSet, ByVal p_intDispMode As Integer, Optional ByVal p_strCreditFlag As String = "0", Optional ByVal p_strCertificationIdList As String = "")

        ' Order matters here: T_SHINSEIINFO is filled first because its row count decides whether
        ' any dependent table is read. The count covers the whole table, so rows already present
        ' before this call also count.
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]DataSearch：開始")

            ' 請求情報の検索
            With dbAcr
                .Fill(CreateSQL_SelectShinseiInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO"))
            End With

            ' 請求者情報(基本)の検索
            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then
                With dbAcr
                    .Fill(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_BASE"))
                End With

                ' 請求者情報(状態)の検索
                With dbAcr
                    .Fill(CreateSQL_SelectJksDaityo_State(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_STATE"))
                End With

                ' 請求者情報(明細)の検索
                With dbAcr
                    .Fill(CreateSQL_SelectJksDaityo_Detail(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                End With

                ' 請求者情報(停止)の検索
                With dbAcr
                    .Fill(CreateSQL_SelectJksDaityo_Teishi(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                End With

                ' 請求者情報(加算)の検索
                With dbAcr
                    .Fill(CreateSQL_SelectJksDaityo_Kasan(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_KASAN"))
                End With

                ' Group and unit tables are read only when the credit flag is exactly the string
                ' "1" and the mode is not eCsvIn. For example, flag "1" with mode eCsvIn skips
                ' both, and the default flag "0" always skips them.
                If p_strCreditFlag = "1" AndAlso p_intDispMode <> enDispMode.eCsvIn Then        '単位利用処理対応
                    'グループ情報を取得
                    With dbAcr
                        .Fill(CreateSQL_SelectGroupInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_GROUP_INFO"))
                    End With
                    ' 請求者情報(単位)の検索
                    With dbAcr
                        .Fill(CreateSQL_SelectJksDaityo_Tanni(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_UNITS"))
                    End With
                End If

                ' 再支給前請求情報(金額単位)の検索

                '単位利用時に、ワークテーブルの初期化でエラーとなるため、当該箇所を修正
                If p_intDispMode = enDispMode.eDecide Then
                    ' Pre-resumption amounts are loaded only in eDecide mode; in every other mode
                    ' T_SHINSEIINFO_BEF_KINGAKU is left as it was.
                    With dbAcr
                        .Fill(CreateSQL_SelectShinseiInfo_BefKingaku(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU"))
                    End With
                End If

                '再支給の場合、開始年月が9999/12/01の場合Nullに変更する
                If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                    ' In eDecide and eDisp modes, a START_YM of 9999/12/01 is treated as having no
                    ' start month and is replaced with DBNull, so code reading START_YM afterwards
                    ' must allow for null.
                    For Each drShinseiInfo As DataRow In p_dstData.Tables("T_SHINSEIINFO").Rows
                        ' The match compares string forms, so it relies on the column value and
                        ' CDate("9999/12/01") formatting identically under the current culture.
                        ' Any other date, or a value that is already null, is left unchanged.
                        If drShinseiInfo("START_YM").ToString = CDate("9999/12/01").ToString Then
                            drShinseiInfo("START_YM") = DBNull.Value
                        End If
                    Next
                End If
            End If

            ' The snapshot is taken after the null replacement, and it is also taken when
            ' T_SHINSEIINFO came back empty. DataSet.Copy duplicates both structure and rows, so
            ' later edits to p_dstData do not reach g_dstCopy.
            g_dstCopy = p_dstData.Copy

        Catch ex As Exception
            Throw ex

        Finally
            'traceログ 終了 
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]DataSearch：終了")

        End Try
    End Sub

#End Region
#Region " データ更新 "

    ''' <summary>
    ''' 請求情報更新
    ''' (スクール設定マスタ）
    ''' </summary>
    Private Sub UpdateSclSettisya(ByRef p_objData As Object)
        ' Applies one update statement, built by CreateSQL_SclSettisyaUpdate from p_objData, to
        ' the master database. The statement runs between BeginTransaction and Commit. On any
        ' exception the transaction is rolled back before the exception is rethrown, and the
        ' connection is closed in Finally on both paths.
        Using dbAcr As New clsDBCommon
            Try
                'traceログ 開始 
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateSclSettisya：開始")

                '' マスタデータベースオープン
                dbAcr.Open(g_strMasterFile)

                ' トランザクション開始
                dbAcr.BeginTransaction()

                '' 請求情報の更新
                dbAcr.Execute(CreateSQL_SclSettisyaUpdate(p_objData).ToString)

                ' コミット
                dbAcr.Commit()

            Catch ex As Exception
                ' ロールバックし処理を終了する
                dbAcr.Rollback()

                Throw ex

            Finally
                ' データベースクローズ
                dbAcr.Close()
                'traceログ 終了 
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateSclSettisya：終了")

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 請求情報更新
    ''' (事業所台帳）
    ''' </summary>
    Private Sub UpdateSchool(ByRef p_objData As Object)
        ' Follows the same open, begin, execute, commit and rollback sequence as UpdateSclSettisya
        ' against the g_strMasterFile database, but the SQL text comes from
        ' CreateSQL_SchoolUpdate.
        Using dbAcr As New clsDBCommon
            Try
                'traceログ 開始 
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateSclSettisya：開始")

                '' マスタデータベースオープン
                dbAcr.Open(g_strMasterFile)

                ' トランザクション開始
                dbAcr.BeginTransaction()

                '' 請求情報の更新
                dbAcr.Execute(CreateSQL_SchoolUpdate(p_objData).ToString)

                ' コミット
                dbAcr.Commit()

            Catch ex As Exception
                ' ロールバックし処理を終了する
                dbAcr.Rollback()

                Throw ex

            Finally
                ' データベースクローズ
                dbAcr.Close()
                'traceログ 終了 
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]UpdateSclSettisya：終了")

            End Try
        End Using
    End Sub

#End Region
#Region "コンボボックス制御"

    ''' <summary>
    ''' 申請開始年月の加算区分を取得
    ''' </summary>
    ''' <param name="p_strCertificationId">認定有効期間ID</param>
    ''' <returns>加算区分</returns>
    Private Function getKasanKubun(ByVal p_strCertificationId As String) As String
        ' Returns the addition category for the request's start month. The first T_SHINSEIINFO row
        ' for the ID gives START_YM, which clsCalcCommon turns into a year and a month number.
        ' That pair then selects a T_JKSDAITYO_KASAN row and one of its KASAN_KBN_n columns.
        Dim foundRecordsForKasanKubun As DataRow() = Nothing
        Dim foundRecordsForShinseiInfo As DataRow() = Nothing

        Dim p_strKasanKubun As String = ""
        Dim p_strApplyKubun As String = ""
        Dim p_dtShinseiYm As Date
        Dim p_intShinseiYear As Integer = 0
        Dim p_intShinseiMonth As Integer = 0
        Try
            ' 請求情報に該当月が存在するか検索を行う
            foundRecordsForShinseiInfo = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" + p_strCertificationId + "'")
            foundRecordsForKasanKubun = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" + p_strCertificationId + "'")

            ' Only the first matching request row is used. If the ID has no request row, indexing
            ' element 0 throws and the exception is rethrown.
            p_strApplyKubun = foundRecordsForShinseiInfo(0)("APPLY_KUBUN").ToString() ' 申請区分
            ' CDate throws on DBNull, so a START_YM that DataSearch cleared from 9999/12/01 makes
            ' this method fail instead of returning an empty category.
            p_dtShinseiYm = CDate(foundRecordsForShinseiInfo(0)("START_YM"))            ' 年月
            p_intShinseiYear = clsCalcCommon.funcDate2year(p_dtShinseiYm)                                ' 年
            p_intShinseiMonth = clsCalcCommon.funcMh2MhNo(p_dtShinseiYm.Month)                           ' 月

            ' 退所、入所以外の表示
            foundRecordsForKasanKubun = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" + p_strCertificationId + "' AND TARGET_YEAR = '" + CStr(p_intShinseiYear) + "'")

            ' TARGET_YEAR is matched against the computed year as a quoted string. When no
            ' addition row matches, the result stays the empty string.
            If foundRecordsForKasanKubun.Length > 0 Then
                ' The column name is built from the month number; for example, a month number of 4
                ' reads KASAN_KBN_4. A null cell becomes an empty string through ToString.
                p_strKasanKubun = foundRecordsForKasanKubun(0)("KASAN_KBN_" + p_intShinseiMonth.ToString).ToString()
            End If

        Catch ex As Exception
            ' 例外をスロー
            Throw ex
        End Try

        Return p_strKasanKubun

    End Function

#End Region

End Class
