' Builds the SQL text this form runs against the eligibility ledger, application-info and
' input-state tables. The builders are selects that join a ledger base row to its paired
' applications, max-value lookups for numbering, one delete, and inserts of a state row and its
' application rows. Every builder only assembles a string with StringBuilder and returns it. The
' scope values (prefecture, school type, school code, course, processing year, user id) come from
' the shared clsDefine values, and the form fields iSinseiNo, iModifyNo, strCSVFileName and
' dtpCertificateDay are read at call time, so the caller must set them before building an insert.
' The ifnull and datetime('now','localtime') calls are SQLite functions.
Imports System.Text

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

#Region "テーブル名定義"
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"           '入力状態管理テーブル
#End Region

#Region "メンバ"
#End Region

    '----------------------------------------------------------------------------------------------------------------------------------------------'
#Region "SQL作成"

    ''' <summary>
    ''' 受給資格台帳（就学給付金加算）　検索キー作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Kasan(Optional ByVal bDisp As Boolean = False) As String
        ' The query returns, for each ledger base row in the current school, course and year
        ' scope, its T_JKSDAITYO_KASAN rows plus the base row's ROWID. Any exception is rethrown
        ' to the caller, and the Finally block writes the end trace whether or not the text was
        ' built.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Kasan：開始", Nothing)

            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("select ")
            ' Only the T_JKSDAITYO_KASAN columns are selected. Because that table is left-joined,
            ' a base row with no kasan rows still comes back, with every kasan column null and
            ' only ROW_ID filled.
            sbSql.AppendLine("  T_JKSDAITYO_KASAN.* ")
            ' ROWID is SQLite's implicit row key. It is aliased to ROW_ID so the caller gets the
            ' base row's identity next to the joined columns.
            sbSql.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("from ")
            sbSql.AppendLine("  ( ")
            sbSql.AppendLine("  ( ")
            sbSql.AppendLine("    ( ")
            sbSql.AppendLine("      ( ")
            ' T_SHINSEIINFO is joined twice by certification ID under two aliases. This lets the
            ' WHERE clause require one active row with APPLY_KUBUN '01' (alias _1) and another
            ' with APPLY_KUBUN '04' (alias _2), so a certification appears only when it has both.
            sbSql.AppendLine("        T_JKSDAITYO_BASE ")
            sbSql.AppendLine("          INNER JOIN ")
            sbSql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSql.AppendLine("          ON ")
            sbSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSql.AppendLine("      ) ")
            sbSql.AppendLine("        INNER JOIN ")
            sbSql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSql.AppendLine("        ON ")
            sbSql.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSql.AppendLine("    ) ")
            sbSql.AppendLine("      INNER JOIN ")
            ' The income table is matched on both the certification ID and the serial number of
            ' the '04' application row. No income columns are selected, so the join acts only as a
            ' filter, and several matching income rows would repeat the output row.
            sbSql.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSql.AppendLine("      ON ")
            sbSql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSql.AppendLine("  ) ")
            sbSql.AppendLine("    INNER JOIN ")
            sbSql.AppendLine("      T_STATE_MANAGE ")
            sbSql.AppendLine("    ON ")
            ' Both application rows must carry the same SCHOOL_SERIAL_NUMBER as the state row.
            ' This ties the '01'/'04' pair to one state-management record.
            sbSql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSql.AppendLine("    ) ")
            ' The join is on certification ID only. Each kasan row of that certification therefore
            ' yields its own output row.
            sbSql.AppendLine("      LEFT JOIN T_JKSDAITYO_KASAN ")
            sbSql.AppendLine("          ON ")
            sbSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("WHERE ")
            sbSql.AppendLine("  ( ")
            ' The scope values are concatenated straight into quoted literals. TARGET_YEAR is
            ' compared as text built from the integer year, so a processing year of 30 becomes
            ' '30'.
            sbSql.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With bDisp True the result narrows to the single state record whose serial is the
            ' form's iSinseiNo. With the default False, every SYORI_KBN '01' state record in scope
            ' is included.
            If bDisp = True Then
                sbSql.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            ' Both applications must have STATUS '1', and the base row must have CREDIT_FLAG '0'.
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sbSql.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSql.AppendLine("  ) ")
            sbSql.AppendLine("ORDER BY ")
            ' Rows group by REGISTER_ID, then by kasan year. In SQLite, the null years of base
            ' rows without kasan data sort first within their group.
            sbSql.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Kasan：終了", Nothing)
        End Try
    End Function


    ''' <summary>
    ''' 受給資格台帳（修学支援新制度対象者）　検索キー作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Detail(Optional ByVal bDisp As Boolean = False) As String
        ' The join, filters and ordering match Search_JksDaityo_Kasan exactly; only the
        ' left-joined table and its selected columns differ. A filter change made to just one of
        ' the two builders makes them cover different base rows.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Detail：開始", Nothing)

            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("select ")
            sbSql.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            sbSql.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("from ")
            sbSql.AppendLine("  ( ")
            sbSql.AppendLine("  ( ")
            sbSql.AppendLine("    ( ")
            sbSql.AppendLine("      ( ")
            sbSql.AppendLine("        T_JKSDAITYO_BASE ")
            sbSql.AppendLine("          INNER JOIN ")
            sbSql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSql.AppendLine("          ON ")
            sbSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSql.AppendLine("      ) ")
            sbSql.AppendLine("        INNER JOIN ")
            sbSql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSql.AppendLine("        ON ")
            sbSql.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSql.AppendLine("    ) ")
            sbSql.AppendLine("      INNER JOIN ")
            sbSql.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSql.AppendLine("      ON ")
            sbSql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSql.AppendLine("  ) ")
            sbSql.AppendLine("    INNER JOIN ")
            sbSql.AppendLine("      T_STATE_MANAGE ")
            sbSql.AppendLine("    ON ")
            sbSql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSql.AppendLine("    ) ")
            ' The detail rows are left-joined by certification ID alone. Base rows without detail
            ' data still appear, with null detail columns.
            sbSql.AppendLine("      LEFT JOIN T_JKSDAITYO_DETAIL ")
            sbSql.AppendLine("          ON ")
            sbSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("WHERE ")
            sbSql.AppendLine("  ( ")
            sbSql.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sbSql.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' This is the same single-record narrowing on iSinseiNo as in the kasan query,
            ' switched by bDisp.
            If bDisp = True Then
                sbSql.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            sbSql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sbSql.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSql.AppendLine("  ) ")
            sbSql.AppendLine("ORDER BY ")
            ' Rows are ordered by REGISTER_ID, then by detail year, with null detail years first
            ' in SQLite.
            sbSql.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Detail：終了", Nothing)
        End Try
    End Function


    ''' <summary>
    ''' 受給資格台帳検索SQL文（過去データ確認 )作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_OldJksData_Search() As String
        ' The trace text names this builder CreateSQL_JksDataSearch, so its log lines appear under
        ' that name.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sbSql As New StringBuilder

            ' The query returns full base rows for the school type and school code across every
            ' year and course, with no state-management or application conditions. Only base rows
            ' that have at least one income row are returned, once per matching income row.
            sbSql.AppendLine("SELECT T_JKSDAITYO_BASE.* ")
            sbSql.AppendLine("FROM T_JKSDAITYO_BASE INNER JOIN T_JKSDAITYO_SYUNYU")
            sbSql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID")
            ' The DELETE_FLG and school conditions sit in the ON clause of an inner join. There
            ' they filter rows the same way a WHERE clause would.
            sbSql.AppendLine("AND T_JKSDAITYO_BASE.DELETE_FLG = 0")

            sbSql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")

            sbSql.AppendLine("ORDER BY  T_JKSDAITYO_BASE.REGISTER_ID")

            sbSql.AppendLine("")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 入力状態管理のレコードが既に存在するかを調べるSQLを作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_Search_StateManage_InKoufuShinsei() As String
        ' This query has no trace logging. It returns the active (STATUS '1') state rows in the
        ' full scope, including the year, whose SYORI_KBN is '08', '09' or '10'. The caller tells
        ' whether such a record exists by whether any row comes back.
        Try
            Dim sbSql As New StringBuilder()

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("  * ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("  T_STATE_MANAGE ")
            sbSql.AppendLine("WHERE ")
            sbSql.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            ' The integer processing year is turned into a quoted string to match how TARGET_YEAR
            ' is compared elsewhere in this form.
            sbSql.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sbSql.AppendLine("  AND STATUS      = '1' ")
            sbSql.AppendLine("  AND SYORI_KBN   IN ('08', ")
            sbSql.AppendLine("                      '09', ")
            sbSql.AppendLine("                      '10' ")
            sbSql.AppendLine("                     ) ")


            Return sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' 受給資格台帳　SQL文(就学給付金申請）作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksStateMaxGet() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksStateMaxGet：開始", Nothing)
            ' The query gets the highest SERIAL_NUMBER in T_STATE_MANAGE for the prefecture,
            ' school and course, across all years, statuses and SYORI_KBN values. max over no rows
            ' is NULL, and ifnull turns that into 0, so a new school reads SRL_MAX = 0.
            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SRL_MAX ")
            sbSql.AppendLine("FROM   T_STATE_MANAGE  ")
            sbSql.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine("AND    SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine("AND    COURSE  = '" & clsDefine._strSchoolCource & "' ")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksStateMaxGet：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 受給資格台帳　SQL文(訂正）作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ModifyMaxGet() As String
        ' The query gets the highest MODIFY_TIMES among active SYORI_KBN '01' state rows for this
        ' scope and year, returned as MDFY_MAX, or 0 when there is none. Its trace text uses the
        ' name CreateSQL_CorrectMaxGet.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_CorrectMaxGet：開始", Nothing)
            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("SELECT ifnull(  max( MODIFY_TIMES ) , 0 ) as MDFY_MAX ")
            sbSql.AppendLine("FROM   T_STATE_MANAGE  ")
            sbSql.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine("AND    SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine("AND    COURSE  = '" & clsDefine._strSchoolCource & "' ")
            sbSql.AppendLine("AND    TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sbSql.AppendLine("AND    SYORI_KBN = '01'")
            sbSql.AppendLine("AND    STATUS = 1 ")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_CorrectMaxGet：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 受給資格台帳　SQL文(申請情報　連番）作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoMaxGet(ByVal dCertificationID As String) As String
        ' The query gets the highest application SERIAL_NUMBER for one certification, whatever its
        ' APPLY_KUBUN, status or delete flag, as SERIAL_MAX, or 0 if the certification has no
        ' rows. Its trace text also reads CreateSQL_CorrectMaxGet.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_CorrectMaxGet：開始", Nothing)
            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sbSql.AppendLine("FROM   T_SHINSEIINFO  ")
            sbSql.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_CorrectMaxGet：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 受給資格台帳　SQL文(訂正）作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoDelete(ByVal dtCretificationID As String) As String
        ' The statement physically deletes every STATUS 1 application row of the certification.
        ' This covers both the '01' and '04' kinds and any SCHOOL_SERIAL_NUMBER; it does not set
        ' DELETE_FLG.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_ShinseiInfoDelete：開始", Nothing)
            Dim sbSql As New StringBuilder

            'SQL文作成
            sbSql.AppendLine("DELETE ")
            sbSql.AppendLine("FROM   T_SHINSEIINFO  ")
            sbSql.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtCretificationID) & "' ")
            sbSql.AppendLine("AND    STATUS = 1 ")

            Return sbSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_ShinseiInfoDelete：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 受給資格台帳　記録に当てるべき申請管理番号を探す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchSinseiRenban() As String
        ' The query gets the highest state-management serial for the scope including the year,
        ' with no ifnull. When no row matches, the single result row holds NULL in column MAX,
        ' which the caller has to handle as DBNull.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("")
            sbSQL.AppendLine("SELECT MAX(SERIAL_NUMBER) AS MAX")
            sbSQL.AppendLine("FROM T_STATE_MANAGE ")
            sbSQL.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            sbSQL.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")

            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 赤入力状態管理に書き込むためのSQLを作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSt() As String
        ' The statement inserts one state-management row. SERIAL_NUMBER comes from iSinseiNo and
        ' MODIFY_TIMES from iModifyNo, both read when this runs. The fifteen values must stay in
        ' the same order as the fifteen columns listed above.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_STATE_MANAGE ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("  TDFK_ID ")
            sbSQL.AppendLine(" ,SCHOOL_SYU ")
            sbSQL.AppendLine(" ,SCHOOL_ID ")
            sbSQL.AppendLine(" ,COURSE ")
            sbSQL.AppendLine(" ,TARGET_YEAR ")
            sbSQL.AppendLine(" ,SERIAL_NUMBER ")
            sbSQL.AppendLine(" ,DELETE_FLG ")
            sbSQL.AppendLine(" ,SYORI_KBN ")
            sbSQL.AppendLine(" ,MODIFY_TIMES ")
            sbSQL.AppendLine(" ,STATUS ")
            sbSQL.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            ' SERIAL_NUMBER is written as an unquoted number, while MODIFY_TIMES below is written
            ' as a quoted string.
            sbSQL.AppendLine(" ," & iSinseiNo.ToString)
            sbSQL.AppendLine(" ,0 ")
            ' SYORI_KBN '01' is the code the ledger searches and CreateSQL_ModifyMaxGet filter on,
            ' so rows inserted here are found by them.
            sbSQL.AppendLine(" ,'01' ")
            sbSQL.AppendLine(" ,'" & iModifyNo.ToString & "' ")
            sbSQL.AppendLine(" ,'1' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(strCSVFileName) & "'")
            ' Creation and update times both take SQLite's current local time, and the user id
            ' fills both user columns.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 赤申請情報入力（申請区分01）を登録するSQLを作成
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' The statement inserts the APPLY_KUBUN '01' application row under the caller's iSerialNo,
        ' linked through SCHOOL_SERIAL_NUMBER to state record iSinseiNo. Paired with the '04' row
        ' from CreateSQL_InsertSinseiInfoSy under the same iSinseiNo, it forms what the ledger
        ' searches join as aliases _1 and _2.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("  CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,SERIAL_NUMBER ")
            sbSQL.AppendLine(" ,DELETE_FLG ")
            sbSQL.AppendLine(" ,APPLY_KUBUN ")
            sbSQL.AppendLine(" ,START_YM ")
            sbSQL.AppendLine(" ,APPLY_DAY ")
            sbSQL.AppendLine(" ,STATUS ")
            sbSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' dtRow must provide CERTIFICATION_ID and APPLY_DAY columns.
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , " & CStr(iSerialNo))
            sbSQL.AppendLine(" ,0 ")
            sbSQL.AppendLine(" ,'01' ")
            ' START_YM is built by parsing the row's APPLY_DAY with CDate, passing it through
            ' clsCommon.funcStMonthFirst and then funcCnvDateToDBDate. The result is appended
            ' without quotes, so any quoting comes from that helper. Text that CDate cannot parse
            ' throws, and the Catch block passes the error on.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString())))))
            ' The APPLY_DAY column takes the form's certificate date, not the row's APPLY_DAY,
            ' normalised to yyyy/MM/dd before conversion.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            sbSQL.AppendLine(" ,'1' ")
            ' The state serial is appended unquoted as the link value.
            sbSQL.AppendLine(" , " & iSinseiNo)
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 赤申請情報入力（申請区分04）を登録するSQLを作成
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' The statement builds the matching APPLY_KUBUN '04' row. It differs from the '01' builder
        ' by the extra SETVALUE5 column and by the column order. The values below follow this
        ' order, so STATUS, SETVALUE5, SCHOOL_SERIAL_NUMBER and APPLY_DAY must move together if
        ' the list is changed.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("  CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,SERIAL_NUMBER ")
            sbSQL.AppendLine(" ,DELETE_FLG ")
            sbSQL.AppendLine(" ,APPLY_KUBUN ")
            sbSQL.AppendLine(" ,START_YM ")
            sbSQL.AppendLine(" ,STATUS ")
            sbSQL.AppendLine(" , SETVALUE5 ")
            sbSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine(" ,APPLY_DAY ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , " & CStr(iSerialNo))
            sbSQL.AppendLine(" ,0 ")
            sbSQL.AppendLine(" ,'04' ")
            ' START_YM is derived from the row's APPLY_DAY exactly as in the '01' builder, so both
            ' rows of a pair share the same start month.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString())))))
            sbSQL.AppendLine(" ,'1' ")
            ' This '1' fills SETVALUE5; the '1' just above is STATUS.
            sbSQL.AppendLine(" , '1' ")
            sbSQL.AppendLine(" , " & iSinseiNo)
            ' As in the '01' row, APPLY_DAY comes from the form's certificate date rather than
            ' from dtRow.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


#End Region

End Class
