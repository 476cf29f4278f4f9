' Builds the SQL text this form runs against the state table T_STATE_MANAGE, the application table
' T_SHINSEIINFO and the ledger tables, scoped to one school. Every builder returns a string and
' runs nothing. The scope comes from the form fields _strTDFKCode, _strSchoolShu, _strSchoolCode,
' _strSchoolCource and _intShoriNendo, which must be filled in before any builder is called. The
' insert and delete builders also read g_iSchoolSerialNo, g_iModifyNo and g_strCsvFileName. The
' state row written by createSQL_InsertSt and the application rows written by
' createSQL_InsertShinseiInfo share the value g_iSchoolSerialNo, and the decide/display query
' joins them back together on it. Functions such as IFNULL, ROWID and datetime('now','localtime')
' are SQLite's.
Imports System.Text
Imports KSS3.clsDefine
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDialog


Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section


Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses one of two query shapes by iDispMode. eSearch reads the ledger state table directly,
    ''' while eDecide and eDisp go through the applications already registered under
    ''' iSchoolSerialNo. Both return every KASAN column plus the base table's ROWID as ROW_ID. Any
    ''' other mode falls through both branches and returns an empty string. iSchoolSerialNo is only
    ''' used in the eDecide/eDisp branch.
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Kasan(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim strSQL As New StringBuilder

            ' The search branch needs no state-management row: it matches ledger entries by school
            ' and course on the base table, and by processing year on the state table.
            If iDispMode = enDispMode.eSearch Then

                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
                ' ROWID is the base table's internal SQLite row id. It is exposed under its own
                ' alias so it does not clash with any ROWID-like column coming from KASAN.*.
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("          T_JKSDAITYO_BASE")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_JKSDAITYO_STATE")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("  ) ")
                ' Because the WHERE clause below tests T_JKSDAITYO_KASAN.TARGET_YEAR, a base row
                ' with no KASAN row for the processing year gives NULL there and is filtered out.
                ' In effect only entries that have a KASAN row for that year are returned.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_KASAN")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & RpKg(_strSchoolCource) & "') ")
                ' The processing year is compared as a quoted literal. For example, _intShoriNendo
                ' = 2024 gives TARGET_YEAR = '2024'.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & _intShoriNendo & "') ")
                ' A row qualifies if any one of the twelve columns JUKYU_STATE_1 to JUKYU_STATE_12
                ' holds one of the same four codes. The whole OR chain is wrapped in one pair of
                ' parentheses so that it binds before the surrounding ANDs.
                strSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                strSQL.AppendLine("      '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                strSQL.AppendLine("      ,'22')) ")
                strSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                strSQL.AppendLine("       '2' ")
                strSQL.AppendLine("      ,'11' ")
                strSQL.AppendLine("      ,'21' ")
                ' The extra closing parenthesis here ends the OR group opened before
                ' JUKYU_STATE_1. Adding or removing a month block means keeping this balance.
                strSQL.AppendLine("      ,'22'))) ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & _intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' The second sort key orders several KASAN rows under one certification ID. With
                ' the year filter above there is normally one year per ID.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")
            ElseIf iDispMode = enDispMode.eDecide _
             Or iDispMode = enDispMode.eDisp Then
                ' The decide/display branch starts from applications: base to application to issue
                ' info to state row. The state row is reached through
                ' T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, the value createSQL_InsertShinseiInfo stores
                ' from g_iSchoolSerialNo.
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    ( ")
                strSQL.AppendLine("      ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("          INNER JOIN ")
                strSQL.AppendLine("            T_SHINSEIINFO")
                strSQL.AppendLine("          ON ")
                strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine("      ) ")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_KOJINKOUFUINFO ")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine("    ) ")
                strSQL.AppendLine("    INNER JOIN ")
                strSQL.AppendLine("      T_STATE_MANAGE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_KASAN")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                ' The state row must belong to this prefecture, school type, school, course and
                ' processing year, so a serial number from another school cannot pull in its
                ' applications.
                strSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & RpKg(_strTDFKCode) & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & RpKg(_strSchoolShu) & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & RpKg(_strSchoolCode) & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & RpKg(_strSchoolCource) & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & _intShoriNendo & "') ")
                ' Each application is paired only with the issue-info row whose APPLY_TIMES equals
                ' the application's SERIAL_NUMBER. Other issue rows for the same certification are
                ' excluded rather than multiplying the result.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only applications of kind '09' are read, the kind that
                ' createSQL_InsertShinseiInfo writes.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' iSchoolSerialNo is rendered as a quoted string even though it is an Integer. For
                ' example, 5 becomes '5'.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR      = '" & _intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If


            ' In VB, assigning to the function name sets the return value. The string ends with a
            ' line break because every fragment goes through AppendLine.
            createSQL_SelectJksDaityo_Kasan = strSQL.ToString

        Catch ex As Exception
            ' Rethrows to the caller. Nothing in the builder is rolled back, because it has no
            ' side effects.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Lists active state rows (STATUS '1') of any processing kind other than '09' for the same
    ''' school, course and year. Each row comes with the certification ID and CREDIT_FLAG of every
    ''' application joined to it, so a state row repeats once per application.
    ''' </summary>
    Private Function createSQL_JksStateCheckOtherApply() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine(" SELECT ")
            ' CREDIT_FLAG comes from the ledger base row of each application's certification.
            strSQL.AppendLine("  T_STATE_MANAGE.*, T_SHINSEIINFO.CERTIFICATION_ID, T_JKSDAITYO_BASE.CREDIT_FLAG ")
            strSQL.AppendLine(" FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_SHINSEIINFO")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER    = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER")
            ' Joining on SYORI_KBN = APPLY_KUBUN as well as the serial keeps only applications
            ' whose kind matches the state row's processing kind.
            strSQL.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN        = T_SHINSEIINFO.APPLY_KUBUN")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_JKSDAITYO_BASE")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_BASE.CERTIFICATION_ID")
            strSQL.AppendLine(" WHERE  ")
            strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & RpKg(_strTDFKCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & RpKg(_strSchoolShu) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & RpKg(_strSchoolCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & RpKg(_strSchoolCource) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
            ' Excludes kind '09', so rows written by createSQL_InsertSt never appear here.
            strSQL.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN   <> '09'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            ' Ordered by state serial so the caller sees the oldest registration first.
            strSQL.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")


            createSQL_JksStateCheckOtherApply = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same join and columns as createSQL_JksStateCheckOtherApply, but it finds active state rows
    ''' (STATUS '1') for this school and course in any year other than the processing year. Here
    ''' every processing kind is included.
    ''' </summary>
    Private Function createSQL_JksStateCheckTargetYear() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine("  T_STATE_MANAGE.*, T_SHINSEIINFO.CERTIFICATION_ID, T_JKSDAITYO_BASE.CREDIT_FLAG ")
            strSQL.AppendLine(" FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_SHINSEIINFO")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER    = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN        = T_SHINSEIINFO.APPLY_KUBUN")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_JKSDAITYO_BASE")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_BASE.CERTIFICATION_ID")
            strSQL.AppendLine(" WHERE  ")
            strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & RpKg(_strTDFKCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & RpKg(_strSchoolShu) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & RpKg(_strSchoolCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & RpKg(_strSchoolCource) & "'")
            ' The only differences from the sibling query are this inequality on TARGET_YEAR and
            ' the absence of a SYORI_KBN filter.
            strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR <> '" & _intShoriNendo.ToString & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            strSQL.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")


            createSQL_JksStateCheckTargetYear = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Fetches the whole state row with the highest serial number of kind '08' for this school,
    ''' course and year. If none exists, the subquery yields 0 and the outer query looks for
    ''' SERIAL_NUMBER = 0.
    ''' </summary>
    Private Function createSQL_JksStateGetKoufu() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("    * ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            ' The outer WHERE compares SERIAL_NUMBER only, so every T_STATE_MANAGE row carrying
            ' that number is returned whatever its school or year.
            strSQL.AppendLine("  SERIAL_NUMBER = ( ")
            strSQL.AppendLine("  SELECT ")
            ' IFNULL turns the NULL that MAX gives over no rows into 0. For example, kind-'08'
            ' rows numbered 3 and 6 give 6, and no such rows give 0.
            strSQL.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    T_STATE_MANAGE")
            strSQL.AppendLine("  WHERE  ")
            strSQL.AppendLine("        TDFK_ID     = '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine("    AND SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine("    AND SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine("    AND COURSE      = '" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine("    AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            strSQL.AppendLine("    AND SYORI_KBN   = '08' ")
            strSQL.AppendLine(") ")

            createSQL_JksStateGetKoufu = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same shape as createSQL_JksStateGetKoufu but for processing kind '09'. It returns the latest
    ''' kind-'09' state row for this school, course and year, matched again by serial number alone
    ''' in the outer query.
    ''' </summary>
    Private Function createSQL_StateGetHenkouKoufu() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("    * ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            strSQL.AppendLine("  SERIAL_NUMBER = ( ")
            strSQL.AppendLine("  SELECT ")
            strSQL.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    T_STATE_MANAGE")
            strSQL.AppendLine("  WHERE  ")
            strSQL.AppendLine("        TDFK_ID     = '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine("    AND SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine("    AND SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine("    AND COURSE      = '" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine("    AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            ' Kind '09' is the value createSQL_InsertSt writes, so this reads back the most recent
            ' row of that kind.
            strSQL.AppendLine("    AND SYORI_KBN   = '09' ")
            strSQL.AppendLine(") ")
            createSQL_StateGetHenkouKoufu = strSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns one row holding the highest state serial for this prefecture, school type, school
    ''' and course across all years. It is 0 when the school has no state rows yet.
    ''' </summary>
    Private Function createSQL_JksStateMaxGet() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            ' TARGET_YEAR is deliberately absent from this filter, so serials from earlier years
            ' count too.
            strSQL.AppendLine("WHERE  ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("      TDFK_ID    = '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID  = '" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine("  AND COURSE     = '" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine(") ")

            createSQL_JksStateMaxGet = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the highest serial among this school's state rows for the processing year whose kind
    ''' is '08' or '09' and whose STATUS is '3', or 0 if there are none.
    ''' </summary>
    Private Function createSQL_JksStateDecideMaxGet() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("      (TDFK_ID     = '" & RpKg(_strTDFKCode) & "') ")
            strSQL.AppendLine("  AND (SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "') ")
            strSQL.AppendLine("  AND (SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "') ")
            strSQL.AppendLine("  AND (COURSE      = '" & RpKg(_strSchoolCource) & "') ")
            strSQL.AppendLine("  AND (TARGET_YEAR = '" & _intShoriNendo.ToString & "') ")
            ' The OR pair is parenthesised so that it is evaluated before the following AND on
            ' STATUS. Without the parentheses, any kind-'08' row would match whatever its status.
            strSQL.AppendLine("  AND ((SYORI_KBN  = '08') ")
            strSQL.AppendLine("  OR   (SYORI_KBN  = '09')) ")
            ' Worked example: rows 4 (kind '08', status '3') and 7 (kind '09', status '1') give 4,
            ' because row 7 fails the status test.
            strSQL.AppendLine("  AND (STATUS      = '3') ")
            strSQL.AppendLine(") ")

            createSQL_JksStateDecideMaxGet = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns MDFY_MAX, the largest MODIFY_TIMES on the kind-'09' state row with serial
    ''' p_strSchoolSerialNo for this school and year. It is 0 when that row does not exist or its
    ''' MODIFY_TIMES values are all NULL.
    ''' </summary>
    Private Function createSQL_ModifyMaxGet(ByVal p_strSchoolSerialNo As String) As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("      TDFK_ID     = '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine("  AND COURSE      = '" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            ' The serial arrives as a string and is compared as a quoted literal. It passes
            ' through RpKg like the other text inputs.
            strSQL.AppendLine("  AND SERIAL_NUMBER = '" & RpKg(p_strSchoolSerialNo) & "' ")
            strSQL.AppendLine("  AND SYORI_KBN   = '09' ")
            strSQL.AppendLine(") ")

            createSQL_ModifyMaxGet = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the INSERT for one state row of kind '09' with STATUS '1' and DELETE_FLG 0.
    ''' g_iSchoolSerialNo, g_iModifyNo and g_strCsvFileName must already be set, because they are
    ''' read at build time.
    ''' </summary>
    Private Function createSQL_InsertSt() As String
        Try
            Dim strSQL As New StringBuilder
            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , SYORI_KBN ")
            strSQL.AppendLine(" , MODIFY_TIMES ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("  '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine(" ,'" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine(" ,'" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine(" ,'" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine(" ,'" & _intShoriNendo.ToString & "' ")
            ' The serial is written unquoted as a number. createSQL_DeleteSt later removes the row
            ' using this same global.
            strSQL.AppendLine(" ," & g_iSchoolSerialNo.ToString)
            ' CREATE_DATE and UPDATE_DATE are both set to local time at execution. The two calls
            ' sit in one statement, so they yield the same timestamp.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            strSQL.AppendLine(" ,0 ")
            strSQL.AppendLine(" ,'09' ")
            ' MODIFY_TIMES is written as a quoted string of g_iModifyNo. createSQL_ModifyMaxGet
            ' reads its maximum back.
            strSQL.AppendLine(" ,'" & g_iModifyNo.ToString & "' ")
            ' STATUS '1' is the value that createSQL_JksStateCheckOtherApply and
            ' createSQL_JksStateCheckTargetYear filter on.
            strSQL.AppendLine(" ,'1' ")
            ' The CSV file name is stored as given after RpKg. An empty name gives an empty string
            ' literal, not NULL.
            strSQL.AppendLine(" ,'" & RpKg(g_strCsvFileName) & "' ")
            strSQL.AppendLine(") ")

            createSQL_InsertSt = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Deletes the state row for this school, course and year whose serial is g_iSchoolSerialNo.
    ''' There is no SYORI_KBN or STATUS condition, so any kind with that serial in this scope is
    ''' removed.
    ''' </summary>
    Private Function createSQL_DeleteSt() As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("  TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            strSQL.AppendLine("  AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            ' The serial is unquoted here, matching the numeric literal createSQL_InsertSt writes.
            strSQL.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString)
            strSQL.AppendLine(") ")

            createSQL_DeleteSt = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Lists the live (DELETE_FLG 0) kind-'09' applications registered under one state serial,
    ''' ordered by certification ID. These are the rows createSQL_InsertShinseiInfo creates with
    ''' that serial.
    ''' </summary>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  T_SHINSEIINFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            ' The Integer serial is quoted, in the same way as the decide/display branch of
            ' createSQL_SelectJksDaityo_Kasan.
            strSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '09') ")
            strSQL.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            createSQL_SelectShinseiInfoBySchoolSerialNo = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the highest application serial as SERIAL_NUMBER, with 0 when nothing matches.
    ''' Without a certification ID it scans the whole table, including rows marked deleted.
    ''' </summary>
    Private Function createSQL_ShinseiInfoMaxGet(Optional strCerId As String = "") As String
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_SHINSEIINFO")
            ' The WHERE clause is added only when CheckSetValue accepts strCerId. The default ""
            ' leads to the table-wide maximum.
            If CheckSetValue(strCerId) = True Then
                strSQL.AppendLine("WHERE  ")
                strSQL.AppendLine("( ")
                ' With an ID, only that certification's live applications count. For example, live
                ' serials 1 and 2 plus a deleted serial 3 give 2.
                strSQL.AppendLine("       (T_SHINSEIINFO.CERTIFICATION_ID = '" & RpKg(strCerId) & "') ")
                strSQL.AppendLine("   AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
                strSQL.AppendLine(") ")
            End If

            createSQL_ShinseiInfoMaxGet = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the INSERT for one kind-'09' application with STATUS '1'. It takes the certification
    ''' ID and BIKOU from drRow, the serial from iSerialNo, and the school serial from
    ''' g_iSchoolSerialNo. drRow must contain both columns, or Item throws.
    ''' </summary>
    Private Function createSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As Integer) As String
        Try
            Dim strSQL As New StringBuilder
            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' CERTIFICATION_ID is passed to RpKg as the raw item object, while BIKOU is converted
            ' with ToString first. A DBNull BIKOU therefore becomes an empty string.
            strSQL.AppendLine("  '" & RpKg(drRow.Item("CERTIFICATION_ID")) & "' ")
            ' iSerialNo is appended as an unquoted number. Callers typically take it from
            ' createSQL_ShinseiInfoMaxGet.
            strSQL.AppendLine(" , " & iSerialNo)
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            strSQL.AppendLine(" ,0 ")
            ' The apply date is parsed from the date picker's text with CType, which throws if the
            ' text is not a valid date. It is then formatted as yyyy/MM/dd and passed through
            ' funcCnvDateToDBDate, whose result is appended without surrounding quotes.
            strSQL.AppendLine(" ,  " & funcCnvDateToDBDate(Format(CType(dtpApplyDay.Text, Date), "yyyy/MM/dd")))
            strSQL.AppendLine(" , '09' ")
            ' START_YM is derived from the processing year through funcStartDay, formatted to year
            ' and month only, and inserted through the same conversion with no added quotes.
            strSQL.AppendLine(" ,  " & funcCnvDateToDBDate(Format(funcStartDay(_intShoriNendo), "yyyy/MM")))
            strSQL.AppendLine(" , '1' ")
            ' SCHOOL_SERIAL_NUMBER links the application to the state row with the same serial.
            ' createSQL_SelectShinseiInfoBySchoolSerialNo and the decide/display join depend on
            ' this link.
            strSQL.AppendLine(" , '" & g_iSchoolSerialNo.ToString & "' ")
            strSQL.AppendLine(" , '" & RpKg(drRow.Item("BIKOU").ToString) & "' ")
            strSQL.AppendLine(" ) ")

            createSQL_InsertShinseiInfo = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
