' Builds the SQL text behind a benefit-eligibility review screen; the methods only return strings
' and never run them. The five SELECT builders share one join chain. It links each ledger base row
' to two application rows, its income row and the status management row. That chain is filtered by
' the session's prefecture, school type, school, course and year held in clsDefine. The builders
' differ in which table's columns they return, and three of them LEFT JOIN a per-year child table.
' Each SELECT carries the base row's ROWID as ROW_ID, which gives the result sets a common key.
' The optional bDisp flag narrows any SELECT to the status entry numbered by the form field
' iSinseiNo, so that field must be set before such a call. Two lookups and one delete work on a
' single status entry or certification.
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

    'ステータス管理テーブル
    '申請情報テーブル
    '受領情報テーブル
    '支給台帳データ_基本情報
    '支給台帳データ_認定状況
    '支給台帳データ_加算設定
    '支給台帳データ_支給区分明細

#End Region

#Region "変数"

#End Region

#Region "SQL構築処理"

#Region "基本情報 検索用"

    ''' <summary>
    ''' [基本情報]SELECTのSQL文を作成する
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional bDisp As Boolean = False) As String

        ' The Finally block writes the end trace log even when building throws. The Catch
        ' rethrows, so the caller receives the original exception.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：開始")

            ' AppendLine ends every fragment with a line break, so adjacent fragments never run
            ' together into one token.
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("select ")
            ' Returns every base column plus the base ROWID under the alias ROW_ID. The four other
            ' SELECT builders expose the same ROW_ID, so their rows can be tied back to a row of
            ' this result.
            sb.AppendLine("  T_JKSDAITYO_BASE.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' A constant '0' gives every returned row the same STATUS value. It is not read from
            ' any table.
            sb.AppendLine("  ,'0' AS STATUS ")
            ' SETVALUE comes from the unaliased T_SHINSEIINFO that is LEFT OUTER JOINed below, not
            ' from either aliased copy.
            sb.AppendLine("  ,T_SHINSEIINFO.SETVALUE AS SHINSEIINFO_SETVALUE ")
            sb.AppendLine("from ")
            ' The nested parentheses fix the join order: the innermost pair is joined first, and
            ' each later INNER JOIN is applied to that result.
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            ' T_SHINSEIINFO is joined twice under two aliases, so a certification passes only if
            ' it has both an application of kind '01' (_1) and one of kind '04' (_2), as the WHERE
            ' clause requires. Each qualifying pair yields its own row, so a certification with
            ' two qualifying '04' applications appears twice.
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            ' The income row is matched on both certification id and serial number, so only the
            ' income record of the '04' application is joined.
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            ' Both applications must carry the same school serial number, and it must equal the
            ' status entry's serial number. Applications filed under different status entries
            ' therefore never pair up.
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            ' This third, unfiltered copy of T_SHINSEIINFO is keyed by the income row's serial
            ' number, which equals the _2 application's serial number. It therefore matches at
            ' least the row already joined as _2, and more rows only if others share that
            ' certification and serial pair.
            sb.AppendLine("    LEFT OUTER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO ")
            sb.AppendLine("    ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sb.AppendLine("        AND (T_JKSDAITYO_SYUNYU.SERIAL_NUMBER = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The session values are pasted in as quoted literals. The integer year is turned into
            ' text by the & operator and compared with TARGET_YEAR as a string.
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            ' Only status entries with SYORI_KBN '01' qualify. CreateSQL_SearchStudentShinsei
            ' below counts the opposite case, entries other than '01'.
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With the default bDisp = False, every qualifying entry for the school, course and
            ' year is returned. With True, the result is cut to the entry whose serial number
            ' equals iSinseiNo as read at the time of this call.
            If bDisp = True Then
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            ' Both applications must have STATUS '2'. The APPLY_KUBUN tests then split the two
            ' aliases into the '01' and '04' applications of the same certification.
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            ' Ledger rows whose CREDIT_FLAG is anything other than '0', including null, are
            ' dropped.
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sb.AppendLine("  ) ")
            ' The other SELECT builders also sort first by REGISTER_ID, so their results follow
            ' the same primary order. Rows with equal REGISTER_ID have no defined order here.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            ' Only the text is returned. Running it and handling an empty result are left to the
            ' caller.
            Return sb.ToString

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace, and the Finally log still runs.
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                          "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：終了")

        End Try

    End Function
#End Region

#Region "支給台帳受領 検索用"

    ''' <summary>
    ''' [支給台帳受領]SELECTのSQL文を作成する
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional bDisp As Boolean = False) As String

        ' Uses the same join chain and filters as the base query, minus the third T_SHINSEIINFO
        ' join, and returns the income row's columns instead of the base row's.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：開始")

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("select ")
            ' Income columns plus the base ROWID as ROW_ID, so each income row can be matched to
            ' its base row.
            sb.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            ' As in the base query, both applications must belong to the same status entry,
            ' otherwise the pair is dropped.
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With True, the result is limited to the entry in iSinseiNo, exactly as in the base
            ' query, so both results describe the same entry.
            If bDisp = True Then
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Rows are sorted by the base row's REGISTER_ID even though only income columns are
            ' selected.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            Return sb.ToString

        Catch ex As Exception
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                          "[frmPRRA010001][支給資格審査画面]CreateSQL_JksDataSearch：終了")

        End Try

    End Function
#End Region

#Region "支給台帳認定状況 検索"

    ''' <summary>
    ''' [支給台帳認定状況]SELECTのSQL文を作成する
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_State(Optional bDisp As Boolean = False) As String

        ' Returns the certification-status rows for every certification that passes the shared
        ' join chain and filters.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_State：開始")

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("select ")
            ' Returns the status-table columns. ROW_ID still comes from the base row, so it is
            ' filled even when no status row exists.
            sb.AppendLine("  T_JKSDAITYO_STATE.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            ' The extra outer parenthesis closes the whole inner-join chain, so the LEFT JOIN
            ' below is applied to its finished result.
            sb.AppendLine("  ( ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("    ) ")
            ' The LEFT JOIN keeps certifications that have no status rows; their T_JKSDAITYO_STATE
            ' columns come back null. A certification with three status rows yields three output
            ' rows with the same ROW_ID.
            sb.AppendLine("      LEFT JOIN T_JKSDAITYO_STATE ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With True, the rows are limited to the entry in iSinseiNo, keeping this result
            ' aligned with the base and income queries for the same call.
            If bDisp = True Then
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Sorting by TARGET_YEAR after REGISTER_ID groups each certification's status rows by
            ' year. Where the join found nothing, TARGET_YEAR is null, and where nulls sort is up
            ' to the database.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            Return sb.ToString

        Catch ex As Exception
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                          "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_State：終了")

        End Try

    End Function
#End Region


#Region "支給台帳加算設定"

    ''' <summary>
    ''' [支給台帳加算設定]SELECTのSQL文を作成する
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Kasan(Optional bDisp As Boolean = False) As String

        ' Same construction as Search_JksDaityo_State, with the addition-setting table as the
        ' left-joined child.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_Kasan：開始")

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("select ")
            ' Returns the addition-setting columns plus the base ROWID, so rows with no matching
            ' setting still carry a ROW_ID.
            sb.AppendLine("  T_JKSDAITYO_KASAN.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            sb.AppendLine("  ( ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("    ) ")
            ' The LEFT JOIN is on certification id only, so every setting row of the certification
            ' is returned, one output row each.
            sb.AppendLine("      LEFT JOIN T_JKSDAITYO_KASAN ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With True, the rows are limited to the entry in iSinseiNo, as in the other builders.
            If bDisp = True Then
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Settings for one certification come out grouped together and ordered by their
            ' TARGET_YEAR.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return sb.ToString

        Catch ex As Exception
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                          "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_Kasan：終了")

        End Try

    End Function
#End Region

#Region "支給台帳支給区分明細 検索用"

    ''' <summary>
    ''' [支給台帳支給区分明細]SELECTのSQL文を作成する
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Detail(Optional bDisp As Boolean = False) As String

        ' Same construction again, with the payment-category detail table as the left-joined
        ' child.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_Detail：開始")

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("select ")
            ' Returns the detail columns plus the base ROWID. A base row with no detail rows
            ' yields one row whose detail columns are null.
            sb.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            sb.AppendLine("  ( ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("    ) ")
            ' The join is on certification id alone, so every detail row of every year is returned
            ' for each qualifying certification.
            sb.AppendLine("      LEFT JOIN T_JKSDAITYO_DETAIL ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With True, the rows are limited to the entry in iSinseiNo, so all five SELECTs can
            ' be built for the same single entry.
            If bDisp = True Then
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Detail rows follow REGISTER_ID and then the detail row's TARGET_YEAR.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return sb.ToString

        Catch ex As Exception
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                          "[frmPRRA010001][支給資格審査画面]Search_JksDaityo_Detail：終了")

        End Try

    End Function
#End Region

#End Region

#Region "検索・削除"

#Region "連番検索"

    ''' <summary>
    ''' [SELECT]連番検索
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchSinseiRenban(ByVal serialNum As String) As String

        ' Builds a lookup of SYORI_KBN for one status entry, found by the session key plus the
        ' given serial number. The query returns no row when no such entry exists. Unlike the
        ' SELECT builders, it writes no trace log.
        Try
            Dim sb As New StringBuilder

            sb.AppendLine("SELECT SYORI_KBN ")
            sb.AppendLine("FROM T_STATE_MANAGE ")
            sb.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' Replace doubles each single quote so the value stays inside its literal. For
            ' example, A'1 becomes 'A''1'.
            sb.AppendLine(" AND SERIAL_NUMBER = '" & Replace(serialNum, "'", "''") & "' ")

            Return sb.ToString

        Catch ex As Exception
            Throw

        End Try

    End Function
#End Region

#Region "申請情報検索"

    ''' <summary>
    ''' [SELECT]申請情報検索
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchStudentShinsei(ByVal pStrCertificationStatus As String) As String

        ' Builds a query that counts applications for one certification id whose status entry is
        ' in the session's school type, school and course. There is no filter on prefecture or
        ' year, so entries from any year count.
        Try
            Dim sb As New StringBuilder

            ' COUNT(*) always yields exactly one row, so the caller reads 0 rather than facing an
            ' empty result.
            sb.AppendLine("SELECT COUNT(*) AS COUNT ")
            sb.AppendLine("FROM T_SHINSEIINFO ")
            sb.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sb.AppendLine("ON ")
            sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            ' pStrCertificationStatus is compared with CERTIFICATION_ID, with its single quotes
            ' doubled as in the serial-number lookup.
            sb.AppendLine("WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & Replace(pStrCertificationStatus, "'", "''") & "' ")
            sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            ' Only entries whose SYORI_KBN differs from '01' are counted. Under standard SQL a
            ' null SYORI_KBN fails this test and is not counted either.
            sb.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN <> '01' ")

            Return sb.ToString

        Catch ex As Exception
            Throw

        End Try

    End Function
#End Region

#Region "ステータス管理テーブル 削除用"

    ''' <summary>
    ''' [DELETE]ステータス管理テーブル 削除用
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteStateManegeMax(ByVal serialNum As String) As String

        ' Builds a DELETE that uses the same WHERE clause as CreateSQL_SearchSinseiRenban. Running
        ' that lookup with the same serial number first shows exactly which status rows this
        ' statement would remove.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]CreateSQL_DeleteStateManegeMax：開始")

            Dim sb As New System.Text.StringBuilder

            ' Only T_STATE_MANAGE rows are removed. Ledger, application and child-table rows that
            ' pointed to the entry are untouched by this statement.
            sb.AppendLine("DELETE ")
            sb.AppendLine("FROM T_STATE_MANAGE ")
            sb.AppendLine("WHERE TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The serial number is quote-escaped the same way as in the lookup, so both statements
            ' match the same rows for the same input.
            sb.AppendLine(" AND SERIAL_NUMBER = '" & Replace(serialNum, "'", "''") & "' ")

            Return sb.ToString

        Catch ex As Exception
            Throw

        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA010001][支給資格審査画面]CreateSQL_DeleteStateManegeMax：終了")

        End Try

    End Function
#End Region

#End Region

End Class
