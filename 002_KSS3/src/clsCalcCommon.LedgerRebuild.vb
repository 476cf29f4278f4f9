' Rebuilds the stored yearly and per-group fee ledgers for one certification ID from its single
' base row, then writes them back. It loads the base, detail, units and group tables for that ID
' and reads the first limit-master row. It also loads the state, addition and stop tables, and
' builds the monthly fee and reduction tables. If CREDIT_FLAG is "0", only new detail rows are
' computed. Otherwise group and unit rows are computed first, and detail rows are then derived
' from those units. For each table it rebuilds, it deletes all existing rows for the ID and
' inserts one row per computed record, using INSERT text from the two SQL builders.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class clsCalcCommon

#Region "受講料支払試算計算(授業料返還)"


    ''' <summary>
    ''' T_JKSDAITYO_BASE作成
    ''' </summary>
    ''' <param name="p_dbAcr"></param>
    ''' <param name="p_strCertificationId"></param>
    ''' <remarks></remarks>
    Public Shared Sub funcCalcJKSDaityoDetailAndUnits(ByRef p_dbAcr As clsDBCommon, _
                                           ByVal p_strCertificationId As String)

        Dim dtJKSDAITYO_BASE As DataTable = Nothing
        Dim dtJKSDAITYO_DETAIL As DataTable = Nothing
        Dim dtJKSDAITYO_UNITS As DataTable = Nothing
        Dim dtGroupInfo As DataTable = Nothing

        Dim dr As DataRow = Nothing
        Dim drGendo As DataRow = Nothing

        Dim strWhere As String = ""
        Dim strCreditFlag As String = ""
        Dim arrySort As ArrayList = Nothing
        Dim aryWhere As ArrayList = Nothing

        Try
            ' Doubling each single quote keeps the ID inside one SQL string literal, so O'X
            ' becomes 'O''X'. All four table reads below reuse this one filter.
            strWhere = "CERTIFICATION_ID = '" & Replace(p_strCertificationId, "'", "''") & "'"

            aryWhere = New ArrayList
            aryWhere.Add(strWhere)
            ' The sort list is cleared and refilled before each read, so each table comes back
            ' ordered by its own key columns.
            arrySort = New ArrayList
            arrySort.Add("CERTIFICATION_ID")

            '受講料返還金計算データベース作成処理
            'JKSDAITYO_BASEから受講料返還金を算出するベースデータを取得
            dtJKSDAITYO_BASE = clsDBCommon.GetDataTable(p_dbAcr, "T_JKSDAITYO_BASE", aryWhere, arrySort)

            'JKSDAITYO_DETAILを元に更新する
            arrySort.Clear()
            arrySort.Add("CERTIFICATION_ID")
            arrySort.Add("TARGET_YEAR")
            dtJKSDAITYO_DETAIL = clsDBCommon.GetDataTable(p_dbAcr, "T_JKSDAITYO_DETAIL", aryWhere, arrySort)

            'JKSDAITYO_UNITSを元に更新する
            arrySort.Clear()
            arrySort.Add("CERTIFICATION_ID")
            arrySort.Add("GROUP_ID")
            arrySort.Add("TARGET_YEAR")
            dtJKSDAITYO_UNITS = clsDBCommon.GetDataTable(p_dbAcr, "T_JKSDAITYO_UNITS", aryWhere, arrySort)

            'T_GROUP_INFOを元に更新する
            arrySort.Clear()
            arrySort.Add("CERTIFICATION_ID")
            arrySort.Add("GROUP_ID")
            dtGroupInfo = clsDBCommon.GetDataTable(p_dbAcr, "T_GROUP_INFO", aryWhere, arrySort)

            '一件しかヒットしない
            dr = dtJKSDAITYO_BASE.Rows(0)
            ' Takes only the first row of the limit master for the school type and course held in
            ' clsDefine. Its MONTH_GENDO, UNIT_GENDO and YEAR_GENDO_UNITS values feed both
            ' calculation branches.
            drGendo = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)(0)

            '納付金額計算要
            strCreditFlag = dr("CREDIT_FLAG").ToString

            Dim dtKeisanStartDate As Date
            Dim intZanKikan As Integer
            Dim dtKeisanEndDate As Date
            Dim dtJukyuDate As Date
            Dim bln12GatuKeisan As Boolean

            '授業料
            Dim decJyugyoryou As Decimal '受講料
            Dim decSeikyuIchijibaraiJyugyoryou As Decimal

            '減免額
            Dim decGenmenGaku As Decimal '減免額
            Dim decSeikyuIchijibaraiGenmenGaku As Decimal

            Dim decGecminGendoAmount As Decimal '月額限度額

            ' Assumes a base row exists; if the query returned none, Rows(0) above throws and the
            ' exception is rethrown to the caller.
            dtKeisanStartDate = CDate(dr("START_DT"))
            intZanKikan = dr("ZANKIKAN")
            dtKeisanEndDate = funcGetJukyuEndDate(dr("DATE2").ToString, dtKeisanStartDate, intZanKikan)
            bln12GatuKeisan = False
            ' The payment-tracking date begins at the calculation start date and is passed to the
            ' fee-table builder along with the end date.
            dtJukyuDate = dtKeisanStartDate
            decJyugyoryou = 0@ : decGenmenGaku = 0@
            decSeikyuIchijibaraiJyugyoryou = 0@ : decSeikyuIchijibaraiGenmenGaku = 0@
            decGecminGendoAmount = 0@

            ' Only the exact string "0" selects the fixed-fee columns; any other value, including
            ' an empty one, takes the unit-fee columns. Both branches take the monthly limit from
            ' the same MONTH_GENDO value.
            If strCreditFlag = "0" Then
                decJyugyoryou = CDec(dr("FEES"))
                decGenmenGaku = CDec(dr("REDUCE_AMOUNT"))
                decSeikyuIchijibaraiJyugyoryou = CDec(dr("FEES"))
                decSeikyuIchijibaraiGenmenGaku = CDec(dr("REDUCE_AMOUNT"))
                decGecminGendoAmount = CDec(drGendo("MONTH_GENDO").ToString)
            Else
                decJyugyoryou = CDec(dr("CREDIT_UNIT_FEES"))
                decGenmenGaku = CDec(dr("CREDIT_REDUCE_FEES"))
                decSeikyuIchijibaraiJyugyoryou = CDec(dr("CREDIT_UNIT_FEES"))
                decSeikyuIchijibaraiGenmenGaku = CDec(dr("CREDIT_REDUCE_FEES"))
                decGecminGendoAmount = CDec(drGendo("MONTH_GENDO").ToString)
            End If

            '状態情報展開
            Dim input_State As Hashtable = funcCreateJKSDaityoState(p_dbAcr, p_strCertificationId)
            '加算情報展開
            Dim input_Kasan As Hashtable = funcCreateJKSDaityoKasan(p_dbAcr, p_strCertificationId)
            '停止情報展開
            Dim input_teishi As Hashtable = funcCreateJKSDaityoTeishi(p_dbAcr, p_strCertificationId)

            Dim dtJukyuEndDate As Date

            ' The end date comes from DATE2, the start date and the remaining-period count from
            ' the base row.
            dtJukyuEndDate = funcGetJukyuEndDate(dr("DATE2").ToString, CDate(dr("START_DT").ToString), CInt(dr("ZANKIKAN")))


            ' These two Hashtables start empty and are handed to the next call; whatever entries
            ' it stores are what the detail and unit calculations later read as the per-month fee
            ' and reduction amounts.
            Dim outJugyoryou As Hashtable = New Hashtable()
            Dim outGenmengaku As Hashtable = New Hashtable()

            'JUYU_FROM TO を決定する。
            funcCreateShinseiInfo_JugyoryoAndGenmengaku(p_dbAcr, p_strCertificationId, dtKeisanStartDate, dtJukyuEndDate, dtJukyuDate _
                                                , decJyugyoryou _
                                                , decGenmenGaku _
                                                , decSeikyuIchijibaraiJyugyoryou _
                                                , decSeikyuIchijibaraiGenmenGaku _
                                                , bln12GatuKeisan _
                                                , outJugyoryou, outGenmengaku)

            Dim dtAddNew As DataTable = Nothing
            Dim dtGroupUnitInfo As DataTable = Nothing
            Dim dtAddNewUnits As DataTable = Nothing

            If strCreditFlag = "0" Then
                ' Builds a new detail table from the loaded detail rows, the date range, the
                ' monthly fee and reduction tables, the monthly limit and the three shared tables.
                dtAddNew = funcCalcJKSDaityoDetailForHenkou(dtJKSDAITYO_DETAIL, dtJukyuDate, dtJukyuEndDate _
                                                            , outJugyoryou, outGenmengaku _
                                                            , decGecminGendoAmount _
                                                            , input_State, input_teishi, input_Kasan, p_strCertificationId)

                '元をすべて削除する。
                For Each drIn_DEL As DataRow In dtJKSDAITYO_DETAIL.Rows
                    ' Each loaded row is marked deleted, so the AcceptChanges call below discards
                    ' them. Only the newly imported rows are left for the insert loop.
                    drIn_DEL.Delete()
                Next

                For i As Integer = 0 To dtAddNew.Rows.Count - 1
                    ' The ID is stamped on each computed row before it is copied in, so every
                    ' inserted row belongs to the certification being rebuilt.
                    dtAddNew.Rows(i).Item("CERTIFICATION_ID") = p_strCertificationId
                    dtJKSDAITYO_DETAIL.ImportRow(dtAddNew.Rows(i))
                Next
                ' After this call, the table's rows are the imported ones only, so the loop below
                ' inserts exactly the computed records.
                dtJKSDAITYO_DETAIL.AcceptChanges()

                ' The database rows are removed with one statement rather than through the
                ' DataTable. Each remaining row is then inserted individually, so the stored
                ' detail for this ID always matches the computed set.
                p_dbAcr.Execute("DELETE FROM T_JKSDAITYO_DETAIL " & "WHERE CERTIFICATION_ID = '" & Replace(p_strCertificationId, "'", "''") & "'")
                For Each dr_JKSDAITYO_DETAIL As DataRow In dtJKSDAITYO_DETAIL.Rows

                    p_dbAcr.Execute(CreateSQL_InsertJksDaityo_Detail(dr_JKSDAITYO_DETAIL)) ''登録
                Next

            Else '単位制の計算

                'グループ情報取得
                dtGroupUnitInfo = funcCalcGroup(decSeikyuIchijibaraiJyugyoryou, decSeikyuIchijibaraiGenmenGaku _
                                                , CDec(drGendo("UNIT_GENDO").ToString) _
                                                , CInt(dr("ALL_UNITS")), CInt(drGendo("YEAR_GENDO_UNITS").ToString), dtGroupInfo)


                'T_JKSDAITYO_ＵNITS を更新---------------------------------------------------------------------------------------------
                dtAddNewUnits = funcCalcJKSDaityoUnitsForHenkou(dtJKSDAITYO_UNITS, dtGroupUnitInfo, input_State, input_teishi, input_Kasan _
                                                          , dtKeisanStartDate, dtJukyuEndDate _
                                                          , CDec(drGendo("UNIT_GENDO").ToString) _
                                                          , CInt(dr("ALL_UNITS")), CInt(drGendo("YEAR_GENDO_UNITS").ToString) _
                                                          , outJugyoryou, outGenmengaku)


                ''T_JKSDAITYO_DETAILを更新-------------------------------------------------------------------------------------------------

                dtAddNew = funcCalcJKSDaityoDetail_TaniForHenkou(dtJKSDAITYO_DETAIL, dtAddNewUnits _
                                                                 , input_State, input_teishi, input_Kasan _
                                                                 , dtKeisanStartDate, dtJukyuEndDate, p_strCertificationId)

                '元をすべて削除する。
                For Each drIn_DEL As DataRow In dtJKSDAITYO_DETAIL.Rows
                    ' Both old detail and old unit rows are marked deleted before import, so each
                    ' AcceptChanges call leaves only the new rows of its own table.
                    drIn_DEL.Delete()
                Next
                For Each drIn_DEL As DataRow In dtJKSDAITYO_UNITS.Rows
                    drIn_DEL.Delete()
                Next

                For i As Integer = 0 To dtAddNew.Rows.Count - 1
                    dtAddNew.Rows(i).Item("CERTIFICATION_ID") = p_strCertificationId
                    dtJKSDAITYO_DETAIL.ImportRow(dtAddNew.Rows(i))
                Next

                For i As Integer = 0 To dtAddNewUnits.Rows.Count - 1
                    ' The ID is set on each unit row before import, for the same reason as in the
                    ' detail loop.
                    dtAddNewUnits.Rows(i).Item("CERTIFICATION_ID") = p_strCertificationId
                    dtJKSDAITYO_UNITS.ImportRow(dtAddNewUnits.Rows(i))
                Next

                dtJKSDAITYO_DETAIL.AcceptChanges()
                dtJKSDAITYO_UNITS.AcceptChanges()

                '全削除して登録する。
                p_dbAcr.Execute("DELETE FROM T_JKSDAITYO_DETAIL " & "WHERE CERTIFICATION_ID = '" & Replace(p_strCertificationId, "'", "''") & "'")
                For Each dr_JKSDAITYO_DETAIL As DataRow In dtJKSDAITYO_DETAIL.Rows

                    p_dbAcr.Execute(CreateSQL_InsertJksDaityo_Detail(dr_JKSDAITYO_DETAIL)) ''登録
                Next

                '全削除して登録する。
                p_dbAcr.Execute("DELETE FROM T_JKSDAITYO_UNITS " & "WHERE CERTIFICATION_ID = '" & Replace(p_strCertificationId, "'", "''") & "'")
                For Each dr_JKSDAITYO_UNITS As DataRow In dtJKSDAITYO_UNITS.Rows
                    p_dbAcr.Execute(CreateSQL_InsertJksDaityo_Units(dr_JKSDAITYO_UNITS)) ''登録
                Next

            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateSQL_InsertJksDaityo_Detail(p_drRow As DataRow) As String
        ' strReturn is only read after the Try block completes; any failure inside is rethrown, so
        ' the Return below is never reached with it unset.
        Dim strReturn As String
        Try

            Dim intMonth As Integer
            Dim strSQL As StringBuilder = New StringBuilder
            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' The column list and the value list are built by loops of the same shape. Each adds
            ' five fields per month from 1 to 12, which keeps the positions aligned: 7 fixed + 60
            ' monthly + 5 totals gives 72 columns and 72 values. Any new column must be added in
            ' the same position in both lists.
            For intMonth = 1 To 12
                strSQL.AppendLine(" , FEES_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , ADD_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , TOTAL_AMOUNT_" & intMonth.ToString)
            Next

            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Text keys are quoted with doubled single quotes; numeric fields below pass through
            ' clsCommon.funcCnvToDBData without added quotes.
            strSQL.AppendLine("   '" & Replace(p_drRow("CERTIFICATION_ID").ToString, "'", "''") & "' ")
            strSQL.AppendLine(" , '" & Replace(p_drRow("TARGET_YEAR").ToString, "'", "''") & "' ")
            ' SQLite's datetime('now','localtime') stamps both create and update times with the
            ' current local time, and the user ID from clsDefine goes into both user columns.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            ' DELETE_FLG is always written as 0 for every rebuilt row.
            strSQL.AppendLine(" ,0 ")

            For intMonth = 1 To 12
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_" & intMonth.ToString)))
            Next

            ' The five total columns are copied from the row as computed; nothing here re-adds the
            ' monthly values.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))
            strSQL.AppendLine(" ) ")

            strReturn = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateSQL_InsertJksDaityo_Units(p_drRow As DataRow) As String
        ' Like the detail builder, strReturn is assigned only on success; errors are rethrown
        ' before Return.
        Dim strReturn As String
        Try

            Dim intMonth As Integer
            Dim strSQL As StringBuilder = New StringBuilder
            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , GROUP_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' This loop writes three fields per month, with no addition or total columns. Columns
            ' are 8 fixed + 36 monthly + BIKOU = 45, and the value list below must keep the same
            ' order and count.
            For intMonth = 1 To 12
                strSQL.AppendLine(" , FEES_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & intMonth.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & intMonth.ToString)
            Next

            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            ' GROUP_ID goes through funcCnvToDBData without surrounding quotes, while the ID and
            ' TARGET_YEAR are wrapped in quotes around RpKg output.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("GROUP_ID")))
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR")) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            strSQL.AppendLine(" ,0 ")

            For intMonth = 1 To 12
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & intMonth.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & intMonth.ToString)))
            Next

            ' BIKOU is converted to text before RpKg and written as a quoted string literal,
            ' making it the last of the 45 values.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")

            strSQL.AppendLine(" ) ")
            strReturn = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strReturn

    End Function
#End Region

End Class
