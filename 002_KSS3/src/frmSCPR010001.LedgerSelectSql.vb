' Builds the SELECT statements that load the T_JKSDAITYO_DETAIL, T_JKSDAITYO_TEISHI and
' T_JKSDAITYO_KASAN record sets for this form, with one function per child table. Each function
' picks one of two query shapes by display mode. Search mode finds certifications through
' T_JKSDAITYO_STATE and its twelve JUKYU_STATE columns. Decide and display modes reach them
' through T_SHINSEIINFO, T_KOJINKOUFUINFO and T_STATE_MANAGE for one school serial number. Both
' shapes return the child table's columns plus the base table's ROWID as ROW_ID, ordered by
' certification ID. Every filter value comes from shared clsDefine fields, which must already hold
' the current school, course, TDFK code and processing year when a function is called.
Imports System.Text
Imports GrapeCity.ActiveReports

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the query text for T_JKSDAITYO_DETAIL in the given mode. iSchoolSerialNo is read
    ''' only by the decide/display branch and is ignored in search mode. A mode matching neither
    ''' branch appends nothing, so the returned string is empty and the caller receives no
    ''' statement.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim stSQL As New System.Text.StringBuilder

            ' Search mode selects certifications by their state row for the processing year rather
            ' than by application records, and does not look at any school serial number.
            If iDispMode = enDispMode.eSearch Then

                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                ' ROWID of the base row, renamed ROW_ID, is the only base column returned. It is
                ' qualified with the base table, so it comes from the base row, not from the
                ' outer-joined child.
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("          T_JKSDAITYO_BASE")
                stSQL.AppendLine("      INNER JOIN ")
                stSQL.AppendLine("        T_JKSDAITYO_STATE")
                stSQL.AppendLine("      ON ")
                stSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stSQL.AppendLine("    ) ")
                ' The LEFT JOIN keeps base rows that lack a detail row at the join stage. The
                ' TARGET_YEAR test at the end of the WHERE clause later decides which of them
                ' survive.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                ' Each clsDefine value is concatenated between single quotes. The statement
                ' therefore reflects whatever the shared fields hold when this method runs, not
                ' when the query is executed.
                stSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                ' _intShoriNendo is an integer but is emitted as quoted text by the & operator;
                ' for example, a value of 30 is written as TARGET_YEAR = '30'. The same literal is
                ' reused for the child-table year test below.
                stSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' A certification qualifies when at least one of JUKYU_STATE_1 through
                ' JUKYU_STATE_12 holds '2', '11', '21' or '22'. The extra outer parenthesis groups
                ' all twelve OR terms into one test combined by AND with the school and year
                ' conditions. Example: a row whose only matching column is JUKYU_STATE_7 = '21'
                ' passes, while a row whose twelve columns hold other codes or nulls is dropped.
                stSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22'))) ")
                ' A base row with no detail row gets a null TARGET_YEAR from the outer join, and
                ' null never equals the year literal. Such rows are therefore removed, leaving
                ' only certifications that have a detail row for the processing year.
                stSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                ' Several detail rows sharing one certification ID have no further sort key, so
                ' their relative order is left to the database.
                stSQL.AppendLine("ORDER BY ")
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then

                ' Decide and display modes share one statement. It ignores T_JKSDAITYO_STATE and
                ' starts instead from the application rows linked to a single school serial
                ' number.
                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("    ( ")
                stSQL.AppendLine("      ( ")
                stSQL.AppendLine("        T_JKSDAITYO_BASE")
                stSQL.AppendLine("          INNER JOIN ")
                ' These inner joins drop any base row that lacks a T_SHINSEIINFO row or a
                ' T_KOJINKOUFUINFO row with the same certification ID. They also drop rows whose
                ' application has no T_STATE_MANAGE row for its school serial number.
                stSQL.AppendLine("            T_SHINSEIINFO")
                stSQL.AppendLine("          ON ")
                stSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stSQL.AppendLine("      ) ")
                stSQL.AppendLine("      INNER JOIN ")
                stSQL.AppendLine("        T_KOJINKOUFUINFO ")
                stSQL.AppendLine("      ON ")
                stSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stSQL.AppendLine("    ) ")
                stSQL.AppendLine("    INNER JOIN ")
                ' T_STATE_MANAGE is joined from the application's SCHOOL_SERIAL_NUMBER to its
                ' SERIAL_NUMBER. The school, course, TDFK and year tests below therefore check
                ' that row rather than the base table, as search mode does.
                stSQL.AppendLine("      T_STATE_MANAGE")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stSQL.AppendLine("  ) ")
                ' This is the same outer join as in search mode. The detail year test at the end
                ' of the WHERE clause again keeps only certifications with a detail row for the
                ' processing year.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                ' Only this mode reads _strTDFKCode; the search statement never filters on it.
                stSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Keeps only the T_KOJINKOUFUINFO row whose APPLY_TIMES equals the application's
                ' SERIAL_NUMBER. This pairs each application with its own counterpart instead of
                ' every combination. Example: applications 1 and 2 against rows with APPLY_TIMES 1
                ' and 2 give two pairs, not four.
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only applications whose APPLY_KUBUN is '10' take part, and the code is compared
                ' as text.
                stSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' The integer parameter is written as a quoted string; for example,
                ' iSchoolSerialNo = 7 produces SCHOOL_SERIAL_NUMBER = '7'. Together with the
                ' T_STATE_MANAGE join on the same column, this limits the result to that one
                ' school serial number.
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' As in search mode, the null year from a missing detail row fails this equality,
                ' so base rows without a detail row for the processing year are excluded.
                stSQL.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                stSQL.AppendLine("ORDER BY ")
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' Returns the accumulated text. When neither branch ran, this is the empty builder's
            ' content.
            Return stSQL.ToString

        Catch ex As Exception
            ' Any exception raised while building the text is rethrown to the caller, so no
            ' partially built statement is returned.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This is the same two-mode builder as CreateSQL_SelectJksDaityo_Detail, but it selects
    ''' T_JKSDAITYO_TEISHI columns. Apart from the child table, the joins, filters and ordering
    ''' match. A change to the shared filters must be repeated in all three functions if their
    ''' record sets are to keep covering the same certifications.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Teishi(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim stSQL As New StringBuilder

            ' Search branch: iSchoolSerialNo is not used here, and certifications are chosen
            ' through T_JKSDAITYO_STATE exactly as for the detail table.
            If iDispMode = enDispMode.eSearch Then

                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("        T_JKSDAITYO_BASE")
                stSQL.AppendLine("    INNER JOIN ")
                stSQL.AppendLine("      T_JKSDAITYO_STATE")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stSQL.AppendLine("  ) ")
                ' Suspension rows are attached by certification ID. Base rows without one survive
                ' only until the TEISHI year test in the WHERE clause removes them.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22'))) ")
                ' This ties the suspension rows to the processing year. A base row with no
                ' T_JKSDAITYO_TEISHI row has a null TARGET_YEAR here and is filtered out.
                stSQL.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                stSQL.AppendLine("ORDER BY ")
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                ' The decide/display statement joins the same application, issue and
                ' state-management tables as the detail query, with T_JKSDAITYO_TEISHI as the
                ' outer-joined child.
                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("    ( ")
                stSQL.AppendLine("      ( ")
                stSQL.AppendLine("        T_JKSDAITYO_BASE")
                stSQL.AppendLine("          INNER JOIN ")
                stSQL.AppendLine("            T_SHINSEIINFO")
                stSQL.AppendLine("          ON ")
                stSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stSQL.AppendLine("      ) ")
                stSQL.AppendLine("      INNER JOIN ")
                stSQL.AppendLine("        T_KOJINKOUFUINFO ")
                stSQL.AppendLine("      ON ")
                stSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stSQL.AppendLine("    ) ")
                stSQL.AppendLine("    INNER JOIN ")
                stSQL.AppendLine("      T_STATE_MANAGE")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stSQL.AppendLine("  ) ")
                ' Suspension rows are outer-joined on certification ID. Because of the WHERE
                ' clause, only certifications with a T_JKSDAITYO_TEISHI row for the processing
                ' year remain.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' The year filter on the outer-joined suspension table, which excludes base rows
                ' with no suspension row for that year.
                stSQL.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                stSQL.AppendLine("ORDER BY ")
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' Returns the built text, which is empty when iDispMode matched neither branch.
            Return stSQL.ToString

        Catch ex As Exception
            ' Exceptions are passed up to the caller unchanged in type, and no statement is
            ' returned.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_KASAN query with the same two shapes as the other two builders. The
    ''' only difference is that the search statement also sorts on the child table's TARGET_YEAR.
    ''' iSchoolSerialNo matters only in decide/display mode.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Kasan(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim stSQL As New StringBuilder

            ' In search mode, certifications are selected by their T_JKSDAITYO_STATE row and the
            ' twelve-column code test, with no school serial number involved.
            If iDispMode = enDispMode.eSearch Then
                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("          T_JKSDAITYO_BASE")
                stSQL.AppendLine("      INNER JOIN ")
                stSQL.AppendLine("        T_JKSDAITYO_STATE")
                stSQL.AppendLine("      ON ")
                stSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stSQL.AppendLine("  ) ")
                ' Rows of T_JKSDAITYO_KASAN are attached by certification ID. Those without a row
                ' for the processing year are removed later by the KASAN year test.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_KASAN")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                stSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stSQL.AppendLine("      '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22')) ")
                stSQL.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stSQL.AppendLine("       '2' ")
                stSQL.AppendLine("      ,'11' ")
                stSQL.AppendLine("      ,'21' ")
                stSQL.AppendLine("      ,'22'))) ")
                ' A base row lacking a T_JKSDAITYO_KASAN row has a null TARGET_YEAR at this point
                ' and fails the comparison, so it is not returned.
                stSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                stSQL.AppendLine("ORDER BY ")
                ' TARGET_YEAR is a second sort key here, but the WHERE clause fixes it to one
                ' value. Rows of the same certification therefore still fall back to database
                ' order.
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                ' The decide/display statement sorts by certification ID alone, unlike the search
                ' statement above.
                stSQL.AppendLine("SELECT ")
                stSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
                stSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stSQL.AppendLine("FROM ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("    ( ")
                stSQL.AppendLine("      ( ")
                stSQL.AppendLine("        T_JKSDAITYO_BASE")
                stSQL.AppendLine("          INNER JOIN ")
                stSQL.AppendLine("            T_SHINSEIINFO")
                stSQL.AppendLine("          ON ")
                stSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stSQL.AppendLine("      ) ")
                stSQL.AppendLine("      INNER JOIN ")
                stSQL.AppendLine("        T_KOJINKOUFUINFO ")
                stSQL.AppendLine("      ON ")
                stSQL.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stSQL.AppendLine("    ) ")
                stSQL.AppendLine("    INNER JOIN ")
                stSQL.AppendLine("      T_STATE_MANAGE")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stSQL.AppendLine("  ) ")
                ' This outer join mirrors the other builders, and the KASAN year test below again
                ' leaves only certifications with a T_JKSDAITYO_KASAN row for the processing year.
                stSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_KASAN")
                stSQL.AppendLine("    ON ")
                stSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                stSQL.AppendLine(" ")
                stSQL.AppendLine("WHERE ")
                stSQL.AppendLine("  ( ")
                stSQL.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                stSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                stSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' The same quoted processing-year literal as the T_STATE_MANAGE test above,
                ' applied to the outer-joined KASAN table, which excludes base rows without a
                ' matching KASAN row.
                stSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR      = '" & clsDefine._intShoriNendo & "') ")
                stSQL.AppendLine("  ) ")
                stSQL.AppendLine("ORDER BY ")
                stSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' Returns the statement text, which is empty if neither mode branch was taken.
            Return stSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
