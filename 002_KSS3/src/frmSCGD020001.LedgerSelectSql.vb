' Builds the SELECT text that reads the student ledger's state, detail and stop tables, one
' function per table, each returning a complete SQLite query anchored on T_JKSDAITYO_BASE. Each
' function chooses one of two query shapes from the display mode. Search mode filters base records
' by the school codes held in clsDefine and by twelve JUKYU_STATE columns. Decide and display
' modes reach the school through the application, issue and state-management tables and the given
' school serial number. Every query returns the base table's rowid as ROW_ID and sorts by
' CERTIFICATION_ID, and none of them is executed here.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region "■ SQL生成(児童生徒一覧 状態テーブル選択) <createSQL_SelectJksDaityo_State> ■"
    '********************************************************************************
    '　機能：   児童生徒一覧 状態テーブル用SQL生成関数
    '　引数：   iDispMode            表示モード
    '　　　　   iSchoolSerialNo      学校連番
    '　戻値：   String               SQL
    '　備考：   なし
    '********************************************************************************
    Private Function createSQL_SelectJksDaityo_State(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String

        ' Assigned only inside the Try, so the Return below is reached only after the whole text
        ' has been built; if anything fails, the exception leaves the function instead.
        Dim strSQL As String

        Try

            ' The statement is built with AppendLine, so every fragment ends in a line break; that
            ' break also separates tokens written with no trailing space, such as T_JKSDAITYO_BASE
            ' and the keyword that follows it.
            Dim stringBuilder As New System.Text.StringBuilder

            '----------------------------------------------------------------------------------
            ' ビジネスロジック
            '----------------------------------------------------------------------------------

            If iDispMode = enDispMode.eSearch Then
                ' Search mode identifies the school directly by the base table's own SCHOOL_SYU,
                ' SCHOOL_ID and COURSE columns, so iSchoolSerialNo is not used on this path.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_STATE.* ")
                ' SQLite's implicit rowid of the base record is added under the alias ROW_ID, so
                ' each result row carries the base record's key even though only the state table's
                ' columns are selected with *.
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("        T_JKSDAITYO_BASE")
                stringBuilder.AppendLine("  ) ")
                ' The state table is left-joined, but the WHERE clause tests T_JKSDAITYO_STATE
                ' columns, and the NULL from an unmatched join never equals a year or a code, so
                ' base records without a state row for the year do not appear.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' Each text value is quoted by doubling its single quotes, so a code such as O'K
                ' becomes 'O''K' and stays one SQL string literal; the three tests together limit
                ' rows to the current school type, school and course.
                stringBuilder.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                ' The processing year is concatenated between quotes, so it is compared as a
                ' quoted literal.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' A record passes when at least one of the twelve columns JUKYU_STATE_1 to
                ' JUKYU_STATE_12 holds one of the four codes '2', '11', '21' or '22'. For example,
                ' a row with JUKYU_STATE_3 = '11' and every other column outside the list is kept,
                ' and a row with none of the twelve in the list is dropped. The extra opening
                ' parenthesis here is closed after the twelfth list, so the whole OR group is one
                ' AND term; without it AND would bind tighter than OR.
                stringBuilder.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stringBuilder.AppendLine("      '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22'))) ")
                ' Same condition as the year test above, so the result is the same with or without
                ' it.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                ' All six queries built in this file sort on the same key, so each result set
                ' comes back in CERTIFICATION_ID order.
                stringBuilder.AppendLine("ORDER BY ")
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            ElseIf iDispMode = enDispMode.eDecide Or iDispMode = enDispMode.eDisp Then
                ' eDecide and eDisp share this query; both Or operands are Boolean comparisons, so
                ' VB's Or acts as a logical or here and evaluates both sides.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_STATE.* ")
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("    ( ")
                stringBuilder.AppendLine("      ( ")
                stringBuilder.AppendLine("        T_JKSDAITYO_BASE")
                ' Each base record is paired with its application rows by CERTIFICATION_ID, and
                ' every matching application row yields its own result row until the WHERE clause
                ' filters them.
                stringBuilder.AppendLine("          INNER JOIN ")
                stringBuilder.AppendLine("            T_SHINSEIINFO")
                stringBuilder.AppendLine("          ON ")
                stringBuilder.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stringBuilder.AppendLine("      ) ")
                ' The issue table is joined on the same CERTIFICATION_ID; by itself this pairs
                ' every application row with every issue row of that certification, and the
                ' SERIAL_NUMBER = APPLY_TIMES test below keeps only the matching pairs.
                stringBuilder.AppendLine("      INNER JOIN ")
                stringBuilder.AppendLine("        T_KOJINKOUFUINFO ")
                stringBuilder.AppendLine("      ON ")
                stringBuilder.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stringBuilder.AppendLine("    ) ")
                ' T_STATE_MANAGE is reached through the application's SCHOOL_SERIAL_NUMBER, so on
                ' this path the school filters apply to the management table rather than to the
                ' base table's own school columns.
                stringBuilder.AppendLine("    INNER JOIN ")
                stringBuilder.AppendLine("      T_STATE_MANAGE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stringBuilder.AppendLine("  ) ")
                ' As in search mode, the year test on this left-joined table in the WHERE clause
                ' removes base records without a state row for the year.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_STATE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' Prefecture, school type, school and course codes are quoted with doubled single
                ' quotes; the TDFK_ID test exists only on this path.
                stringBuilder.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & Replace(clsDefine._strTDFKCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' A column-to-column comparison: an application with SERIAL_NUMBER 3 is kept only
                ' with the issue row whose APPLY_TIMES is 3, so with issue rows 1, 2 and 3 for one
                ' certification, two of the three pairings are discarded.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only application rows whose APPLY_KUBUN equals the quoted literal '09' are kept.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' The Integer school serial number is written with ToString between quotes, so 12
                ' becomes '12'; an Integer's text holds no quote, so it is inserted without
                ' doubling.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR      = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                stringBuilder.AppendLine("ORDER BY ")
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' For any iDispMode other than eSearch, eDecide or eDisp, neither branch appends
            ' anything, so an empty string is returned.
            strSQL = stringBuilder.ToString

        Catch ex As Exception
            ' Rethrows to the caller; nothing is logged or recovered here, so a failure while
            ' building never hands back partial SQL.
            Throw ex
        End Try

        ' Reached only when the Try block completes.
        Return strSQL

    End Function
#End Region

#Region "■ SQL生成(児童生徒一覧 詳細テーブル選択) <createSQL_SelectJksDaityo_Detail> ■"
    '********************************************************************************
    '　機能：   児童生徒一覧 詳細テーブル用SQL生成関数
    '　引数：   iDispMode            表示モード
    '　　　　   iSchoolSerialNo      学校連番
    '　戻値：   String               SQL
    '　備考：   なし
    '********************************************************************************
    Private Function createSQL_SelectJksDaityo_Detail(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String


        ' Assigned only inside the Try, so the caller gets either the full statement or the
        ' exception.
        Dim strSQL As String

        Try

            ' Built with AppendLine like the state query, so each fragment is on its own line.
            Dim stringBuilder As New System.Text.StringBuilder

            '----------------------------------------------------------------------------------
            ' ビジネスロジック
            '----------------------------------------------------------------------------------

            If iDispMode = enDispMode.eSearch Then
                ' Search mode for the detail table identifies the school by the base table's own
                ' columns; iSchoolSerialNo is not used on this path.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                ' The base record's SQLite rowid is returned as ROW_ID next to the detail columns
                ' selected with *.
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("          T_JKSDAITYO_BASE")
                ' T_JKSDAITYO_STATE is inner-joined only to filter records by its year and twelve
                ' JUKYU_STATE columns; none of its columns are selected, and base records with no
                ' state row at all are dropped here.
                stringBuilder.AppendLine("      INNER JOIN ")
                stringBuilder.AppendLine("        T_JKSDAITYO_STATE")
                stringBuilder.AppendLine("      ON ")
                stringBuilder.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stringBuilder.AppendLine("    ) ")
                ' Detail rows are left-joined, but the year test on T_JKSDAITYO_DETAIL at the end
                ' of the WHERE clause drops base records without a detail row for the processing
                ' year.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' School type, school and course are quoted with doubled single quotes, as in the
                ' state query.
                stringBuilder.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                ' This year test is on the state table and the last one is on the detail table, so
                ' a record needs both a state row and a detail row for the same processing year.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Same rule as the state query: any of the twelve columns holding '2', '11', '21'
                ' or '22' passes the record, and the outer parentheses make the OR list one AND
                ' term.
                stringBuilder.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22'))) ")
                ' A record whose detail row is missing gives NULL here and fails this test.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                ' Same sort key as the state and stop queries.
                stringBuilder.AppendLine("ORDER BY ")
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            ElseIf iDispMode = enDispMode.eDecide Or iDispMode = enDispMode.eDisp Then
                ' Decide and display modes use the same four-table join and filters as the state
                ' query; only the selected columns and the left-joined table differ.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_DETAIL.* ")
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("    ( ")
                stringBuilder.AppendLine("      ( ")
                stringBuilder.AppendLine("        T_JKSDAITYO_BASE")
                ' Application rows are joined by CERTIFICATION_ID, and each one produces its own
                ' row until the WHERE clause filters them.
                stringBuilder.AppendLine("          INNER JOIN ")
                stringBuilder.AppendLine("            T_SHINSEIINFO")
                stringBuilder.AppendLine("          ON ")
                stringBuilder.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stringBuilder.AppendLine("      ) ")
                stringBuilder.AppendLine("      INNER JOIN ")
                ' Every application row is paired with every issue row of the certification; the
                ' SERIAL_NUMBER = APPLY_TIMES test below keeps only the matching pairs.
                stringBuilder.AppendLine("        T_KOJINKOUFUINFO ")
                stringBuilder.AppendLine("      ON ")
                stringBuilder.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stringBuilder.AppendLine("    ) ")
                stringBuilder.AppendLine("    INNER JOIN ")
                ' The management table is reached through the application's school serial number,
                ' and the school filters below apply to it.
                stringBuilder.AppendLine("      T_STATE_MANAGE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stringBuilder.AppendLine("  ) ")
                ' Unlike the search branch, no state table takes part here, so records are chosen
                ' by application and school alone, plus the detail row's year.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_DETAIL")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' Prefecture, school type, school and course codes are quoted with doubled single
                ' quotes.
                stringBuilder.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & Replace(clsDefine._strTDFKCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Keeps only the issue row whose APPLY_TIMES equals the application's
                ' SERIAL_NUMBER, such as 2 with 2.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only application rows whose APPLY_KUBUN equals the quoted literal '09' are kept.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' The Integer serial number is written between quotes, so 7 becomes '7'.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' A base record without a detail row for the year gives NULL here and is dropped
                ' despite the left join.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_DETAIL.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                stringBuilder.AppendLine("ORDER BY ")
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' An iDispMode outside eSearch, eDecide and eDisp leaves the builder empty, giving an
            ' empty string.
            strSQL = stringBuilder.ToString

        Catch ex As Exception
            ' Rethrows to the caller without recovery, so no partial statement is returned.
            Throw ex
        End Try

        ' Reached only when the Try block completes.
        Return strSQL

    End Function
#End Region

#Region "■ SQL生成(児童生徒一覧 停止テーブル選択) <createSQL_SelectJksDaityo_Teishi> ■"
    '********************************************************************************
    '　機能：   児童生徒一覧 停止テーブル用SQL生成関数
    '　引数：   iDispMode            表示モード
    '　　　　   iSchoolSerialNo      学校連番
    '　戻値：   String               SQL
    '　備考：   なし
    '********************************************************************************
    Private Function createSQL_SelectJksDaityo_Teishi(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String

        ' Assigned only inside the Try, so the caller gets either the full statement or the
        ' exception.
        Dim strSQL As String

        Try

            ' Built with AppendLine, so each fragment sits on its own line.
            Dim stringBuilder As New System.Text.StringBuilder

            '----------------------------------------------------------------------------------
            ' ビジネスロジック
            '----------------------------------------------------------------------------------
            If iDispMode = enDispMode.eSearch Then
                ' Search mode for the stop table identifies the school by the base table's own
                ' columns; iSchoolSerialNo is not used on this path.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                ' The base record's SQLite rowid is returned as ROW_ID next to the stop table
                ' columns selected with *.
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("        T_JKSDAITYO_BASE")
                ' The state table is inner-joined only as a filter: base records without a state
                ' row are dropped, and its year and twelve JUKYU_STATE columns decide which
                ' remain.
                stringBuilder.AppendLine("    INNER JOIN ")
                stringBuilder.AppendLine("      T_JKSDAITYO_STATE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stringBuilder.AppendLine("  ) ")
                ' Stop rows are left-joined, but the year test on T_JKSDAITYO_TEISHI at the end of
                ' the WHERE clause drops base records without a stop row for the processing year.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' School type, school and course are quoted with doubled single quotes.
                stringBuilder.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                ' This year test is on the state table and the last one is on the stop table, so a
                ' record needs both rows for the same processing year.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Any of the twelve columns holding '2', '11', '21' or '22' passes the record;
                ' with all twelve outside the list it is dropped.
                stringBuilder.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22')) ")
                stringBuilder.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stringBuilder.AppendLine("       '2' ")
                stringBuilder.AppendLine("      ,'11' ")
                stringBuilder.AppendLine("      ,'21' ")
                stringBuilder.AppendLine("      ,'22'))) ")
                ' A missing stop row gives NULL and fails this test.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                stringBuilder.AppendLine("ORDER BY ")
                ' Same sort key as the state and detail queries.
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
            ElseIf iDispMode = enDispMode.eDecide Or iDispMode = enDispMode.eDisp Then
                ' Decide and display modes use the same four-table join and filters as the other
                ' two functions; only the selected and left-joined table is T_JKSDAITYO_TEISHI.
                stringBuilder.AppendLine("SELECT ")
                stringBuilder.AppendLine("  T_JKSDAITYO_TEISHI.* ")
                stringBuilder.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stringBuilder.AppendLine("FROM ")
                stringBuilder.AppendLine("  ( ")
                stringBuilder.AppendLine("    ( ")
                stringBuilder.AppendLine("      ( ")
                stringBuilder.AppendLine("        T_JKSDAITYO_BASE")
                ' Application rows are joined by CERTIFICATION_ID and filtered later.
                stringBuilder.AppendLine("          INNER JOIN ")
                stringBuilder.AppendLine("            T_SHINSEIINFO")
                stringBuilder.AppendLine("          ON ")
                stringBuilder.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stringBuilder.AppendLine("      ) ")
                stringBuilder.AppendLine("      INNER JOIN ")
                ' Each application row is paired with each issue row of the certification until
                ' the SERIAL_NUMBER = APPLY_TIMES test keeps the matching pairs.
                stringBuilder.AppendLine("        T_KOJINKOUFUINFO ")
                stringBuilder.AppendLine("      ON ")
                stringBuilder.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stringBuilder.AppendLine("    ) ")
                stringBuilder.AppendLine("    INNER JOIN ")
                ' The management table is reached through the application's school serial number,
                ' and the school filters below apply to it.
                stringBuilder.AppendLine("      T_STATE_MANAGE")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stringBuilder.AppendLine("  ) ")
                ' No state table takes part on this path, so records are chosen by application,
                ' school and the stop row's year.
                stringBuilder.AppendLine("  LEFT JOIN T_JKSDAITYO_TEISHI")
                stringBuilder.AppendLine("    ON ")
                stringBuilder.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                stringBuilder.AppendLine(" ")
                stringBuilder.AppendLine("WHERE ")
                stringBuilder.AppendLine("  ( ")
                ' Prefecture, school type, school and course codes are quoted with doubled single
                ' quotes.
                stringBuilder.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & Replace(clsDefine._strTDFKCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "') ")
                stringBuilder.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Keeps only the issue row whose APPLY_TIMES equals the application's
                ' SERIAL_NUMBER.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only application rows whose APPLY_KUBUN equals the quoted literal '09' are kept.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                ' The Integer serial number is written between quotes, so 7 becomes '7'.
                stringBuilder.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                ' A base record without a stop row for the year is dropped here despite the left
                ' join.
                stringBuilder.AppendLine("    AND (T_JKSDAITYO_TEISHI.TARGET_YEAR     = '" & clsDefine._intShoriNendo & "') ")
                stringBuilder.AppendLine("  ) ")
                stringBuilder.AppendLine("ORDER BY ")
                stringBuilder.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            ' An iDispMode outside eSearch, eDecide and eDisp leaves the builder empty, giving an
            ' empty string.
            strSQL = stringBuilder.ToString

        Catch ex As Exception
            ' Rethrows to the caller without recovery, so no partial statement is returned.
            Throw ex
        End Try

        ' Reached only when the Try block completes.
        Return strSQL

    End Function
#End Region

End Class
