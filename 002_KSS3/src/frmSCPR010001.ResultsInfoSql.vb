' Builds the SQL text used when a results report file is imported, and clears the W_ work tables
' for the school currently being processed. Every builder takes its scope from shared clsDefine
' fields: prefecture code, school type, school code, course, processing year and user ID. It
' splices these into literal SQL strings and returns the text without running it. WorkDataDelete
' is the one method here that executes anything. It reads the work-data keys first, then issues
' the per-key deletes through the clsDBCommon it is given. Each builder's Try/Catch only rethrows,
' so any failure reaches the caller.
Imports System.Text
Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

#Region "実績報告ファイル取込用SQL文生成"

    ''' <summary>
    ''' Builds a DELETE for the T_KAKUTEIRECORD rows of one certification ID and serial number
    ''' within the current school, course and year. iSerial is an Integer, so it is rendered as bare
    ''' digits: 3 gives "SERIAL_NUMBER = 3".
    ''' </summary>
    Private Function CreateSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String

        Try
            Dim _sbSQL As New StringBuilder

            ' AppendLine ends each fragment with a newline, so keywords and values stay separated
            ' even where a fragment has no trailing space.
            _sbSQL.AppendLine("DELETE FROM ")
            _sbSQL.AppendLine("  T_KAKUTEIRECORD")
            _sbSQL.AppendLine("WHERE ")
            _sbSQL.AppendLine("  ( ")
            ' The certification ID is the only value in this statement passed through
            ' clsDBCommon.RpKg before being quoted; the clsDefine values are quoted as they are.
            _sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            _sbSQL.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ") ")

            _sbSQL.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")

            _sbSQL.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")

            _sbSQL.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")

            ' TARGET_YEAR is compared as quoted text, so the processing-year Integer is turned
            ' into its digit string first; a value of 25 becomes '25'.
            _sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "') ")

            _sbSQL.AppendLine(" ) ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            ' Nothing is handled here; the caught exception is thrown again to the caller.
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 対象の交付情報をselectするSQL文を生成する
    ''' </summary>
    ''' <param name="p_intApplyTimes"></param>
    ''' <returns>生成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        ' Selects every T_KOUFUINFO row of the current scope whose STATUS is the text '1' and
        ' whose APPLY_TIMES equals the argument. APPLY_TIMES is left unquoted, so passing 2 yields
        ' "APPLY_TIMES =  2" while the other keys are quoted strings.
        Try

            Dim _sbSQL As New StringBuilder()

            _sbSQL.AppendLine(" SELECT * ")
            _sbSQL.AppendLine(" FROM ")
            _sbSQL.AppendLine("  T_KOUFUINFO")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        Finally
        End Try

    End Function

    ''' <summary>
    ''' 実績状況文を取得するSQL文を生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJissekiInfo() As String

        ' Selects every T_JISSEIKIINFO row of the current scope. It has no status or apply-times
        ' filter, and its key filter is the same as the one in CreateSQL_DeleteJissekiInfo, so
        ' both statements match the same rows.
        Try
            Dim _sbSQL As New StringBuilder()

            _sbSQL.AppendLine("SELECT ")
            _sbSQL.AppendLine("  T_JISSEIKIINFO.* ")
            _sbSQL.AppendLine("FROM ")
            _sbSQL.AppendLine("  T_JISSEIKIINFO")
            _sbSQL.AppendLine("WHERE ")
            _sbSQL.AppendLine("( ")
            _sbSQL.AppendLine("  (T_JISSEIKIINFO.TDFK_ID = '" + clsDefine._strTDFKCode + "') ")

            _sbSQL.AppendLine("  AND (T_JISSEIKIINFO.SCHOOL_SYU = '" + clsDefine._strSchoolShu + "')")

            _sbSQL.AppendLine("  AND (T_JISSEIKIINFO.SCHOOL_ID = '" + clsDefine._strSchoolCode + "')")

            _sbSQL.AppendLine("  AND (T_JISSEIKIINFO.COURSE = '" + clsDefine._strSchoolCource + "')")

            ' The year is joined with & rather than +. In VB, + between a String and an Integer
            ' attempts numeric conversion of the string, whereas & always concatenates text.
            _sbSQL.AppendLine("  AND (T_JISSEIKIINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            _sbSQL.AppendLine(") ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 実績状況情報を登録するSQL文を生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJissekiInfo(ByVal drData As DataRow) As String

        ' Builds one INSERT into T_JISSEIKIINFO. Scope keys and user ID come from clsDefine, and
        ' DELETE_FLG 0 and STATUS '0' are fixed. Only STUDENT_CNT and JISSEIKI_AMOUNT are taken
        ' from drData. The column list and the VALUES list are matched by position, so adding or
        ' moving a column means changing both lists in the same place.
        Try

            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine("INSERT INTO ")
            _sbSQL.AppendLine("  T_JISSEIKIINFO")
            _sbSQL.AppendLine("(")
            _sbSQL.AppendLine("   TDFK_ID ")
            _sbSQL.AppendLine(" , SCHOOL_SYU ")
            _sbSQL.AppendLine(" , SCHOOL_ID ")
            _sbSQL.AppendLine(" , COURSE ")
            _sbSQL.AppendLine(" , TARGET_YEAR ")
            _sbSQL.AppendLine(" , CREATE_DATE ")
            _sbSQL.AppendLine(" , CREATE_USER_ID ")
            _sbSQL.AppendLine(" , UPDATE_DATE ")
            _sbSQL.AppendLine(" , UPDATE_USER_ID ")
            _sbSQL.AppendLine(" , DELETE_FLG ")
            _sbSQL.AppendLine(" , STATUS ")
            _sbSQL.AppendLine(" , STUDENT_CNT ")
            _sbSQL.AppendLine(" , JISSEIKI_AMOUNT ")

            _sbSQL.AppendLine(" ) ")
            _sbSQL.AppendLine("VALUES ")
            _sbSQL.AppendLine(" ( ")
            _sbSQL.AppendLine("   '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolShu + "' ")

            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolCode + "' ")

            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolCource + "' ")

            _sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            ' SQLite's datetime('now','localtime') is evaluated when the statement runs, so
            ' CREATE_DATE and UPDATE_DATE receive the database's local time rather than a value
            ' computed in .NET.
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            _sbSQL.AppendLine(" , '" + clsDefine._strUserID + "' ")
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            _sbSQL.AppendLine(" , '" + clsDefine._strUserID + "' ")
            '削除フラグは常に0でインポート
            _sbSQL.AppendLine(" , 0")
            ' STATUS is written as the quoted text '0', while DELETE_FLG just above is written as
            ' the number 0.
            _sbSQL.AppendLine(" , '0' ")
            ' The result of clsCommon.funcCnvToDBData is appended without quotes and placed into
            ' the statement as-is. drData must contain STUDENT_CNT and JISSEIKI_AMOUNT columns, or
            ' the DataRow indexer throws ArgumentException.
            _sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("STUDENT_CNT")))
            _sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("JISSEIKI_AMOUNT")))


            _sbSQL.AppendLine(" ) ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 実績状況情報テーブルを削除するSQL生成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteJissekiInfo() As String

        ' Deletes every T_JISSEIKIINFO row of the current scope. A row inserted by
        ' CreateSQL_InsertJissekiInfo with the same clsDefine values matches this filter.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine("DELETE FROM ")
            _sbSQL.AppendLine("  T_JISSEIKIINFO")
            _sbSQL.AppendLine("WHERE ")
            _sbSQL.AppendLine("     TDFK_ID = '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine("     AND SCHOOL_SYU = '" + clsDefine._strSchoolShu + "' ")
            _sbSQL.AppendLine("     AND SCHOOL_ID = '" + clsDefine._strSchoolCode + "' ")
            _sbSQL.AppendLine("     AND COURSE = '" + clsDefine._strSchoolCource + "' ")
            _sbSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 対象の交付回の年度給与情報をselectするSQL文を生成する
    ''' </summary>
    ''' <returns>生成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKanendoSikyuInfo() As String

        ' Selects T_KANENDO_SIKYU_INFO rows of the current scope with APPLY_TIMES 0. That is the
        ' value CreateSQL_InsertKanendoSikyuInfo writes and the value
        ' CreateSQL_DeleteKanendoSikyuInfo removes.
        Try

            Dim _sbSQL As New StringBuilder()
            _sbSQL.AppendLine(" SELECT ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO.* ")
            _sbSQL.AppendLine(" FROM ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID        = '" & clsDefine._strTDFKCode & "'")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU     = '" & clsDefine._strSchoolShu & "'")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID      = '" & clsDefine._strSchoolCode & "'")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE         = '" & clsDefine._strSchoolCource & "'")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR    = '" & clsDefine._intShoriNendo & "'")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES    = 0")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 対象の交付情報をselectするSQL文を生成する
    ''' </summary>
    ''' <param name="p_intApplyTimes"></param>
    ''' <returns>生成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKanendoSikyuInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        ' Joins T_KANENDO_SIKYU_INFO to T_KOUFUINFO on all six key columns and then filters on the
        ' T_KOUFUINFO side. A row is returned only when a matching T_KOUFUINFO row exists with
        ' STATUS '1' and the given APPLY_TIMES. For example, rows written with APPLY_TIMES 0 are
        ' found with p_intApplyTimes 0 only if a T_KOUFUINFO row with APPLY_TIMES 0 and STATUS '1'
        ' also exists.
        Try

            Dim _sbSQL As New StringBuilder()

            _sbSQL.AppendLine(" SELECT ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO.* ")
            _sbSQL.AppendLine(" FROM ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine(" INNER JOIN ")
            _sbSQL.AppendLine("     T_KOUFUINFO")
            _sbSQL.AppendLine(" ON ")
            _sbSQL.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID        = T_KOUFUINFO.TDFK_ID ")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU     = T_KOUFUINFO.SCHOOL_SYU ")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID      = T_KOUFUINFO.SCHOOL_ID ")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE         = T_KOUFUINFO.COURSE ")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR    = T_KOUFUINFO.TARGET_YEAR ")
            _sbSQL.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES    = T_KOUFUINFO.APPLY_TIMES ")
            _sbSQL.AppendLine(" ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            _sbSQL.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 年度給与情報を登録するSQL文を生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow) As String

        ' Builds one INSERT into T_KANENDO_SIKYU_INFO with APPLY_TIMES fixed at 0. The two amounts
        ' come unquoted from clsCommon.funcCnvToDBData, and BIKOU is quoted after
        ' clsDBCommon.RpKg. As with the results insert, the column and value lists must stay in
        ' the same order.
        Try

            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine("INSERT INTO ")
            _sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine("(")
            _sbSQL.AppendLine("   TDFK_ID ")
            _sbSQL.AppendLine(" , SCHOOL_SYU ")
            _sbSQL.AppendLine(" , SCHOOL_ID ")
            _sbSQL.AppendLine(" , COURSE ")
            _sbSQL.AppendLine(" , TARGET_YEAR ")
            _sbSQL.AppendLine(" , APPLY_TIMES ")
            _sbSQL.AppendLine(" , CREATE_DATE ")
            _sbSQL.AppendLine(" , CREATE_USER_ID ")
            _sbSQL.AppendLine(" , UPDATE_DATE ")
            _sbSQL.AppendLine(" , UPDATE_USER_ID ")
            _sbSQL.AppendLine(" , DELETE_FLG ")
            _sbSQL.AppendLine(" , APPLY_KINGAKU ")
            _sbSQL.AppendLine(" , DECIDE_KINGAKU ")
            _sbSQL.AppendLine(" , BIKOU ")

            _sbSQL.AppendLine(" ) ")
            _sbSQL.AppendLine("VALUES ")
            _sbSQL.AppendLine(" ( ")
            _sbSQL.AppendLine("   '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolShu + "' ")

            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolCode + "' ")

            _sbSQL.AppendLine(" , '" + clsDefine._strSchoolCource + "' ")

            _sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            ' APPLY_TIMES is the literal 0, which keeps inserted rows inside what
            ' CreateSQL_SelectKanendoSikyuInfo reads and CreateSQL_DeleteKanendoSikyuInfo deletes.
            _sbSQL.AppendLine(" , 0")
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            _sbSQL.AppendLine(" , '" + clsDefine._strUserID + "' ")
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            _sbSQL.AppendLine(" , '" + clsDefine._strUserID + "' ")
            '削除フラグは常に0でインポート
            _sbSQL.AppendLine(" , 0")
            _sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            _sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            ' BIKOU is converted with ToString and passed through RpKg. Unlike the amount columns
            ' it is wrapped in quotes, so it is stored as text.
            _sbSQL.AppendLine(" , '" + clsDBCommon.RpKg(drData("BIKOU").ToString()) + "' ")

            _sbSQL.AppendLine(" ) ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function
    ''' <summary>
    ''' 年度給与情報テーブルを削除するSQL生成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKanendoSikyuInfo() As String

        ' Deletes only the current scope's rows with APPLY_TIMES 0; rows of the same scope with
        ' any other APPLY_TIMES remain.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine("DELETE FROM ")
            _sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine("WHERE ")
            _sbSQL.AppendLine("     TDFK_ID = '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine("     AND SCHOOL_SYU = '" + clsDefine._strSchoolShu + "' ")
            _sbSQL.AppendLine("     AND SCHOOL_ID = '" + clsDefine._strSchoolCode + "' ")
            _sbSQL.AppendLine("     AND COURSE = '" + clsDefine._strSchoolCource + "' ")
            _sbSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            _sbSQL.AppendLine("     AND APPLY_TIMES = 0")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

#End Region


#Region "処理用データ削除"
    ''' <summary>
    ''' Clears the work data of every key row returned by CreateSQL_SearchWorkDataKey, using the
    ''' connection object supplied by the caller. It returns True once the loop completes. On any
    ''' error the exception propagates instead, so this method never returns False. If the key query
    ''' yields no rows, nothing is deleted at all, including the W_JISSEIKIINFO and
    ''' W_KANENDO_SIKYU_INFO work rows.
    ''' </summary>
    Private Function WorkDataDelete(ByRef pDbAcr As clsDBCommon) As Boolean

        ' Stays False only until the loop has run to the end.
        Dim _rtn As Boolean = False
        'W_SHINSEIINFO_JISSEKI.ACRからSELECTしたデータを抽出
        Dim DtSC_Shinsei As New DataTable
        ' The start trace below is paired with the end trace in Finally, so both are written
        ' whether the deletes succeed or throw.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataDelete：開始", Nothing)

            'W_～.ACRの削除（対象生徒のみ）
            'W_SHINSEIINFO_JISSEKI.ACR → W_SHINSEIINFO.ACR
            'W_SHINSEIINFO_JISSEKI.ACR → W_STATE_MANAGE.ACR
            'W_SHINSEIINFO_JISSEKI.ACR → W_KOJINKOUFUINFO.ACR
            'W_SHINSEIINFO_JISSEKI.ACR → W_KAKUTEIRECORD.ACR
            'ADD 2013/06/24 意見11：事前実績の処理用データを削除する　START　-------------------------------------------------
            'DBから該当データを削除するSQL実行
            pDbAcr.Fill(CreateSQL_SearchWorkDataKey(), DtSC_Shinsei)
            '該当データの数だけ削除
            For Each drData As DataRow In DtSC_Shinsei.Rows
                'W_STATE_MANAGE用SQL生成用関数実行　SQL文生成
                'DBから該当データを削除するSQL実行
                pDbAcr.Execute(CreateSQL_DeleteWorkStateManage(CType(drData("SCHOOL_SERIAL_NUMBER"), Integer)))
                'W_SHINSEIINFO,W_KOJINKOUFUINFO用SQL生成用関数実行　SQL文生成

                'DBから該当データを削除するSQL実行
                'パラメータ　本来は住民ID　今は証明書ID（引き当て用）
                Dim DtWKJKI As New DataTable
                ' Fill loads all keys into DtSC_Shinsei before any delete runs, so deleting the
                ' joined work rows inside the loop does not change the rows being iterated. For
                ' each key, W_SHINSEIINFO is read before it is deleted at the next step. Its
                ' CERTIFICATION_ID and SERIAL_NUMBER values are the keys for the W_KOJINKOUFUINFO
                ' deletes, so swapping the order would find no rows and leave those records
                ' behind.
                pDbAcr.Fill(CreateSQL_SelectWorkShinseiInfo(CType(drData("SCHOOL_SERIAL_NUMBER"), Integer)), DtWKJKI)
                ' A school serial number with no W_SHINSEIINFO rows skips this inner loop, and no
                ' W_KOJINKOUFUINFO delete is issued for it.
                For Each shinseiRow As DataRow In DtWKJKI.Rows
                    ' The W_KOJINKOUFUINFO delete uses the certification ID, the key row's
                    ' TARGET_YEAR converted by CStr, and the W_SHINSEIINFO SERIAL_NUMBER, which is
                    ' passed as the apply-times argument. CType to String throws
                    ' InvalidCastException if CERTIFICATION_ID is DBNull.
                    pDbAcr.Execute(CreateSQL_DeleteWorkKojinKoufuInfo(CType(shinseiRow("CERTIFICATION_ID"), String), CStr(drData("TARGET_YEAR")), CType(shinseiRow("SERIAL_NUMBER"), Integer)))
                Next
                ' After this delete by school serial number, the W_KAKUTEIRECORD, W_JISSEIKIINFO
                ' and W_KANENDO_SIKYU_INFO deletes follow. They take no per-key argument, so each
                ' key row reissues identical SQL, and only the first pass removes anything.
                pDbAcr.Execute(CreateSQL_DeleteWorkShinseiInfo(CType(drData("SCHOOL_SERIAL_NUMBER"), Integer)))
                'W_KAKUTEIRECORD用SQL生成用関数実行　SQL文生成
                'DBから該当データを削除するSQL実行
                pDbAcr.Execute(CreateSQL_DeleteWorkKakuteiRecord())

                'ADD 2013/06/19 意見15：実績情報、年度、他計上情報の処理用データを削除する　START　-------------------------------------------------
                '実績情報の処理用データを削除するSQL実行
                pDbAcr.Execute(CreateSQL_DeleteWorkJissekiInfo)

                '年度給与計上情報の処理用データを削除するSQL実行
                pDbAcr.Execute(CreateSQL_DeleteWorkKanendoSikyuInfo)
                'ADD 2013/06/19 意見15：実績情報、年度、他計上情報の処理用データを削除する　END  --------------------------------------------------

            Next
            'ADD 2013/06/24 意見11：事前実績の処理用データを削除する　END   ---------------------------------------------------

            _rtn = True
            ' Reached only when every key has been processed without an exception.
            Return _rtn
        Catch oExcept As Exception
            ' Rethrown unchanged; the Finally block still writes the end trace.
            Throw oExcept
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataDelete：終了", Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Returns a query with one column, SRL_MAX: the larger of the highest SCHOOL_SERIAL_NUMBER in
    ''' W_SHINSEIINFO and the highest SERIAL_NUMBER in W_STATE_MANAGE. Neither subquery has a WHERE,
    ''' so every school's rows count.
    ''' </summary>
    Private Function CreateSQL_SelectWorkStateManage_GetMaxSerialNo() As String

        'メニューに一時保存データが残っていると困るので最大値の計算方法を修正
        '最大値としてはW_SHINSEIINFOのシリアルと、W_STATE_MANAGEのシリアルで
        '大きい方を採用する

        Try
            Dim _sbSQL As New System.Text.StringBuilder
            _sbSQL.AppendLine(" SELECT ")
            ' The outer max picks between the two subquery results. In SQLite any text sorts above
            ' any number, so a padded serial such as '000042' from one table beats the integer 0
            ' that ifnull yields when the other table is empty.
            _sbSQL.AppendLine("     max( SRL_MAX ) as SRL_MAX ")
            _sbSQL.AppendLine(" FROM ")
            _sbSQL.AppendLine(" ( ")
            ' Each serial is prefixed with '000000' and its last six characters are kept, so the
            ' text maximum follows numeric order: 42 becomes '000042' and 123 becomes '000123',
            ' and '000123' wins. A serial longer than six digits is cut to its last six, so
            ' 1234567 becomes '234567'.
            _sbSQL.AppendLine("     SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            _sbSQL.AppendLine("     FROM   W_SHINSEIINFO ")

            _sbSQL.AppendLine("     UNION ALL ")

            ' Same padding as above, so values from both tables compare as equal-length text.
            _sbSQL.AppendLine("     SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            _sbSQL.AppendLine("     FROM   W_STATE_MANAGE ")
            _sbSQL.AppendLine(" ) ")

            Return _sbSQL.ToString
        Catch exThrow As Exception
            Throw exThrow
        End Try

    End Function


    ''' <summary>
    ''' W_SHINSEIINFO用MAX取得SQL生成
    ''' </summary>
    ''' <param name="dCertificationID">証明書ID</param>
    ''' <returns>該当証明書IDの最大シリアルを取得するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_GetWorkShinseiInfoMax(ByVal dCertificationID As String) As String
        ' Returns the largest SERIAL_NUMBER in W_SHINSEIINFO for one certification ID, or 0 when
        ' that ID has no rows. The ID passes through clsDBCommon.RpKg before being quoted.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            _sbSQL.AppendLine(" FROM   W_SHINSEIINFO  ")
            _sbSQL.AppendLine(" WHERE  CERTIFICATION_ID = '" + clsDBCommon.RpKg(dCertificationID) + "' ")

            Return _sbSQL.ToString
        Catch exThrow As Exception
            Throw exThrow
        End Try

    End Function

    ''' <summary>
    ''' W_KAKUTEIRECORD用MAX取得SQL生成
    ''' </summary>
    ''' <returns>SEQと交付回の最大値を取得するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_GetWorkKakuteiRecordMax() As String
        ' Returns one row holding two independent maxima over the whole of W_KAKUTEIRECORD, with
        ' no WHERE clause. SEQ_MAX and APPLY_TIMES_MAX may therefore come from different rows, and
        ' both are 0 when the table is empty.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" SELECT ")
            _sbSQL.AppendLine("     ifnull(  max( SEQ ) , 0 ) as SEQ_MAX ")
            _sbSQL.AppendLine("   , ifnull(  max( APPLY_TIMES ) , 0 ) as APPLY_TIMES_MAX ")
            _sbSQL.AppendLine(" FROM   W_KAKUTEIRECORD  ")

            Return _sbSQL.ToString
        Catch exThrow As Exception
            Throw exThrow
        End Try

    End Function

#End Region

#Region "SQL文字列作成"

    ''' <summary>
    ''' Returns the distinct work-data keys of the current scope for W_STATE_MANAGE rows with
    ''' SYORI_KBN '10'. Because the joins are inner joins, a key appears only when W_KAKUTEIRECORD,
    ''' W_SHINSEIINFO and W_STATE_MANAGE all have matching rows. APPLY_TIMES and KI are part of the
    ''' DISTINCT, so one school serial with two apply times yields two key rows, and WorkDataDelete
    ''' repeats its deletes for that serial.
    ''' </summary>
    Private Function CreateSQL_SearchWorkDataKey() As String

        Try

            Dim _sbSQL As New StringBuilder()

            _sbSQL.AppendLine(" SELECT DISTINCT ")
            _sbSQL.AppendLine("     W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            _sbSQL.AppendLine("    ,W_KAKUTEIRECORD.TARGET_YEAR ")
            _sbSQL.AppendLine("    ,W_KAKUTEIRECORD.APPLY_TIMES ")
            _sbSQL.AppendLine("    ,W_KAKUTEIRECORD.KI ")
            _sbSQL.AppendLine(" FROM ")
            _sbSQL.AppendLine("     W_KAKUTEIRECORD ")

            _sbSQL.AppendLine(" INNER JOIN ")
            _sbSQL.AppendLine("     W_SHINSEIINFO ")
            _sbSQL.AppendLine(" ON ")
            ' W_KAKUTEIRECORD is tied to W_SHINSEIINFO by both certification ID and serial number;
            ' a W_SHINSEIINFO row with no such W_KAKUTEIRECORD row produces no key.
            _sbSQL.AppendLine("     W_SHINSEIINFO.CERTIFICATION_ID  = W_KAKUTEIRECORD.CERTIFICATION_ID ")
            _sbSQL.AppendLine(" AND W_SHINSEIINFO.SERIAL_NUMBER     = W_KAKUTEIRECORD.SERIAL_NUMBER ")

            _sbSQL.AppendLine(" INNER JOIN ")
            _sbSQL.AppendLine("     W_STATE_MANAGE ")
            _sbSQL.AppendLine(" ON ")
            ' W_STATE_MANAGE is matched through the school serial number, not through
            ' W_SHINSEIINFO.SERIAL_NUMBER.
            _sbSQL.AppendLine("     W_STATE_MANAGE.SERIAL_NUMBER    = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")

            _sbSQL.AppendLine(" WHERE")
            _sbSQL.AppendLine("     W_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "' ")
            _sbSQL.AppendLine(" AND W_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "' ")
            _sbSQL.AppendLine(" AND W_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "' ")
            _sbSQL.AppendLine(" AND W_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "' ")
            _sbSQL.AppendLine(" AND W_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "' ")
            _sbSQL.AppendLine(" AND W_STATE_MANAGE.SYORI_KBN    = '10' ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_STATE_MANAGE用DELETE文生成
    ''' </summary>
    ''' <returns>該当番号のW_STATE_MANAGEレコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkStateManage(ByVal pIntSerialNo As Integer) As String
        ' Deletes one W_STATE_MANAGE row set by scope and serial number. Here the prefecture code
        ' and school type pass through clsDBCommon.RpKg, but the school code and course are quoted
        ' as they are.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM")
            _sbSQL.AppendLine("     W_STATE_MANAGE ")
            _sbSQL.AppendLine(" WHERE")
            _sbSQL.AppendLine("     TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            _sbSQL.AppendLine(" AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            _sbSQL.AppendLine(" AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            _sbSQL.AppendLine(" AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            _sbSQL.AppendLine(" AND TARGET_YEAR     = '" + clsDefine._intShoriNendo.ToString() + "' ")
            _sbSQL.AppendLine(" AND SERIAL_NUMBER   = " & pIntSerialNo)

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_SHINSEIINFO用SELECT文生成
    ''' </summary>
    ''' <returns>該当番号のW_SHINSEIINFOレコードを選択するSQL文</returns>

    Private Function CreateSQL_SelectWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String
        ' SCHOOL_SERIAL_NUMBER is compared with the Integer written inside quotes, so 5 becomes
        ' '5'. CreateSQL_DeleteWorkShinseiInfo uses the same form, so the select and the delete
        ' match the same rows.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" SELECT * FROM ")
            _sbSQL.AppendLine("     W_SHINSEIINFO ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_SHINSEIINFO用DELETE文生成
    ''' </summary>
    ''' <returns>該当番号のW_SHINSEIINFOレコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String
        ' Removes every W_SHINSEIINFO row with this school serial number, regardless of
        ' certification ID or year.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM ")
            _sbSQL.AppendLine("     W_SHINSEIINFO ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_KAKUTEIRECORD用DELETE文生成
    ''' </summary>
    ''' <returns>該当番号のW_KAKUTEIRECORDレコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkKakuteiRecord() As String
        ' Filters on school type, school code, course, year and APPLY_KUBUN '10', but not on
        ' prefecture or certification ID. One execution clears all such W_KAKUTEIRECORD rows of
        ' the school, whichever key row triggered it.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM ")
            _sbSQL.AppendLine("     W_KAKUTEIRECORD")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            _sbSQL.AppendLine(" AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            _sbSQL.AppendLine(" AND COURSE      = '" & clsDefine._strSchoolCource & "'")
            _sbSQL.AppendLine(" AND APPLY_KUBUN = '10'")
            _sbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_KOJINKOUFUINFO用DELETE文生成
    ''' </summary>
    ''' <param name="pStrCertificationId">証明書ID</param>
    ''' <param name="pStrTargetYear">年度</param>
    ''' <param name="pIntApplyTimes">交付回</param>
    ''' <returns>該当番号のW_KOJINKOUFUINFOレコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkKojinKoufuInfo(ByVal pStrCertificationId As String, _
                                                        ByVal pStrTargetYear As String, _
                                                        ByVal pIntApplyTimes As Integer) As String
        ' Certification ID and year are quoted after clsDBCommon.RpKg. The apply-times Integer is
        ' left unquoted, so 1 gives "APPLY_TIMES = 1".
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM ")
            _sbSQL.AppendLine("     W_KOJINKOUFUINFO ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     CERTIFICATION_ID    = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            _sbSQL.AppendLine(" AND TARGET_YEAR         = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            _sbSQL.AppendLine(" AND APPLY_TIMES         = " & pIntApplyTimes & " ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    'ADD 2013/06/19 意見15：実績情報、年度、他計上情報の処理用データを削除する　START　-------------------------------------------------
    ''' <summary>
    ''' W_JISSEIKIINFO用DELETE文生成
    ''' </summary>
    ''' <returns>該当番号のW_JISSEIKIINFOレコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkJissekiInfo() As String
        ' Deletes every W_JISSEIKIINFO row of the current scope; there is no apply-times
        ' condition, unlike the W_KANENDO_SIKYU_INFO delete below.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM ")
            _sbSQL.AppendLine("     W_JISSEIKIINFO ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     TDFK_ID     = '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine(" AND SCHOOL_SYU  = '" + clsDefine._strSchoolShu + "' ")
            _sbSQL.AppendLine(" AND SCHOOL_ID   = '" + clsDefine._strSchoolCode + "' ")
            _sbSQL.AppendLine(" AND COURSE      = '" + clsDefine._strSchoolCource + "' ")
            _sbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' W_KANENDO_SIKYU_INFO用DELETE文生成
    ''' </summary>
    ''' <returns>該当レコードを削除するSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteWorkKanendoSikyuInfo() As String

        ' Deletes only the current scope's W_KANENDO_SIKYU_INFO rows with APPLY_TIMES 0, the same
        ' restriction used for T_KANENDO_SIKYU_INFO.
        Try
            Dim _sbSQL As New StringBuilder

            _sbSQL.AppendLine(" DELETE FROM ")
            _sbSQL.AppendLine("     W_KANENDO_SIKYU_INFO ")
            _sbSQL.AppendLine(" WHERE ")
            _sbSQL.AppendLine("     TDFK_ID     = '" + clsDefine._strTDFKCode + "' ")
            _sbSQL.AppendLine(" AND SCHOOL_SYU  = '" + clsDefine._strSchoolShu + "' ")
            _sbSQL.AppendLine(" AND SCHOOL_ID   = '" + clsDefine._strSchoolCode + "' ")
            _sbSQL.AppendLine(" AND COURSE      = '" + clsDefine._strSchoolCource + "' ")
            _sbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            _sbSQL.AppendLine(" AND APPLY_TIMES = 0")

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

#End Region

End Class
