' Loads the data for the 支給停止登録 form and writes its updates. DataSearch opens the school database
' file and fills tables in the passed DataSet in a fixed order. T_SHINSEIINFO is filled first, and
' the ledger, group, unit and pre-change tables are filled only when that query returned rows and
' the mode and credit flag call for them. The result is then copied into g_dstCopy.
' setShinseiInfo_BefKingakuDtl and getKasanKubun read from g_dstData, so those tables must already
' be filled. UpdateSclSettisya and UpdateSchool each run one generated SQL statement against the
' master file inside their own transaction.
Imports System.Data.OleDb
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports KSS3.clsDoubleBuffering

Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region "メンバ変数定義"

#Region "データセット定義"

#End Region

#Region "クラス定数定義"

#End Region

#End Region

#Region "メソッド定義"

#Region "データ設定処理"

    ''' <summary>
    ''' データ設定（[支給停止登録]金額変更前データテーブル）
    ''' </summary>
    ''' <param name="p_strCertificationId">[IN]証明書発行番号</param>
    ''' <returns>なし</returns>
    ''' <remarks></remarks>
    ''' <hisotory>
    ''' 2018/11/06 Ⅰ.2.共通 No.1 仕様変更 (追加) 名前空間・クラス・メソッド等改名対応
    ''' </hisotory>
    Private Sub setShinseiInfo_BefKingakuDtl(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer)
        ' drTmp walks the caller's detail rows. drData is the new row built from each one for
        ' T_SHINSEIINFO_BEF_KINGAKU_DTL.
        Dim drData As DataRow
        Dim drTmp As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]setShinseiInfo_BefKingakuDtl：開始")
            ' The filter matches CERTIFICATION_ID exactly against the given string, and each
            ' matching row yields one new row. For example, detail rows for TARGET_YEAR 2018 and
            ' 2019 give two rows that share the certificate ID and serial number. With no match
            ' the loop adds nothing, but AcceptChanges below still runs.
            For Each drTmp In p_dtDetail.Select("CERTIFICATION_ID='" & p_strCertificationId & "'")
                ' NewRow only gives a detached row with the target table's schema. Every column
                ' assigned below must exist in that table, or the Item setter throws before the
                ' row is added.
                drData = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").NewRow
                drData.Item("CERTIFICATION_ID") = p_strCertificationId
                ' The serial number comes from the caller, not from the source row, so every row
                ' copied in one call carries the same value.
                drData.Item("SERIAL_NUMBER") = p_intSerialNo
                ' Twelve numbered groups follow, 1 to 12, each with the five amounts FEES, REDUCE,
                ' PAY, ADD and TOTAL. Values are copied as stored, DBNull included, with no
                ' recalculation.
                drData.Item("TARGET_YEAR") = drTmp.Item("TARGET_YEAR")
                drData.Item("FEES_AMOUNT_1") = drTmp.Item("FEES_AMOUNT_1")
                drData.Item("REDUCE_AMOUNT_1") = drTmp.Item("REDUCE_AMOUNT_1")
                drData.Item("PAY_AMOUNT_1") = drTmp.Item("PAY_AMOUNT_1")
                drData.Item("ADD_AMOUNT_1") = drTmp.Item("ADD_AMOUNT_1")
                drData.Item("TOTAL_AMOUNT_1") = drTmp.Item("TOTAL_AMOUNT_1")
                drData.Item("FEES_AMOUNT_2") = drTmp.Item("FEES_AMOUNT_2")
                drData.Item("REDUCE_AMOUNT_2") = drTmp.Item("REDUCE_AMOUNT_2")
                drData.Item("PAY_AMOUNT_2") = drTmp.Item("PAY_AMOUNT_2")
                drData.Item("ADD_AMOUNT_2") = drTmp.Item("ADD_AMOUNT_2")
                drData.Item("TOTAL_AMOUNT_2") = drTmp.Item("TOTAL_AMOUNT_2")
                drData.Item("FEES_AMOUNT_3") = drTmp.Item("FEES_AMOUNT_3")
                drData.Item("REDUCE_AMOUNT_3") = drTmp.Item("REDUCE_AMOUNT_3")
                drData.Item("PAY_AMOUNT_3") = drTmp.Item("PAY_AMOUNT_3")
                drData.Item("ADD_AMOUNT_3") = drTmp.Item("ADD_AMOUNT_3")
                drData.Item("TOTAL_AMOUNT_3") = drTmp.Item("TOTAL_AMOUNT_3")
                drData.Item("FEES_AMOUNT_4") = drTmp.Item("FEES_AMOUNT_4")
                drData.Item("REDUCE_AMOUNT_4") = drTmp.Item("REDUCE_AMOUNT_4")
                drData.Item("PAY_AMOUNT_4") = drTmp.Item("PAY_AMOUNT_4")
                drData.Item("ADD_AMOUNT_4") = drTmp.Item("ADD_AMOUNT_4")
                drData.Item("TOTAL_AMOUNT_4") = drTmp.Item("TOTAL_AMOUNT_4")
                drData.Item("FEES_AMOUNT_5") = drTmp.Item("FEES_AMOUNT_5")
                drData.Item("REDUCE_AMOUNT_5") = drTmp.Item("REDUCE_AMOUNT_5")
                drData.Item("PAY_AMOUNT_5") = drTmp.Item("PAY_AMOUNT_5")
                drData.Item("ADD_AMOUNT_5") = drTmp.Item("ADD_AMOUNT_5")
                drData.Item("TOTAL_AMOUNT_5") = drTmp.Item("TOTAL_AMOUNT_5")
                drData.Item("FEES_AMOUNT_6") = drTmp.Item("FEES_AMOUNT_6")
                drData.Item("REDUCE_AMOUNT_6") = drTmp.Item("REDUCE_AMOUNT_6")
                drData.Item("PAY_AMOUNT_6") = drTmp.Item("PAY_AMOUNT_6")
                drData.Item("ADD_AMOUNT_6") = drTmp.Item("ADD_AMOUNT_6")
                drData.Item("TOTAL_AMOUNT_6") = drTmp.Item("TOTAL_AMOUNT_6")
                drData.Item("FEES_AMOUNT_7") = drTmp.Item("FEES_AMOUNT_7")
                drData.Item("REDUCE_AMOUNT_7") = drTmp.Item("REDUCE_AMOUNT_7")
                drData.Item("PAY_AMOUNT_7") = drTmp.Item("PAY_AMOUNT_7")
                drData.Item("ADD_AMOUNT_7") = drTmp.Item("ADD_AMOUNT_7")
                drData.Item("TOTAL_AMOUNT_7") = drTmp.Item("TOTAL_AMOUNT_7")
                drData.Item("FEES_AMOUNT_8") = drTmp.Item("FEES_AMOUNT_8")
                drData.Item("REDUCE_AMOUNT_8") = drTmp.Item("REDUCE_AMOUNT_8")
                drData.Item("PAY_AMOUNT_8") = drTmp.Item("PAY_AMOUNT_8")
                drData.Item("ADD_AMOUNT_8") = drTmp.Item("ADD_AMOUNT_8")
                drData.Item("TOTAL_AMOUNT_8") = drTmp.Item("TOTAL_AMOUNT_8")
                drData.Item("FEES_AMOUNT_9") = drTmp.Item("FEES_AMOUNT_9")
                drData.Item("REDUCE_AMOUNT_9") = drTmp.Item("REDUCE_AMOUNT_9")
                drData.Item("PAY_AMOUNT_9") = drTmp.Item("PAY_AMOUNT_9")
                drData.Item("ADD_AMOUNT_9") = drTmp.Item("ADD_AMOUNT_9")
                drData.Item("TOTAL_AMOUNT_9") = drTmp.Item("TOTAL_AMOUNT_9")
                drData.Item("FEES_AMOUNT_10") = drTmp.Item("FEES_AMOUNT_10")
                drData.Item("REDUCE_AMOUNT_10") = drTmp.Item("REDUCE_AMOUNT_10")
                drData.Item("PAY_AMOUNT_10") = drTmp.Item("PAY_AMOUNT_10")
                drData.Item("ADD_AMOUNT_10") = drTmp.Item("ADD_AMOUNT_10")
                drData.Item("TOTAL_AMOUNT_10") = drTmp.Item("TOTAL_AMOUNT_10")
                drData.Item("FEES_AMOUNT_11") = drTmp.Item("FEES_AMOUNT_11")
                drData.Item("REDUCE_AMOUNT_11") = drTmp.Item("REDUCE_AMOUNT_11")
                drData.Item("PAY_AMOUNT_11") = drTmp.Item("PAY_AMOUNT_11")
                drData.Item("ADD_AMOUNT_11") = drTmp.Item("ADD_AMOUNT_11")
                drData.Item("TOTAL_AMOUNT_11") = drTmp.Item("TOTAL_AMOUNT_11")
                drData.Item("FEES_AMOUNT_12") = drTmp.Item("FEES_AMOUNT_12")
                drData.Item("REDUCE_AMOUNT_12") = drTmp.Item("REDUCE_AMOUNT_12")
                drData.Item("PAY_AMOUNT_12") = drTmp.Item("PAY_AMOUNT_12")
                drData.Item("ADD_AMOUNT_12") = drTmp.Item("ADD_AMOUNT_12")
                drData.Item("TOTAL_AMOUNT_12") = drTmp.Item("TOTAL_AMOUNT_12")
                ' The five totals are copied from the source as they are, not summed here. They
                ' stay whatever the detail row held, even if that differs from the sum of the
                ' numbered amounts.
                drData.Item("FEES_TOTAL") = drTmp.Item("FEES_TOTAL")
                drData.Item("REDUCE_TOTAL") = drTmp.Item("REDUCE_TOTAL")
                drData.Item("PAY_TOTAL") = drTmp.Item("PAY_TOTAL")
                drData.Item("ADD_TOTAL") = drTmp.Item("ADD_TOTAL")
                drData.Item("ALL_TOTAL") = drTmp.Item("ALL_TOTAL")

                ' The row joins the table only here. An exception in the assignments above leaves
                ' a detached row that is simply dropped.
                g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Rows.Add(drData)
            Next

            ' AcceptChanges acts on the whole table. It marks every row as Unchanged, including
            ' rows added by earlier calls, so change tracking such as GetChanges will not report
            ' them as Added.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").AcceptChanges()

        Catch ex As Exception

            Throw ex

        Finally

            ' Runs in Finally, so the end trace is written whether the copy succeeded or threw.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]setShinseiInfo_BefKingakuDtl：終了")

        End Try

    End Sub

    ''' <summary>
    ''' データ検索処理
    ''' </summary>
    ''' <param name="p_dstData">[OUT]取得データセット</param>
    ''' <param name="p_intDispMode">[IN]呼出画面区分
    '''                                セット値
    '''                                　0:戻り
    '''                                　1:一覧
    '''                                　2:内容
    '''                                　3:修正</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2018/07/23 Ⅰ.3.単位対応 単位対応
    ''' </history>
    Private Sub DataSearch(ByRef p_dstData As DataSet, _
                           ByVal p_intDispMode As Integer, _
                           Optional ByVal p_strCreditFlag As String = "0", _
                           Optional ByVal p_strCertificationIdList As String = "")

        ' The Using block disposes dbAcr after the Finally Close runs. This overload reads
        ' g_strSchoolFile, while the update methods below open g_strMasterFile.
        Using dbAcr As New clsDBCommon

            Try
                'DBオープン
                dbAcr.Open(g_strSchoolFile)

                ' Delegates to the overload that takes an already open clsDBCommon. A caller
                ' holding a connection can call that overload directly and reuse it.
                Call DataSearch(dbAcr, p_dstData, _
                                p_intDispMode, _
                                p_strCreditFlag, _
                                p_strCertificationIdList)

            Catch ex As Exception
                Throw ex
            Finally
                'DBクローズ
                dbAcr.Close()
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' データ検索処理
    ''' </summary>
    ''' <param name="dbAcr">[IN]clsDBCommon</param>
    ''' <param name="p_dstData">[OUT]取得データセット</param>
    ''' <param name="p_intDispMode">[IN]呼出画面区分
    '''                                セット値
    '''                                　0:戻り
    '''                                　1:一覧
    '''                                　2:内容
    '''                                　3:修正</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2015/02/01 Ⅰ.3.仕様変更を受けての改修[全行程] 仕様変更依頼№14対応(半角小文字の検知方法) 
    ''' 2015/02/01 Ⅰ.3.仕様変更を受けての改修[全行程] 仕様変更依頼№15対応(開始年月が9999/12/01だった場合の対応） 
    ''' 2018/07/23 Ⅰ.3.単位対応 単位対応
    ''' </history>
    Private Sub DataSearch(ByRef dbAcr As clsDBCommon, _
                           ByRef p_dstData As DataSet, _
                           ByVal p_intDispMode As Integer, _
                           Optional ByVal p_strCreditFlag As String = "0", _
                           Optional ByVal p_strCertificationIdList As String = "")

        ' Used only to walk T_SHINSEIINFO rows when START_YM is cleared.
        Dim drTmpShinsei As DataRow

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]DataSearch：開始")

            'データ取得（[支給停止登録]申請情報データテーブル）
            dbAcr.Fill(CreateSQL_SelectShinseiInfo(p_intDispMode, p_strCertificationIdList), _
                                                   p_dstData.Tables("T_SHINSEIINFO"))

            ' If the application query returns no rows, every other table is left unfilled.
            ' g_dstCopy is still refreshed after this block.
            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then

                'データ取得（[支給停止登録]実績管理台帳基本情報テーブル）
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_strCertificationIdList), _
                                                          p_dstData.Tables("T_JKSDAITYO_BASE"))

                'データ取得（[支給停止登録]実績管理台帳状況情報テーブル）
                dbAcr.Fill(CreateSQL_SelectJksDaityo_State(p_intDispMode, p_strCertificationIdList), _
                                                           p_dstData.Tables("T_JKSDAITYO_STATE"))

                'データ取得（[支給停止登録]実績管理台帳明細情報テーブル）
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(p_intDispMode, p_strCertificationIdList), _
                                                            p_dstData.Tables("T_JKSDAITYO_DETAIL"))

                'データ取得（[支給停止登録]実績管理台帳停止情報テーブル）
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Teishi(p_intDispMode, p_strCertificationIdList), _
                                                            p_dstData.Tables("T_JKSDAITYO_TEISHI"))

                'データ取得（[支給停止登録]実績管理台帳加算情報テーブル）
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Kasan(p_intDispMode, p_strCertificationIdList), _
                                                           p_dstData.Tables("T_JKSDAITYO_KASAN"))

                ' The credit flag is compared as the string "1". The default "0", or any other
                ' value, skips the group and unit tables. In eCsvIn mode they are skipped even
                ' when the flag is "1".
                If p_strCreditFlag = "1" Then
                    If Not p_intDispMode = enDispMode.eCsvIn Then

                        'データ取得（[支給停止登録]２単位以上の事業所分算定のグループテーブル）
                        dbAcr.Fill(CreateSQL_SelectGroupInfo(p_intDispMode, p_strCertificationIdList), _
                                                             p_dstData.Tables("T_GROUP_INFO"))

                        'データ取得（[支給停止登録]実績管理台帳単位合計テーブル）
                        dbAcr.Fill(CreateSQL_SelectJksDaityo_Tanni(p_intDispMode, p_strCertificationIdList), _
                                                                    p_dstData.Tables("T_JKSDAITYO_UNITS"))
                    End If
                End If

                ' Only eDecide loads the pre-change amounts. They must exist in the DataSet before
                ' any later use of T_SHINSEIINFO_BEF_KINGAKU.
                If p_intDispMode = enDispMode.eDecide Then

                    'データ取得（[支給停止登録]金額変更前申請情報テーブル）
                    dbAcr.Fill(CreateSQL_SelectShinseiInfo_BefKingaku(p_intDispMode, p_strCertificationIdList), _
                                                                         p_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU"))

                End If

                '「内容または訂正画面への移動」時のみ
                If p_intDispMode = enDispMode.eDecide OrElse _
                    p_intDispMode = enDispMode.eDisp Then

                    ' Runs for eDecide and eDisp only. Other modes keep START_YM exactly as
                    ' fetched.
                    For Each drTmpShinsei In p_dstData.Tables("T_SHINSEIINFO").Rows

                        ' Both sides are turned into strings with the current culture's format, so
                        ' a Date value of 9999/12/01 00:00:00 matches the literal. A DBNull gives
                        ' an empty string and never matches.
                        If drTmpShinsei("START_YM").ToString = CDate("9999/12/01").ToString Then
                            ' This step runs before the copy into g_dstCopy, so the copy also
                            ' holds DBNull in place of that date. Setting the value marks the row
                            ' Modified.
                            drTmpShinsei("START_YM") = DBNull.Value
                        End If

                    Next

                End If

            End If

            '確定されたデータを内部保持
            g_dstCopy = p_dstData.Copy()

        Catch ex As Exception

            Throw ex

        Finally

            ' Runs in Finally, so the end trace appears even when a Fill threw.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]DataSearch：終了")

        End Try

    End Sub

    ''' <summary>
    ''' [支給停止登録] 一括更新処理
    ''' </summary>
    ''' <param name="p_objData">[IN/OUT]実績管理台帳基本情報</param>
    ''' <remarks></remarks>
    Private Sub UpdateSclSettisya(ByRef p_objData As Object)

        ' Opens a separate connection to g_strMasterFile for this one update. The statement runs
        ' inside a transaction started right after opening.
        Using dbAcr As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]UpdateSclSettisya：開始")

                'DBオープン
                dbAcr.Open(g_strMasterFile)

                'トランザクション開始
                dbAcr.BeginTransaction()

                'SQL実行
                dbAcr.Execute(CreateSQL_SclSettisyaUpdate(p_objData).ToString)

                'コミット
                dbAcr.Commit()

            Catch ex As Exception

                'ロールバック
                dbAcr.Rollback()
                ' Rollback runs before the rethrow, so a failure in Execute or Commit leaves no
                ' partial change. Close in Finally then releases the connection.
                Throw ex

            Finally
                'DBクローズ
                dbAcr.Close()

                ' Logged after Close, whether the update committed or rolled back.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]UpdateSclSettisya：終了")

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same open, transaction, execute and commit pattern as UpdateSclSettisya, but the SQL comes
    ''' from CreateSQL_SchoolUpdate. p_objData is passed straight to the SQL builder.
    ''' </summary>
    Private Sub UpdateSchool(ByRef p_objData As Object)

        Using dbAcr As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]UpdateSclSettisya：開始")

                'DBオープン
                dbAcr.Open(g_strMasterFile)

                'トランザクション開始
                dbAcr.BeginTransaction()

                'SQL実行
                dbAcr.Execute(CreateSQL_SchoolUpdate(p_objData).ToString)

                'コミット
                dbAcr.Commit()

            Catch ex As Exception

                'ロールバック
                dbAcr.Rollback()
                ' Rollback before the rethrow undoes the statement if Execute or Commit failed.
                Throw ex

            Finally
                'DBクローズ
                dbAcr.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]UpdateSclSettisya：終了")

            End Try
        End Using
    End Sub

#End Region

#Region "体制強化区分設定取得処理"
    ''' <summary>
    ''' 体制強化区分設定取得処理
    ''' </summary>
    ''' <param name="p_strCertificationId">[IN]証明書発行番号</param>
    ''' <remarks></remarks>
    Private Function getKasanKubun(ByVal p_strCertificationId As String) As String

        ' drKasan holds the T_SHINSEIINFO rows and drBase the T_JKSDAITYO_BASE rows for the given
        ' certificate ID.
        Dim drKasan() As DataRow
        Dim drBase() As DataRow
        Dim dtRiyou As Date
        Dim intSaishinYear As Integer
        Dim intSaishinMonth As Integer
        Dim strBef_KASAN_KBN As String

        ' The empty string is the result when no kasan row exists for the computed year.
        Dim strKasanKubun As String = ""
        strBef_KASAN_KBN = ""
        intSaishinYear = 0
        intSaishinMonth = 0

        Try
            'データ取得（[支給停止登録]申請情報データテーブル）
            drKasan = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            'データ取得（[支給停止登録]実績管理台帳基本情報データテーブル）
            drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' Only the first matching T_SHINSEIINFO row is used. If there is none, indexing (0)
            ' throws IndexOutOfRangeException, which the Catch rethrows.
            strBef_KASAN_KBN = drKasan(0).Item("APPLY_KUBUN").ToString
            ' CDate needs START_YM to hold a date. A DBNull, such as the value DataSearch writes
            ' in place of 9999/12/01 in eDecide and eDisp modes, makes it throw
            ' InvalidCastException.
            dtRiyou = CDate(drKasan(0).Item("START_YM"))
            ' The year from funcDate2year becomes the TARGET_YEAR filter below. The number from
            ' funcMh2MhNo chooses the column suffix.
            intSaishinYear = clsCalcCommon.funcDate2year(dtRiyou)
            intSaishinMonth = clsCalcCommon.funcMh2MhNo(dtRiyou.Month)

            ' TARGET_YEAR is compared as a quoted value, so the filter looks for a row whose year
            ' equals intSaishinYear written as text.
            Dim drJksDaityoKasan() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & intSaishinYear & "'")

            If drJksDaityoKasan.Length > 0 Then

                ' Only the first matching row is read. For example, if intSaishinMonth is 4,
                ' column KASAN_KBN_4 is read, and a DBNull there returns an empty string.
                strKasanKubun = drJksDaityoKasan(0).Item("KASAN_KBN_" & intSaishinMonth.ToString).ToString

            End If

        Catch ex As Exception

            Throw ex

        End Try

        ' Returns the kasan value found for the start month, or the empty string when no row
        ' exists for that year.
        Return strKasanKubun

    End Function

#End Region

#End Region

End Class
