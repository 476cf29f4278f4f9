' Builds SQL text for this form's data access and returns it as a string; none of these methods
' opens a connection or runs a query, so callers must execute the text themselves. Every query is
' limited to the school held in clsDefine: school kind, school code and course, plus the
' prefecture code and processing year in most queries, all pasted into quoted literals. Two
' builders fetch the T_JKSDAITYO_TEISHI or T_JKSDAITYO_KASAN rows for each certification and
' choose their join path from the display mode. The rest read T_STATE_MANAGE to find other open
' rows, rows from another year, the latest '08' row, and maximum serial and modify counters. The
' methods share no state except clsDefine's values, so they can run in any order, but those values
' must be set before a builder is called.
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL実行科目聴講生用データ取得
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Teishi(ByVal iDispMode As Integer) As String

        ' Returns one of two SELECTs over T_JKSDAITYO_TEISHI, picked by iDispMode. Search mode
        ' reaches the certification through T_JKSDAITYO_STATE. Decide and display modes reach it
        ' through the application, personal-issue and state-management tables. Any other mode
        ' value matches neither branch, so the method returns an empty string.
        Try
            ' AppendLine adds a line break after each fragment, so neighbouring keywords and
            ' identifiers stay separate even where a fragment has no trailing space.
            Dim strSQL As New System.Text.StringBuilder

            '申請情報検索
            If (iDispMode = enDispMode.eSearch) Then
                '新版

                strSQL.AppendLine("SELECT ")
                ' Only the TEISHI columns come back, plus the base row id below, so callers
                ' reading base or state columns from this result will not find them.
                strSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                ' The base table's ROWID is aliased to ROW_ID so it does not clash with any
                ' ROWID-named column that the TEISHI wildcard may bring in.
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                ' The parentheses make the base/state inner join run first, so a certification
                ' appears only if both tables have a row for it; the TEISHI table is then attached
                ' to that result.
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("        T_JKSDAITYO_BASE")
                strSQL.AppendLine("    INNER JOIN ")
                strSQL.AppendLine("      T_JKSDAITYO_STATE")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("  ) ")
                ' A LEFT JOIN would keep base rows that have no TEISHI row, but the TARGET_YEAR
                ' test in the WHERE clause below removes them again.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                ' In this mode the school filters read columns of T_JKSDAITYO_BASE itself, and no
                ' prefecture code is tested.
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                ' The integer processing year is turned into text by string concatenation and
                ' compared as a quoted literal; for example, a year of 2024 produces TARGET_YEAR =
                ' '2024'.
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Each of the twelve JUKYU_STATE columns, 1 through 12, is tested against the same
                ' four codes, and the conditions are joined with OR. A state row therefore
                ' qualifies when any one of the twelve columns holds any of the codes. For
                ' example, a row whose only matching value is JUKYU_STATE_7 = '21' still passes.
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
                strSQL.AppendLine("       '2' ")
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
                ' The third closing parenthesis ends the whole OR group, so the AND conditions
                ' that follow apply to the group as a whole and not only to JUKYU_STATE_12.
                strSQL.AppendLine("      ,'22'))) ")
                ' This tests a column of the left-joined TEISHI table, and a missing row gives
                ' NULL, which never equals the year. So only certifications with a TEISHI row for
                ' the processing year survive.
                strSQL.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                ' Sorting by certification ID lets callers walk the rows in a stable order that
                ' matches the KASAN query's primary key of sort.
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf (iDispMode = enDispMode.eDecide) OrElse (iDispMode = enDispMode.eDisp) Then
                '追加入力or申請情報更新

                strSQL.AppendLine("SELECT ")
                ' This branch returns the same column set as the search branch, so a caller can
                ' read either result the same way.
                strSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                ' Three nested joins link the base record to its application rows, then to the
                ' personal-issue rows for the same certification, then to the state-management row
                ' for the application's school serial number. A certification missing from any of
                ' these tables is dropped.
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
                ' The link to T_STATE_MANAGE uses the application's SCHOOL_SERIAL_NUMBER, so each
                ' application row belongs to exactly the state row with that serial number.
                strSQL.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                ' Here the school, prefecture and year filters read T_STATE_MANAGE instead of the
                ' base table, so the prefecture code in clsDefine must also match.
                strSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Only applications whose APPLY_KUBUN is '08' are kept; the state-management
                ' builders further down use the same '08' value for SYORI_KBN.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                ' Pairs each application with the personal-issue row whose APPLY_TIMES equals the
                ' application's serial number. Without it, a certification with several
                ' applications would be repeated once for every personal-issue row.
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' As in the search branch, this condition on the left-joined table drops
                ' certifications that have no TEISHI row for the processing year.
                strSQL.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' If iDispMode matched neither branch, the builder is still empty and an empty string
            ' is returned.
            Return strSQL.ToString()

        Catch ex As Exception
            ' Any exception goes back to the caller; nothing is logged or replaced here.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SQL実行科目聴講生用データ取得(量計算)
    ''' </summary>
    Private Function createSQL_SelectJksDaityo_Kasan(ByVal iDispMode As Integer) As String

        ' Same structure and mode handling as the TEISHI builder, but it joins and returns
        ' T_JKSDAITYO_KASAN rows, and in search mode it sorts by one more key. An unmatched
        ' iDispMode again yields an empty string.
        Try
            Dim strSQL As New System.Text.StringBuilder

            '申請情報検索
            If (iDispMode = enDispMode.eSearch) Then
                '新版

                strSQL.AppendLine("SELECT ")
                ' Only KASAN columns plus ROW_ID are returned, the same shape as the TEISHI query
                ' with the other table's columns.
                strSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
                strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("          T_JKSDAITYO_BASE")
                strSQL.AppendLine("      INNER JOIN ")
                strSQL.AppendLine("        T_JKSDAITYO_STATE")
                strSQL.AppendLine("      ON ")
                strSQL.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("  ) ")
                ' The left join to T_JKSDAITYO_KASAN is by certification ID alone, so one
                ' certification can yield several rows if KASAN holds several for it.
                strSQL.AppendLine("  LEFT JOIN T_JKSDAITYO_KASAN")
                strSQL.AppendLine("    ON ")
                strSQL.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("  ( ")
                strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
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
                strSQL.AppendLine("      ,'22'))) ")
                ' Because this tests a KASAN column, certifications with no KASAN row for the
                ' processing year are left out, even though the join is a left join.
                strSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' Rows are sorted by certification and then by KASAN's TARGET_YEAR.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")

            ElseIf (iDispMode = enDispMode.eDecide) OrElse (iDispMode = enDispMode.eDisp) Then
                '追加入力or申請情報更新

                strSQL.AppendLine("SELECT ")
                ' The decide/display branch repeats the TEISHI query's join chain and filters,
                ' selecting KASAN columns instead.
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
                strSQL.AppendLine("    (T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                strSQL.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
                strSQL.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Limits the result to KASAN rows of the processing year; this also removes
                ' certifications that have no KASAN row at all.
                strSQL.AppendLine("    AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("  ) ")
                strSQL.AppendLine("ORDER BY ")
                ' Unlike the search branch, this mode sorts by certification ID only.
                strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End If

            ' Empty when iDispMode is none of the three handled modes.
            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DB取得SQL（現在状態と履修ステータスからほかに処理状態中がないか確認するSQL）
    ''' </summary>
    Private Function createSQL_JksStateCheckOtherApply() As String

        ' Finds open state rows (STATUS '1') for this school and processing year whose SYORI_KBN
        ' is anything other than '08'. Each row comes with the certification ID and CREDIT_FLAG of
        ' the application tied to it.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine(" SELECT ")
            ' All state columns are returned, plus the application's CERTIFICATION_ID and the base
            ' record's CREDIT_FLAG.
            strSQL.AppendLine("  T_STATE_MANAGE.*, T_SHINSEIINFO.CERTIFICATION_ID, T_JKSDAITYO_BASE.CREDIT_FLAG ")
            strSQL.AppendLine(" FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_SHINSEIINFO")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER    = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER")
            ' The application must match on both serial number and kind: a state row links only to
            ' an application whose APPLY_KUBUN equals the row's SYORI_KBN.
            strSQL.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN        = T_SHINSEIINFO.APPLY_KUBUN")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(" INNER JOIN ")
            strSQL.AppendLine("  T_JKSDAITYO_BASE")
            strSQL.AppendLine(" ON ")
            ' The inner join to T_JKSDAITYO_BASE drops state rows whose certification has no base
            ' record.
            strSQL.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_BASE.CERTIFICATION_ID")
            strSQL.AppendLine(" WHERE  ")
            ' Only the prefecture code and school kind pass through clsDBCommon.RpKg; school code,
            ' course and year are pasted in as they are.
            strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
            ' Excludes '08' rows, so the result holds only open rows of other processing kinds in
            ' the same year.
            strSQL.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN   <> '08'")
            ' Only state rows with STATUS '1' are returned.
            strSQL.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            ' Sorted by state serial number, so rows come back in the order their serial numbers
            ' were assigned.
            strSQL.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")

            ' The query has no mode choice, so it is always non-empty text.
            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DB取得SQL（年度違いのデータがないか確認するSQL）
    ''' </summary>
    Private Function createSQL_JksStateCheckTargetYear() As String

        ' Same join and column list as the other-application check, but it looks across years: it
        ' returns open rows of any processing kind whose year differs from the processing year.
        Try
            Dim strSQL As New System.Text.StringBuilder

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
            strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
            ' Year inequality is tested on the text form; for example, with 2024 set, rows for
            ' '2023' or '2025' both match.
            strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR <> '" & clsDefine._intShoriNendo.ToString() & "'")
            ' No SYORI_KBN filter is applied here, so an open '08' row from another year is also
            ' returned.
            strSQL.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            strSQL.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DB取得SQL（交付データ取得SQL）
    ''' </summary>
    Private Function createSQL_JksStateGetKoufu() As String

        ' Returns the full T_STATE_MANAGE row holding the highest serial number among this
        ' school's '08' rows for the processing year.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("    * ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            ' The subquery picks one serial number and the outer query loads the row that has it.
            ' For example, '08' rows with serials 3 and 7 make the subquery return 7, and the
            ' outer query returns row 7.
            strSQL.AppendLine("  SERIAL_NUMBER = ( ")
            strSQL.AppendLine("  SELECT ")
            ' With no matching rows, MAX gives NULL and IFNULL turns it into 0. The outer query
            ' then returns no row unless some state row has serial number 0.
            strSQL.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    T_STATE_MANAGE")
            strSQL.AppendLine("  WHERE  ")
            strSQL.AppendLine("        TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("    AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("    AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("    AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("    AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' SYORI_KBN '08' matches the APPLY_KUBUN '08' used by the data builders above.
            strSQL.AppendLine("    AND SYORI_KBN   = '08' ")
            strSQL.AppendLine(") ")

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DBSERIAL_NUMBER取得SQL（変更交付のSERIAL_NUMBER取得）
    ''' </summary>
    Private Function createSQL_JksStateGetHenkouKoufu() As String

        ' Returns a single value: the highest serial number among this school's '09' rows for the
        ' processing year.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            ' An aggregate without GROUP BY always yields exactly one row; with no '09' rows it
            ' holds 0 instead of NULL.
            strSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            strSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' Only SYORI_KBN '09' rows are counted; '08' rows are read by the other builders.
            strSQL.AppendLine("  AND SYORI_KBN   = '09' ")

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DB取得SQL（通常最大データ取得SQL）
    ''' </summary>
    Private Function createSQL_JksStateMaxGet() As String

        ' Returns the highest serial number this school and course have in T_STATE_MANAGE, with no
        ' year or processing-kind filter, or 0 when there are no rows.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            ' For example, rows with serials 5 in one year and 12 in another return 12; an empty
            ' match returns 0.
            strSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE  ")
            ' There is no TARGET_YEAR or SYORI_KBN condition, so rows of every year and kind for
            ' the school count.
            strSQL.AppendLine("( ")
            strSQL.AppendLine("      TDFK_ID    = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND COURSE     = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine(") ")

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 状態管理DB更新最大データ取得SQL（個人交付）
    ''' </summary>
    Private Function createSQL_ModifyMaxGet() As String

        ' Returns one value, MDFY_MAX: the largest MODIFY_TIMES among this school's '08' state
        ' rows for the processing year.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            ' IFNULL makes an empty match return 0 instead of NULL. For example, MODIFY_TIMES
            ' values 1 and 2 give 2, and no rows give 0.
            strSQL.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_STATE_MANAGE")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' Limited to SYORI_KBN '08', the same row kind that createSQL_JksStateGetKoufu reads.
            strSQL.AppendLine("  AND SYORI_KBN   = '08' ")
            strSQL.AppendLine(") ")

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
