' Reads and updates the income-status confirmation data of one school, course and processing year
' in the school database file g_strSchoolFile. DataSearch runs the application query built by
' CreateSQL_SearchSinseiInfo, with its WHERE body from CreateSQL_SearchCommonCondition. It loads
' the related qualification tables only when applications are found, sets CURRENT_APPLY_KUBUN per
' row and snapshots g_dstData into g_dstCopy. DisideStateManegeSearch reports whether the state
' record of g_intSchoolSerialNo is already at status '3'. UpdateData writes g_dstData back in one
' transaction: the state record, then each application with its related rows, then a recalculation
' per certification ID before the commit.
Imports System.Text
Imports KSS.Const.Common
Imports KSS.Common.Const
Imports KSS.DB.Common

Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

#Region "変数"

#End Region
#Region "SQL作成"

    ''' <summary>
    ''' 申請情報のSQL作成
    ''' </summary>
    ''' <param name="pIntDispMode">検索対象モード 1：新規 2,3：継続</param>
    ''' <param name="pStrCertificationIdList">認定ID[,]</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchSinseiInfo(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        ' Builds the application query; the mode decides both the JUKYU_SERIAL_NUMBER column and
        ' whether the self-join that feeds it is added, so the two Select Case blocks must stay in
        ' step.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT ")
            stbSQL.AppendLine("  T_SHINSEIINFO.* ")

            ' ROW_ID carries the base table's internal row id alongside each application row, and
            ' DGV_STATUS is the constant '1' on every fetched row.
            stbSQL.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            stbSQL.AppendLine(" ,'1' AS DGV_STATUS ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn ' 新規モード
                    ' In new mode the column is always 0, and DataSearch leaves
                    ' CURRENT_APPLY_KUBUN unset for this mode.
                    stbSQL.AppendLine("  , 0 AS JUKYU_SERIAL_NUMBER ")

                Case enDispMode.eDecide, enDispMode.eDisp ' 継続モード
                    ' Takes SERIAL_NUMBER from the left-joined alias below, and ifnull turns a
                    ' missing match into 0. For example, a certification with a matching '01' row
                    ' at serial 5 gets 5, and one without a match gets 0. DataSearch reads this
                    ' value to choose CURRENT_APPLY_KUBUN.
                    stbSQL.AppendLine("  ,ifnull(T_SHINSEIINFO_JUKYUSHINSEI.SERIAL_NUMBER , 0 ) AS JUKYU_SERIAL_NUMBER ")

            End Select

            ' Both joins are inner, so only applications whose certification ID exists in the base
            ' table and whose SCHOOL_SERIAL_NUMBER points at a T_STATE_MANAGE row are returned.
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE ")
            stbSQL.AppendLine("INNER JOIN ")
            stbSQL.AppendLine("  T_SHINSEIINFO ")
            stbSQL.AppendLine("ON ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

            stbSQL.AppendLine("INNER JOIN ")
            stbSQL.AppendLine("  T_STATE_MANAGE ")
            stbSQL.AppendLine("ON ")
            stbSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn ' 新規モード

                Case enDispMode.eDecide, enDispMode.eDisp ' 継続モード
                    ' The left join keeps every row even without a match; it looks for another
                    ' application of the same certification under the same school serial with
                    ' APPLY_KUBUN '01' and STATUS '3'.
                    stbSQL.AppendLine("LEFT OUTER JOIN ")
                    stbSQL.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO_JUKYUSHINSEI ")
                    stbSQL.AppendLine("ON ")
                    stbSQL.AppendLine("  T_SHINSEIINFO_JUKYUSHINSEI.CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    stbSQL.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                    stbSQL.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.APPLY_KUBUN = '01' ")
                    stbSQL.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.STATUS = '3' ") ' 収入状況通知確認では、承認のみのため同じステータスとする。

            End Select

            ' The common condition appends the whole WHERE body directly after this keyword,
            ' starting with its IN subquery rather than with AND.
            stbSQL.AppendLine("WHERE ")

            ' 共通検索条件
            CreateSQL_SearchCommonCondition(stbSQL, pIntDispMode, pStrCertificationIdList)

            ' Sorting by school serial and then by certification ID fixes the order of the
            ' returned rows.
            stbSQL.AppendLine("ORDER BY ")
            stbSQL.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER")
            stbSQL.AppendLine("  , T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return stbSQL.ToString()

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' SQL作成(共通検索条件)
    ''' </summary>
    ''' <param name="pStbSQL">SQL文字列</param>
    ''' <remarks></remarks>
    Private Sub CreateSQL_SearchCommonCondition(ByRef pStbSQL As StringBuilder, ByVal pIntDispMode As Integer, ByVal pStrCertificationIdList As String)

        ' Appends to the caller's builder in place; the first clause is an IN subquery so that
        ' every later clause can begin with AND. Quoted values from clsDefine go through
        ' clsDBCommon.RpKg, while the processing year and g_intSchoolSerialNo are inserted as
        ' plain text.
        Try

            ' Keeps only certifications that have a T_JKSDAITYO_STATE row for the processing year
            ' clsDefine._intShoriNendo.
            pStbSQL.AppendLine(" T_JKSDAITYO_BASE.CERTIFICATION_ID IN ( ")

            pStbSQL.AppendLine("   SELECT ")
            pStbSQL.AppendLine("     T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            pStbSQL.AppendLine("   FROM ")
            pStbSQL.AppendLine("     T_JKSDAITYO_STATE ")

            pStbSQL.AppendLine("   WHERE ")
            pStbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")

            pStbSQL.AppendLine(" ) ")

            ' These clauses tie the result to the current prefecture, school type, school, course
            ' and processing year, at SYORI_KBN '04' and for applications of APPLY_KUBUN '04'.
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            pStbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '04' ") ' 名寄せ処理完了状態(収入状況通知作成完了)
            pStbSQL.AppendLine("    AND T_SHINSEIINFO.APPLY_KUBUN = '04' ") ' 申請

            ' eDefault adds nothing further, and neither does any mode value not listed here.
            Select Case pIntDispMode
                Case enDispMode.eDefault

                Case enDispMode.eCsvIn ' 新規モード
                    ' New mode narrows to the current school serial, status '1' on both state and
                    ' application, and the certification IDs passed by the caller. The list is
                    ' pasted into IN ( ) unchanged, so it must already be a comma-separated list
                    ' of SQL literals.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SERIAL_NUMBER = '" & g_intSchoolSerialNo.ToString & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.STATUS = '1' ")
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '1' ")
                    pStbSQL.AppendLine("    AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & pStrCertificationIdList & ") ")

                Case enDispMode.eDecide ' 継続モード
                    ' Decide mode narrows to the current school serial and status '3' on both
                    ' tables.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SERIAL_NUMBER = '" & g_intSchoolSerialNo.ToString & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.STATUS = '3' ")
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '3' ")

                Case enDispMode.eDisp
                    ' Display mode checks status '3' only, with no school serial filter, so rows
                    ' of every serial for this school, course and year qualify.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.STATUS = '3' ")
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '3' ")
            End Select

        Catch ex As Exception

            Throw ex

        End Try

    End Sub

#End Region

#Region "検索処理"

    ''' <summary>
    ''' データ検索
    ''' </summary>
    ''' <param name="pDstData">取得データ</param>
    ''' <param name="pIntDisp">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID[,]</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef pDstData As DataSet, ByVal pIntDisp As Integer, Optional ByVal pStrCertificationIdList As String = "")

        ' Fills DataTables of pDstData by the fixed names used below, so the caller must supply a
        ' DataSet that already holds those tables. Every related table is loaded with the same
        ' mode and certification ID list as the application query.
        Try
            '--------------------------------------------------------------------------
            ' 接続
            '--------------------------------------------------------------------------
            Using cls_DB As New clsDBCommon

                Try

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]DataSearch：開始", Nothing)

                    ' The connection is opened on the school database file; the Finally block
                    ' closes it and logs the end even when a fill throws.
                    cls_DB.Open(g_strSchoolFile)

                    '--------------------------------------------------------------------------
                    ' 申請基本テーブル(T_SHINSEIINFO)    データ取得
                    '--------------------------------------------------------------------------
                    cls_DB.Fill(CreateSQL_SearchSinseiInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_SHINSEIINFO"))

                    ' When no application matches, none of the related tables are filled, but
                    ' g_dstCopy is still refreshed below.
                    If pDstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then

                    Else
                        '--------------------------------------------------------------------------
                        ' 受給資格テーブル(T_JKSDAITYO_BASE) データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksBase(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_BASE"))

                        ' Sets CURRENT_APPLY_KUBUN from JUKYU_SERIAL_NUMBER: a nonzero value such
                        ' as 5 gives C_REPORT_KBN, and 0 gives "00". New mode leaves the column
                        ' untouched. The loop walks the T_SHINSEIINFO rows of g_dstData, and
                        ' UpdateData and CreateSQL_UpdateSinseiInfo branch on the value it sets.
                        For Each pDstData_row As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                            Select Case pIntDisp
                                Case enDispMode.eCsvIn
                                Case enDispMode.eDecide, enDispMode.eDisp
                                    If pDstData_row("JUKYU_SERIAL_NUMBER") <> 0 Then
                                        pDstData_row("CURRENT_APPLY_KUBUN") = C_REPORT_KBN

                                    Else
                                        pDstData_row("CURRENT_APPLY_KUBUN") = "00"

                                    End If

                            End Select

                        Next

                        '--------------------------------------------------------------------------
                        ' 受給資格_収入(T_JKSDAITYO_SYUNYU)
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksSyunyu(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_SYUNYU"))

                        '--------------------------------------------------------------------------
                        ' 受給資格_状態(T_JKSDAITYO_STATE)        データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksState(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_STATE"))

                        '--------------------------------------------------------------------------
                        ' 受給資格_加算(T_JKSDAITYO_KASAN)          データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksKasan(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_KASAN"))

                        '--------------------------------------------------------------------------
                        ' 受給資格_停止(T_JKSDAITYO_TEISHI)
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksTeishi(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_TEISHI"))

                        '--------------------------------------------------------------------------
                        ' 受給資格詳細(T_JKSDAITYO_DETAIL)        データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksDetail(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_DETAIL"))

                        '--------------------------------------------------------------------------
                        ' グループ情報(T_GROUP_INFO)                データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchGroupInfo(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_GROUP_INFO"))

                        '--------------------------------------------------------------------------
                        ' 受給資格_月次内訳(T_JKSDAITYO_UNITS)      データ取得
                        '--------------------------------------------------------------------------
                        cls_DB.Fill(CreateSQL_SearchJksUnits(pIntDisp, pStrCertificationIdList), pDstData.Tables("T_JKSDAITYO_UNITS"))

                    End If

                    ' Keeps a full copy of g_dstData, schema and data, as a separate snapshot in
                    ' g_dstCopy after loading.
                    g_dstCopy = g_dstData.Copy()

                Catch ex As Exception

                    Throw ex

                Finally
                    cls_DB.Close()
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]DataSearch：終了", Nothing)
                End Try

            End Using

        Catch ex As Exception

            Throw ex

        End Try
    End Sub

#End Region

#Region "データ積込SQL作成"


    ''' <summary>
    ''' Returns True when the state record for the current school, course, year and
    ''' g_intSchoolSerialNo already has status '3', and False when the count is 0. Exit Function
    ''' still runs the Finally block, so the connection is closed and the end is logged on both
    ''' paths.
    ''' </summary>
    Private Function DisideStateManegeSearch() As Boolean

        DisideStateManegeSearch = True

        Using cls_DB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]DisideStateManegeSearch：開始", Nothing)

                cls_DB.Open(g_strSchoolFile)

                cls_DB.BeginTransaction()

                Dim tblTmp As New DataTable

                cls_DB.Fill(CreateSQL_SearchDisideSinseiRenban(g_intSchoolSerialNo), tblTmp)

                ' COUNT(*) returns exactly one row, so Rows(0) exists; any nonzero count keeps the
                ' True result set above.
                If tblTmp.Rows(0).Item("COUNT") <> 0 Then ' データがあった場合は処理を続ける
                    DisideStateManegeSearch = True

                Else
                    DisideStateManegeSearch = False
                    Exit Function
                End If

            Catch ex As Exception

                ' On failure the transaction opened above is rolled back before the exception is
                ' passed on.
                cls_DB.Rollback()
                Throw ex

            Finally
                cls_DB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]DisideStateManegeSearch：終了", Nothing)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the count query; serialNum is a String, so the integer g_intSchoolSerialNo given by
    ''' the caller is converted on the way in and quoted like the other keys.
    ''' </summary>
    Private Function CreateSQL_SearchDisideSinseiRenban(ByVal serialNum As String) As String

        Try

            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT COUNT(*) AS COUNT ")

            stbSQL.AppendLine("FROM T_STATE_MANAGE ")
            stbSQL.AppendLine("WHERE TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            stbSQL.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stbSQL.AppendLine(" AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            stbSQL.AppendLine(" AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            stbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            stbSQL.AppendLine(" AND SERIAL_NUMBER = '" & clsDBCommon.RpKg(serialNum) & "' ")
            stbSQL.AppendLine(" AND STATUS = '3' ") ' ステータスが「承認」

            Return stbSQL.ToString()

        Catch ex As Exception

            Throw ex

        End Try
    End Function

#End Region

#Region "データ更新処理"

    ''' <summary>
    ''' データ更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdateData() As Boolean

        ' Stays False until the commit is reached; any exception is rethrown after the rollback,
        ' so a failure reaches the caller as an exception rather than as False.
        Dim blnRetValue As Boolean = False

        Using cls_DB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]UpdateData：開始", Nothing)

                cls_DB.Open(g_strSchoolFile)

                ' All writes, including the recalculation pass at the end, run in this one
                ' transaction, so a failure anywhere rolls back every change made for every row.
                ' The school's state record is set to status '3' first.
                cls_DB.BeginTransaction()

                ' 状態    
                cls_DB.Execute(CreateSQL_UpdateStateManage())

                ' データセットをループにて一行ずつ参照
                For Each r As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    Dim strCertificationId As String
                    Dim strHanteiKbn As String
                    Dim dteStartDay As Date ' 開始年月
                    Dim strTargetYear As String
                    Dim strSerialNumber As String

                    ' Each application row is handled by certification ID; related rows in the
                    ' other loaded tables are found by comparing their first column with this ID,
                    ' so those tables must keep the certification ID as column 0.
                    strCertificationId = r.Item("CERTIFICATION_ID")

                    ' 現在の判定区分
                    strHanteiKbn = "0"

                    '基準とする情報を取得　※①
                    dteStartDay = r.Item("START_YM")
                    ' START_YM is the reference date, and clsCalcCommon.funcDate2year turns it
                    ' into strTargetYear. The loops below compare that year as a string with each
                    ' related row's year column. String order matches numeric order only while
                    ' both strings have the same number of digits.
                    strSerialNumber = r.Item("SERIAL_NUMBER")
                    strTargetYear = clsCalcCommon.funcDate2year(dteStartDay).ToString

                    ' Takes the first income row for this certification; its KASAN_KBN feeds both
                    ' the application update and the base update below.
                    Dim rowUpdtSyunyu As DataRow = Nothing
                    ' 収入データ
                    For Each rowSyunyu As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                        If rowSyunyu(0).ToString.Equals(strCertificationId) Then
                            rowUpdtSyunyu = rowSyunyu
                            Exit For
                        End If
                    Next

                    ' 申請情報テーブル更新
                    cls_DB.Execute(CreateSQL_UpdateSinseiInfo(r,
                                                              r.Item("CURRENT_APPLY_KUBUN"),
                                                              rowUpdtSyunyu.Item("KASAN_KBN")))

                    ' The income row is written with the current school serial plus one, e.g.
                    ' serial 4 is passed as 5.
                    cls_DB.Execute(CreateSQL_UpdateJKsSyunyu(rowUpdtSyunyu, g_intSchoolSerialNo + 1))

                    '受給資格_基本更新　※②
                    For Each rowJkdtBsMs As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        ' Only the first matching base row is updated. Its CREDIT_FLAG is kept in
                        ' strHanteiKbn, which otherwise stays "0" and decides whether monthly rows
                        ' are updated.
                        If rowJkdtBsMs(0).ToString.Equals(strCertificationId) Then
                            cls_DB.Execute(CreateSQL_UpdateJksBase(rowJkdtBsMs, r.Item("CURRENT_APPLY_KUBUN"),
                                                                   r.Item("FUTURE_SYUNYU_EXISTS_FLG"),
                                                                   rowUpdtSyunyu.Item("KASAN_KBN")))

                            strHanteiKbn = rowJkdtBsMs.Item("CREDIT_FLAG")
                            Exit For
                        End If
                    Next

                    '受給資格_状態更新　※③
                    For Each rowJkdtStat As DataRow In g_dstData.Tables("T_JKSDAITYO_STATE").Rows
                        '基準情報から、1年以内であれば
                        If _
                            (rowJkdtStat(0).ToString.Equals(strCertificationId)) AndAlso
                            (rowJkdtStat(1).ToString >= strTargetYear) Then ' 1年以内である
                            ' Every state row for this certification whose year is not below
                            ' strTargetYear is updated with the reference date.
                            cls_DB.Execute(CreateSQL_UpdateJksState(rowJkdtStat, dteStartDay))
                        End If
                    Next

                    '受給資格_加算更新　※⑤
                    For Each rowJkdtKasa As DataRow In g_dstData.Tables("T_JKSDAITYO_KASAN").Rows
                        If _
                            (rowJkdtKasa(0).ToString.Equals(strCertificationId)) AndAlso
                            (rowJkdtKasa(1).ToString >= strTargetYear) Then '1年以内である

                            Dim tblTmp As New DataTable
                            Dim intCount As Integer = 0

                            ' The database, not the loaded table, decides between update and
                            ' insert: a count above 0 for this certification ID and year updates
                            ' the addition row, and a count of 0 inserts it.
                            cls_DB.Fill(CreateSQL_CountJksKasan(rowJkdtKasa.Item("CERTIFICATION_ID"), rowJkdtKasa.Item("TARGET_YEAR")), tblTmp)

                            intCount = CInt(tblTmp.Rows(0).Item("COUNT"))

                            If intCount > 0 Then

                                cls_DB.Execute(CreateSQL_UpdateJksKasan(rowJkdtKasa, dteStartDay))

                            Else 'データがない場合はインサートを行う
                                cls_DB.Execute(CreateSQL_InsertJksKasan(rowJkdtKasa))

                            End If

                        End If
                    Next

                    '現在の受給資格_詳細更新　※⑥
                    For Each rowJkdtDtil As DataRow In g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows
                        If _
                            (rowJkdtDtil(0).ToString.Equals(strCertificationId)) AndAlso
                            (rowJkdtDtil(1).ToString >= strTargetYear) Then '1年以内である
                            ' Detail rows use the same filter as state rows: same certification,
                            ' and a year not below strTargetYear.
                            cls_DB.Execute(CreateSQL_UpdateJksDetail(rowJkdtDtil, dteStartDay))
                        End If
                    Next

                    ' Monthly rows are updated only when the matched base row had CREDIT_FLAG "1".
                    ' They compare column 2 as the year, unlike the other tables, which use column
                    ' 1.
                    If strHanteiKbn = "1" Then

                        '受給資格_月次内訳更新　※⑦※申請情報上で判定区分が「1(該当)」となっている場合のみデータを更新する
                        For Each rowJkdtUnit As DataRow In g_dstData.Tables("T_JKSDAITYO_UNITS").Rows
                            If _
                                (rowJkdtUnit(0).ToString.Equals(strCertificationId)) AndAlso
                                (rowJkdtUnit(2).ToString >= strTargetYear) Then '1年以内である
                                cls_DB.Execute(CreateSQL_UpdateJksUnits(rowJkdtUnit, dteStartDay))

                            End If
                        Next

                    End If

                Next

                ' A second pass runs clsCalcCommon.funcCalcJKSDaityoDetailAndUnits for each
                ' certification ID. It runs only after all rows have been written, on the same
                ' open connection and transaction, so it works on the updated data before the
                ' commit.
                For Each r As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    Dim strCertificationId As String

                    strCertificationId = r.Item("CERTIFICATION_ID")

                    Call clsCalcCommon.funcCalcJKSDaityoDetailAndUnits(cls_DB, strCertificationId)


                Next

                ' The commit comes only after both passes, and only then is True returned.
                cls_DB.Commit()
                blnRetValue = True

            Catch ex As Exception
                ' Errors are logged, the whole transaction is rolled back and the exception is
                ' rethrown, so nothing from this call is kept.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                cls_DB.Rollback()
                Throw ex

            Finally

                cls_DB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]UpdateData：終了", Nothing)
            End Try

        End Using

        Return blnRetValue

    End Function

    ''' <summary>
    ''' 高校状態情報(T_STATE_MANAGE)更新SQL作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateStateManage() As String

        ' Marks the current school serial's state record as status '3' and records g_strInCsvName
        ' as the CSV file name, with the database's local current time and the current user as the
        ' updater.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("UPDATE T_STATE_MANAGE SET ")
            stbSQL.AppendLine(" STATUS = '3'")
            stbSQL.AppendLine(" ,SHINSA_CSV_FILE_NAME ='" & clsDBCommon.RpKg(g_strInCsvName) & "'")
            stbSQL.AppendLine(" , UPDATE_DATE =   datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" , UPDATE_USER_ID = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            stbSQL.AppendLine(" WHERE TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stbSQL.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stbSQL.AppendLine(" AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            stbSQL.AppendLine(" AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            stbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            stbSQL.AppendLine(" AND SERIAL_NUMBER = " & g_intSchoolSerialNo.ToString)

            Return stbSQL.ToString()

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 申請情報テーブル(T_SHINSEIINFO)更新SQL作成
    ''' </summary>
    ''' <param name="dtRow">データテーブル</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateSinseiInfo(ByVal dtRow As DataRow, ByVal pStrCurrentApplyKubun As String, ByVal pStrKasanKbn As String) As String

        ' Marks one application as status '3'. A pStrCurrentApplyKubun equal to C_REPORT_KBN
        ' switches the decision date, SETVALUE, the document number choice and the WHERE clause.
        ' Dates are parsed with CDate, formatted yyyy/MM/dd and passed to
        ' clsCommon.funcCnvDateToDBDate, whose result is appended without added quotes.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            stbSQL.AppendLine(" SET ")
            stbSQL.AppendLine(" STATUS = '3'") '「承認済み」
            ' 認定年月
            stbSQL.AppendLine(" , APPLY_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtRow("APPLY_DAY").ToString), "yyyy/MM/dd")))
            stbSQL.AppendLine(" , START_YM = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtRow("START_YM").ToString), "yyyy/MM/dd")))
            ' 判定日
            If pStrCurrentApplyKubun = C_REPORT_KBN Then
                ' For C_REPORT_KBN rows the decision date becomes the notice date entered in
                ' dtpNoticeDay; other rows keep their loaded DECIDE_DAY.
                stbSQL.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            Else
                stbSQL.AppendLine(" , DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtRow("DECIDE_DAY").ToString), "yyyy/MM/dd")))
            End If
            ' 送付先判定区分(SETVALUE)
            If pStrCurrentApplyKubun = C_REPORT_KBN Then
                ' SETVALUE is rewritten only for C_REPORT_KBN rows; other rows leave the stored
                ' value as it is.
                stbSQL.AppendLine(" , SETVALUE = '" & clsDBCommon.RpKg(dtRow("SETVALUE").ToString) & "' ")
            End If

            ' SETVALUE9 always receives the notice date, whatever the application kind.
            stbSQL.AppendLine(" , SETVALUE9 = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))

            ' For C_REPORT_KBN rows, SETVALUE "2" takes the document number from txtCBunSyoNoOk,
            ' and any other value takes it from txtCBunSyoNoNg.
            If pStrCurrentApplyKubun = C_REPORT_KBN Then
                If dtRow("SETVALUE").ToString.Equals("2") Then '判定区分が「認定」
                    stbSQL.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                Else
                    stbSQL.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                End If
            Else
                '収入額が計上された場合
                If _
                    pStrKasanKbn = "2" OrElse
                    pStrKasanKbn = "3" OrElse
                    pStrKasanKbn = "4" OrElse
                    pStrKasanKbn = "5" OrElse
                    pStrKasanKbn = "99" Then

                    ' For other rows the choice follows the income row's KASAN_KBN: "2" to "5" or
                    ' "99" pick txtCBunSyoNoOk, and any other value picks txtCBunSyoNoNg.
                    stbSQL.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")

                Else
                    stbSQL.AppendLine(" , SETVALUE10 = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                End If

            End If

            stbSQL.AppendLine(" , REASON = '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "'")
            stbSQL.AppendLine(" , BIKOU = '" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "'")

            stbSQL.AppendLine(" , UPDATE_DATE = datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" , UPDATE_USER_ID = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")

            ' Rows are matched by certification ID plus serial and application kind.
            stbSQL.AppendLine(" WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")

            If pStrCurrentApplyKubun = C_REPORT_KBN Then
                ' For C_REPORT_KBN rows the update reaches two rows: the one at the previous
                ' serial with APPLY_KUBUN '01', and the row itself. For example, SERIAL_NUMBER 7
                ' updates serial 6 with '01' and serial 7 with the row's own APPLY_KUBUN. Other
                ' rows update only their own serial and APPLY_KUBUN.
                stbSQL.AppendLine(" AND (( ")
                stbSQL.AppendLine("      SERIAL_NUMBER = '" & clsDBCommon.RpKg(dtRow("SERIAL_NUMBER") - 1) & "'")  '連番は指定された連番の一つ前
                stbSQL.AppendLine(" AND APPLY_KUBUN = '01'")
                stbSQL.AppendLine("     ) OR ( ")
                stbSQL.AppendLine("     SERIAL_NUMBER = '" & clsDBCommon.RpKg(dtRow("SERIAL_NUMBER")) & "'")
                stbSQL.AppendLine(" AND APPLY_KUBUN = '" & clsDBCommon.RpKg(dtRow("APPLY_KUBUN")) & "'")
                stbSQL.AppendLine("     )) ")
            Else
                stbSQL.AppendLine(" AND SERIAL_NUMBER = '" & clsDBCommon.RpKg(dtRow("SERIAL_NUMBER")) & "'")
                stbSQL.AppendLine(" AND APPLY_KUBUN = '" & clsDBCommon.RpKg(dtRow("APPLY_KUBUN")) & "'")
            End If

            Return stbSQL.ToString()

        Catch ex As Exception

            Throw ex

        End Try
    End Function

#End Region

End Class
