' Builds SQL text for the form's unit-based group processing against SQLite tables, and runs one
' duplicate check. The INSERT builders turn a DataRow into a statement for T_JKSDAITYO_UNITS,
' W_GROUP_INFO or W_JKSDAITYO_UNITS. The SELECT builders read work-table group and unit rows back
' for certifications that pass the same application, flag and processing-year filters. Most
' functions only return strings for callers to execute. DuplicateDBCheck is the exception: it
' opens the file in strSchoolFile, runs Create_DiplicateDBSearch, and updates rows of the form's
' dstData base table. Every builder reads shared values from clsDefine (user ID, school codes,
' processing year), so those must be set before any call.
Imports System.Text
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf
Imports System.Data.SQLite

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

#End Region

#Region "変数宣言"
#End Region

#Region "SQL生成"
#End Region
#Region "  一時ユニットー"

    ''' <summary>
    ''' SQL生成：一時テーブル(ユニットー)データ登録
    ''' </summary>
    ''' <param name="dtRow">データRowオブジェクト</param>
    ''' <returns>INSERT文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncJyuTanni(ByVal dtRow As DataRow) As String
        ' strRtn is assigned only inside Try, and any failure is rethrown, so the Return below is
        ' reached only with a complete statement.
        Dim strRtn As String
        Try
            Dim bultSQL As New StringBuilder
            Dim lngRow As Integer

            ' The column list and the VALUES list must stay in the same order, because the INSERT
            ' pairs them by position; adding a column means adding it in both places.
            bultSQL.AppendLine("")
            bultSQL.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
            bultSQL.AppendLine("(")
            bultSQL.AppendLine("   CERTIFICATION_ID ")
            bultSQL.AppendLine(" , GROUP_ID ")
            bultSQL.AppendLine(" , TARGET_YEAR ")
            bultSQL.AppendLine(" , CREATE_DATE ")
            bultSQL.AppendLine(" , CREATE_USER_ID ")
            bultSQL.AppendLine(" , UPDATE_DATE ")
            bultSQL.AppendLine(" , UPDATE_USER_ID ")
            bultSQL.AppendLine(" , DELETE_FLG ")
            ' Emits 36 monthly columns grouped by month rather than by kind: lngRow = 1 gives
            ' FEES_AMOUNT_1, REDUCE_AMOUNT_1, PAY_AMOUNT_1, then month 2 follows, up to
            ' PAY_AMOUNT_12.
            For lngRow = 1 To 12
                bultSQL.AppendLine(" , FEES_AMOUNT_" & lngRow.ToString)     '"の入金額":年度内月毎ユニットー料額
                bultSQL.AppendLine(" , REDUCE_AMOUNT_" & lngRow.ToString)   '"の減額料額":減額料額 
                bultSQL.AppendLine(" , PAY_AMOUNT_" & lngRow.ToString)      '"の月額":月額
            Next
            bultSQL.AppendLine(" , BIKOU ")
            bultSQL.AppendLine(" ) ")

            bultSQL.AppendLine("VALUES ")
            bultSQL.AppendLine(" ( ")
            ' CERTIFICATION_ID and TARGET_YEAR are passed through RpKg and wrapped in quotes as
            ' text. GROUP_ID and the amounts go through funcCnvToDBData and are placed unquoted,
            ' so that helper's output is inserted into the SQL as it is.
            bultSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                               '"CERTIFICATION_ID"
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("GROUP_ID")))                                       '"GROUP_ID"
            bultSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")                                     '"TARGET_YEAR"
            ' The timestamp is produced by SQLite when the statement runs, not by the client. The
            ' create and update columns both receive it, so a fresh row starts with matching
            ' created and updated times.
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '"CREATE_DATE"
            ' The user ID is read from the shared clsDefine._strUserID and embedded between quotes
            ' without further conversion; the update user below uses the same value.
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                      '"CREATE_USER_ID"
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '"UPDATE_DATE"
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                      '"UPDATE_USER_ID"
            ' New rows always start with DELETE_FLG 0.
            bultSQL.AppendLine(" ,0 ")                                                                      '"DELETE_FLG"
            ' Must match the column loop's month-then-kind order. dtRow must contain all 36
            ' FEES/REDUCE/PAY columns for months 1 to 12, because the DataRow indexer throws for a
            ' column name it does not have.
            For lngRow = 1 To 12
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & lngRow.ToString)))     '"の入金額":年度内月毎ユニットー料額
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & lngRow.ToString)))   '"の減額料額":減額料額 
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & lngRow.ToString)))      '"の月額":月額
            Next
            ' ToString runs before RpKg, so a DBNull remark becomes an empty string and is stored
            ' as '' rather than NULL.
            bultSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")      'BIKOU

            bultSQL.AppendLine(" ) ")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            ' Rethrows to the caller, so the caller decides how to report a row that could not be
            ' converted.
            Throw ex
        End Try

        Return strRtn
    End Function
#End Region
#Region "  ワーク単位制グループ情報"

    ''' <summary>
    ''' SQL生成：ワーク単位制サポート指導計画書受給資格基本登録"
    ''' </summary>
    ''' <param name="dtRow">データRowオブジェクト</param>
    ''' <returns>INSERT文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncWorkGroupInfo(ByVal dtRow As DataRow) As String
        ' Builds a 19-column INSERT into W_GROUP_INFO. Unlike the two unit builders, it has no
        ' TARGET_YEAR column, so one group row per certification and group is written without a
        ' year.
        Dim strRtn As String

        Try
            Dim bultSQL As New StringBuilder

            bultSQL.AppendLine("")
            bultSQL.AppendLine("INSERT INTO W_GROUP_INFO ")
            bultSQL.AppendLine("(")
            ' The 19 names here pair one-to-one, in order, with the 19 values from
            ' CERTIFICATION_ID down to BIKOU below.
            bultSQL.AppendLine("   CERTIFICATION_ID ")
            bultSQL.AppendLine(" , GROUP_ID ")
            bultSQL.AppendLine(" , CREATE_DATE ")
            bultSQL.AppendLine(" , CREATE_USER_ID ")
            bultSQL.AppendLine(" , UPDATE_DATE ")
            bultSQL.AppendLine(" , UPDATE_USER_ID ")
            bultSQL.AppendLine(" , DELETE_FLG ")
            bultSQL.AppendLine(" , GROUP_NAME ")
            bultSQL.AppendLine(" , UNITS ")
            bultSQL.AppendLine(" , START_YM ")
            bultSQL.AppendLine(" , REGISTER_KIKAN ")
            bultSQL.AppendLine(" , CREDIT_REGISTER_UNITS ")
            bultSQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            bultSQL.AppendLine(" , FEES ")
            bultSQL.AppendLine(" , REDUCE_MONTH ")
            bultSQL.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            bultSQL.AppendLine(" , YEAR_UNITS_KIKANEND ")
            bultSQL.AppendLine(" , RUISEKI_UNITS ")
            bultSQL.AppendLine(" , BIKOU ")
            bultSQL.AppendLine(" ) ")

            bultSQL.AppendLine("VALUES ")
            bultSQL.AppendLine(" ( ")
            ' The ID is quoted text via RpKg; GROUP_ID and the numeric fields below go unquoted
            ' through funcCnvToDBData.
            bultSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                              '"CERTIFICATION_ID" 書誌ID
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("GROUP_ID")))                                      '"GROUP_ID" SEQ
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                            '"CREATE_DATE"
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                            '"CREATE_USER_ID"
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                            '"UPDATE_DATE"
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                            '"UPDATE_USER_ID"
            bultSQL.AppendLine(" ,0 ")                                                          '"DELETE_FLG"

            ' GROUP_NAME is converted with ToString before RpKg, so a DBNull name is stored as an
            ' empty quoted string.
            bultSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("GROUP_NAME").ToString) & "' ")                '"GROUP_NAME" ｸﾞﾙｰﾌﾟ名称
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("UNITS")))                                         '"UNITS" ｸﾞﾙｰﾌﾟ単位
            ' The date-like fields (START_YM and the two YEAR_UNITS_KIKAN bounds) use their string
            ' form through funcCnvDateToDBDate. Its result is placed without added quotes here,
            ' unlike the text columns.
            bultSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("START_YM").ToString))                         '"START_YM" 算入開始年月
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REGISTER_KIKAN")))                                '"REGISTER_KIKAN" 在籍期間
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")))                         '"CREDIT_REGISTER_UNITS" 単位登録済される単位数
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PLAN_BASE_AMOUNT")))                              '"PLAN_BASE_AMOUNT" 計画時基礎額
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES")))                                          '"FEES" 入金額
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_MONTH")))                                  '"REDUCE_MONTH" 減額した月数
            bultSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString))            '"YEAR_UNITS_KIKANSTART" 年度内単位(記入)期間開始日
            bultSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString))              '"YEAR_UNITS_KIKANEND" 年度内単位(記入)期間終了日
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")))                                 '"RUISEKI_UNITS" 次年度以降算定単位
            ' BIKOU is passed to RpKg as the raw field value, whereas the unit builders call
            ' ToString on it first.
            bultSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")                                 'BIKOU
            bultSQL.AppendLine(" ) ")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strRtn
    End Function
#End Region
#Region "  ワークユニットー"

    ''' <summary>
    ''' SQL生成：ワークテーブル(ユニットー)データ登録
    ''' </summary>
    ''' <param name="dtRow">データRowオブジェクト</param>
    ''' <returns>INSERT文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncWorkJyuTanni(ByVal dtRow As DataRow) As String

        ' Same statement shape as CreateSQL_IncJyuTanni but aimed at the work table
        ' W_JKSDAITYO_UNITS. When columns change, the two builders have to be kept in step.
        Dim strRtn As String
        Try
            Dim bultSQL As New StringBuilder
            Dim lngRow As Integer

            bultSQL.AppendLine("")
            bultSQL.AppendLine("INSERT INTO W_JKSDAITYO_UNITS ")
            bultSQL.AppendLine("(")
            bultSQL.AppendLine("   CERTIFICATION_ID ")
            bultSQL.AppendLine(" , GROUP_ID ")
            bultSQL.AppendLine(" , TARGET_YEAR ")
            bultSQL.AppendLine(" , CREATE_DATE ")
            bultSQL.AppendLine(" , CREATE_USER_ID ")
            bultSQL.AppendLine(" , UPDATE_DATE ")
            bultSQL.AppendLine(" , UPDATE_USER_ID ")
            bultSQL.AppendLine(" , DELETE_FLG ")
            ' Same month-grouped order as the main-table builder: FEES, REDUCE and PAY for month
            ' 1, then month 2, through month 12.
            For lngRow = 1 To 12
                bultSQL.AppendLine(" , FEES_AMOUNT_" & lngRow.ToString)     '"の入金額":年度内月毎ユニットー料額
                bultSQL.AppendLine(" , REDUCE_AMOUNT_" & lngRow.ToString)   '"の減額料額":減額料額 
                bultSQL.AppendLine(" , PAY_AMOUNT_" & lngRow.ToString)      '"の月額":月額
            Next
            bultSQL.AppendLine(" , BIKOU ")
            bultSQL.AppendLine(" ) ")

            bultSQL.AppendLine("VALUES ")
            bultSQL.AppendLine(" ( ")
            bultSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                               '"CERTIFICATION_ID"
            bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("GROUP_ID")))                                       '"GROUP_ID"
            bultSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")                                     '"TARGET_YEAR"
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '"CREATE_DATE"
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                      '"CREATE_USER_ID"
            bultSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '"UPDATE_DATE"
            bultSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                      '"UPDATE_USER_ID"
            bultSQL.AppendLine(" ,0 ")                                                                      '"DELETE_FLG"
            ' The values follow the column loop's order exactly, so each monthly amount lands in
            ' its matching column.
            For lngRow = 1 To 12
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & lngRow.ToString)))     '"の入金額":年度内月毎ユニットー料額
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & lngRow.ToString)))   '"の減額料額":減額料額 
                bultSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & lngRow.ToString)))      '"の月額":月額
            Next
            ' ToString before RpKg turns a DBNull remark into an empty quoted string.
            bultSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")      'BIKOU

            bultSQL.AppendLine(" ) ")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strRtn
    End Function
#End Region

#Region "データチェック"
#End Region

#Region "データ検索"


    '''「ワークテーブル＝＞単位制グループ情報テーブル」
    ''' <summary>
    ''' ワークテーブル検索SQL生成後、返還値：Select文
    ''' </summary>
    ''' <param name="bDisp">チェック実施時のメッセージ表示有無フラグ</param>
    ''' <returns>検索結果データテーブル</returns>
    ''' <remarks></remarks>
    Private Function Search_WorkGroupInfo(Optional ByVal bDisp As Boolean = False) As String

        ' Returns SELECT text, not a DataTable. It lists each W_GROUP_INFO row whose certification
        ' has a base row passing the application, flag and start-date filters, plus that base
        ' row's ROWID.
        Dim strRtn As String
        Try
            ' Trace logs bracket the build. The end entry sits in Finally, so it is written even
            ' when building fails.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Search_WorkGroupInfo：開始", Nothing)

            Dim bultSQL As New StringBuilder

            bultSQL.AppendLine("select ")

            bultSQL.AppendLine("  W_GROUP_INFO.* ")
            ' Exposes the SQLite ROWID of the base row as ROW_ID. Every group row joined to the
            ' same base row carries the same ROW_ID.
            bultSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")


            bultSQL.AppendLine("from ")
            bultSQL.AppendLine("  ( ")
            bultSQL.AppendLine("    ( ")
            bultSQL.AppendLine("      ( ")
            bultSQL.AppendLine("        W_JKSDAITYO_BASE ")
            bultSQL.AppendLine("          INNER JOIN ")
            ' W_SHINSEIINFO is joined twice under different aliases. A base row qualifies only if
            ' it has one application row matching the _1 conditions and another matching the _2
            ' conditions in the WHERE clause.
            bultSQL.AppendLine("            W_SHINSEIINFO AS W_SHINSEIINFO_1 ")
            bultSQL.AppendLine("          ON ")
            bultSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO_1.CERTIFICATION_ID ")
            bultSQL.AppendLine("      ) ")
            bultSQL.AppendLine("        INNER JOIN ")
            bultSQL.AppendLine("          W_SHINSEIINFO AS W_SHINSEIINFO_2 ")
            bultSQL.AppendLine("        ON ")
            bultSQL.AppendLine("          W_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO_2.CERTIFICATION_ID ")
            bultSQL.AppendLine("    ) ")
            bultSQL.AppendLine("      INNER JOIN ")
            bultSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            bultSQL.AppendLine("      ON ")
            ' Income rows must match the second application row on both CERTIFICATION_ID and
            ' SERIAL_NUMBER. A certification whose _2 application has no income record is
            ' excluded.
            bultSQL.AppendLine("        (W_SHINSEIINFO_2.CERTIFICATION_ID  = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            bultSQL.AppendLine("        AND (W_SHINSEIINFO_2.SERIAL_NUMBER = W_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            bultSQL.AppendLine("  ) ")
            ' Inner joins multiply matches. For example, 2 rows passing the _1 filter, 1 passing
            ' _2, 1 income row and 3 group rows give 2 × 1 × 1 × 3 = 6 result rows for one
            ' certification.
            bultSQL.AppendLine("      INNER JOIN W_GROUP_INFO ")
            bultSQL.AppendLine("          ON ")
            bultSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_GROUP_INFO.CERTIFICATION_ID ")
            bultSQL.AppendLine(" ")

            bultSQL.AppendLine("WHERE ")
            bultSQL.AppendLine("  ( ")
            ' Status and application-kind codes are compared as quoted text, so the columns must
            ' hold these exact strings.
            bultSQL.AppendLine("    ((W_SHINSEIINFO_1.STATUS)='1')")                                                   'STATUSが「有効」
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_1.APPLY_KUBUN)='01')")                                         '申請種別区分
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_2.STATUS)='1')")                                                   'STATUSが「有効」
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_2.APPLY_KUBUN)='04')")                                         '申請種別区分
            bultSQL.AppendLine("    AND ((W_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")                                        '単位制フラグ"
            ' START_DT must fall within the processing year's bounds from funcStartDay and
            ' funcEndDay for clsDefine._intShoriNendo. BETWEEN includes both end dates.
            bultSQL.AppendLine("    AND ((W_JKSDAITYO_BASE.START_DT) BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ) ")             '申請受給期間
            bultSQL.AppendLine("  ) ")

            bultSQL.AppendLine("ORDER BY ")
            ' Only REGISTER_ID orders the output, so rows sharing a REGISTER_ID come back in no
            ' fixed order.
            bultSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on both success and failure, pairing with the start trace.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Search_WorkGroupInfo：終了", Nothing)
        End Try

        Return strRtn

    End Function


    '「ワークテーブル
    ''' <summary>
    ''' ワークテーブル検索SQL生成後、返還値：Select文 
    ''' </summary>
    ''' <param name="bDisp">チェック実施時のメッセージ表示有無フラグ</param>
    ''' <returns>検索結果データテーブル</returns>
    ''' <remarks></remarks>
    Private Function Search_WorkJyuTanni(Optional ByVal bDisp As Boolean = False) As String

        ' Uses the same joins and filters as Search_WorkGroupInfo, but the last join is to
        ' W_JKSDAITYO_UNITS, so the two queries must be changed together. No condition is placed
        ' on TARGET_YEAR, so unit rows of every year stored for a qualifying certification are
        ' returned.
        Dim strRtn As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Search_WorkJyuTanni：開始", Nothing)

            Dim bultSQL As New StringBuilder

            bultSQL.AppendLine("select ")

            ' All unit columns are returned, including the 36 monthly amounts, followed by the
            ' base row's ROWID as ROW_ID.
            bultSQL.AppendLine("  W_JKSDAITYO_UNITS.* ")

            bultSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")


            bultSQL.AppendLine("from ")
            bultSQL.AppendLine("  ( ")
            bultSQL.AppendLine("    ( ")
            bultSQL.AppendLine("      ( ")
            bultSQL.AppendLine("        W_JKSDAITYO_BASE ")
            bultSQL.AppendLine("          INNER JOIN ")
            bultSQL.AppendLine("            W_SHINSEIINFO AS W_SHINSEIINFO_1 ")
            bultSQL.AppendLine("          ON ")
            bultSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO_1.CERTIFICATION_ID ")
            bultSQL.AppendLine("      ) ")
            bultSQL.AppendLine("        INNER JOIN ")
            bultSQL.AppendLine("          W_SHINSEIINFO AS W_SHINSEIINFO_2 ")
            bultSQL.AppendLine("        ON ")
            bultSQL.AppendLine("          W_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO_2.CERTIFICATION_ID ")
            bultSQL.AppendLine("    ) ")
            bultSQL.AppendLine("      INNER JOIN ")
            bultSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            bultSQL.AppendLine("      ON ")
            bultSQL.AppendLine("        (W_SHINSEIINFO_2.CERTIFICATION_ID  = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            bultSQL.AppendLine("        AND (W_SHINSEIINFO_2.SERIAL_NUMBER = W_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            bultSQL.AppendLine("  ) ")
            bultSQL.AppendLine("      INNER JOIN W_JKSDAITYO_UNITS ")
            bultSQL.AppendLine("          ON ")
            ' Units are joined on CERTIFICATION_ID alone, so each group's unit rows appear once
            ' per matching application and income combination, as with the group query.
            bultSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_UNITS.CERTIFICATION_ID ")
            bultSQL.AppendLine(" ")

            bultSQL.AppendLine("WHERE ")
            bultSQL.AppendLine("  ( ")
            bultSQL.AppendLine("    ((W_SHINSEIINFO_1.STATUS)='1')")                                                   'STATUSが「有効」
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_1.APPLY_KUBUN)='01')")                                         '申請種別区分
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_2.STATUS)='1')")                                                   'STATUSが「有効」
            bultSQL.AppendLine("    AND ((W_SHINSEIINFO_2.APPLY_KUBUN)='04')")                                         '申請種別区分
            bultSQL.AppendLine("    AND ((W_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")                                        '単位制フラグ"
            ' The year window is rebuilt from clsDefine._intShoriNendo each time the SQL is built,
            ' so it follows whatever year is current then.
            bultSQL.AppendLine("    AND ((W_JKSDAITYO_BASE.START_DT) BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ) ")             '申請受給期間
            bultSQL.AppendLine("  ) ")

            bultSQL.AppendLine("ORDER BY ")
            bultSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Search_WorkJyuTanni：終了", Nothing)
        End Try

        Return strRtn

    End Function

#End Region

#Region "データ更新"
#End Region

#Region "それ以外"

    ''' <summary>
    ''' データチェック：DB重複チェック
    ''' </summary>
    ''' <returns>チェック結果</returns>
    ''' <remarks></remarks>
    Private Function DuplicateDBCheck() As Boolean

        ' Returns True when at least one row of the form's base table was found among the
        ' certification IDs already stored for the current school. Those rows are also changed in
        ' place.
        Dim blnRtn As Boolean = False
        Dim strSQL As String
        Dim dtrWork() As DataRow
        Dim dtData As DataTable
        ' The table is created up front so Fill can load the query result into it.
        dtData = New DataTable
        Try
            Using dbComp As New clsDBCommon

                Try
                    'DBオープン
                    dbComp.Open(strSchoolFile)

                    'データ取得
                    strSQL = Create_DiplicateDBSearch()
                    ' Only IDs are fetched; the matching against form rows happens in memory after
                    ' the connection is closed.
                    dbComp.Fill(strSQL, dtData)

                Catch ex As Exception
                    dbComp.Close()
                    Throw ex
                Finally
                    'DBクローズ
                    dbComp.Close()
                End Try

            End Using

            ' Walks the in-memory rows from dstData. A row whose CERTIFICATION_ID appears in the
            ' fetched set gets STATUS 2. Rows with no match keep whatever STATUS they already had,
            ' so the method never clears an earlier mark.
            For Each row As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                'DataTableから一致するデータを抽出
                dtrWork = dtData.Select("CERTIFICATION_ID" & "='" & row("CERTIFICATION_ID").ToString & "'")
                If dtrWork.Count <> 0 Then
                    'ステータスを設定
                    row("STATUS") = 2
                    blnRtn = True
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try
        Return blnRtn

    End Function

    ''' <summary>
    ''' ワークテーブル：DB重複チェック用検索SQL生成
    ''' </summary>
    ''' <returns>SELECT文</returns>
    ''' <remarks></remarks>
    Private Function Create_DiplicateDBSearch() As String

        ' Lists the CERTIFICATION_IDs in T_JKSDAITYO_BASE for the current school kind, school ID
        ' and course taken from clsDefine. There is no year, status or delete-flag condition, so
        ' an ID stored under any year counts as existing.
        Dim strRtn As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Create_DiplicateDBSearch：開始", Nothing)

            Dim bultSQL As New StringBuilder

            bultSQL.AppendLine("SELECT T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            bultSQL.AppendLine("FROM T_JKSDAITYO_BASE ")
            ' The school values are embedded as quoted text as they are, without passing through
            ' RpKg.
            bultSQL.AppendLine("WHERE SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            bultSQL.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            bultSQL.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")

            strRtn = bultSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]Create_DiplicateDBSearch：終了", Nothing)
        End Try

        Return strRtn

    End Function

    ''' <summary>
    ''' [OpenCSV(復元用)]ボタン押下時処理：OpenFileDialogで選出されたパスが第8次の単位制情報を
    ''' 出力するcsvファイルを出力する。
    ''' </summary>
    ''' <param name="sender">ボタンオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnRecoverCsvOut_Click(sender As Object, e As System.EventArgs) Handles btnRecoverCsvOut.Click
        ' On OK only, writes CSV output through CsvOutTempUnitStudent. Any exception is reported
        ' through clsCommon.subException instead of leaving the event handler.
        Dim RtnCsvOutStudent As Integer = 0

        Try
            'キャンセル処理
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_024", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'データがあるならCSV出力処理
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then

                    'CSV出力処理
                    Call CsvOutTempUnitStudent()

                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' SQL生成：事業種別「高」＆処理区分(「申請」)での状態管理情報取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_Search_StateManage_InKoufuShinsei() As String
        ' Returns a SELECT of every column from the table named by T_STATE_MANAGE. It keeps rows
        ' for the current prefecture, school kind, school ID, course and processing year with
        ' STATUS '1' and one of three SYORI_KBN codes.
        Dim strRtn As String

        Try
            '==============================
            'SELECT文作成
            '==============================
            Dim bultSQL As New StringBuilder

            bultSQL.AppendLine("SELECT ")
            bultSQL.AppendLine("  * ")
            bultSQL.AppendLine("FROM ")
            ' The table name comes from the T_STATE_MANAGE constant rather than a literal.
            bultSQL.AppendLine("  " & T_STATE_MANAGE & " ")
            bultSQL.AppendLine("WHERE ")
            ' The prefecture and school-kind codes pass through RpKg; the school ID and course
            ' below are embedded as they are.
            bultSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            bultSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            bultSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            bultSQL.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            ' The integer processing year is turned into a string and quoted, so TARGET_YEAR is
            ' compared as text with the year's decimal digits.
            bultSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            bultSQL.AppendLine("  AND STATUS      = '1' ")
            ' A row matches if its SYORI_KBN equals any one of the three listed codes.
            bultSQL.AppendLine("  AND SYORI_KBN   IN ('08', ")
            bultSQL.AppendLine("                      '09', ")
            bultSQL.AppendLine("                      '10' ")
            bultSQL.AppendLine("                     ) ")

            '最終出力
            strRtn = bultSQL.ToString

        Catch ex As Exception
            ' Rethrows so the caller sees any failure while building the SQL.
            Throw ex
        End Try

        Return strRtn

    End Function
#End Region

End Class
