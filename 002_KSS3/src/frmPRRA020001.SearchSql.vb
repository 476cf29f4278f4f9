' Builds the SQL text this form runs against its SQLite database: five SELECTs that each fetch one
' related table's rows for the base register records, plus a lookup, a count and a delete on
' T_STATE_MANAGE. Every statement is assembled with a StringBuilder by string concatenation. The
' TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE and TARGET_YEAR conditions come from shared clsDefine
' fields, so those fields decide which rows any statement touches and must hold the intended
' selection before a builder is called. String values pass through EscapeLiteral so that an
' embedded single quote is doubled rather than closing the literal. None of the methods touch the
' database; each returns the statement as a string.
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Text

Partial Public Class frmPRRA020001
  Inherits Form

  '---------------------------------------------------------------------------
  'テーブル定義
  '---------------------------------------------------------------------------

  '--------------------------------------------------------------------------------------------------------'
  '   【SQL】帳票用データ抽出 　(高等専攻科修学者（単位制）
  '     引数：③  bDisp  一括処理か否か  True：指定の学校情報のみ。  False：全ての学校情報
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function Search_JksDaityo_State(Optional ByVal bDisp As Boolean = False) As String
    ' The Catch below only rethrows. The block's effect is that the Finally writes the end trace
    ' entry whether the build returns or throws, so together with the start entry it brackets
    ' every call in the trace log.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_State：開始", Nothing)

      'SQL文
      Dim strSqlSelect As New StringBuilder

      ' Each result row carries every column of T_JKSDAITYO_STATE plus the SQLite rowid of the
      ' matching T_JKSDAITYO_BASE row, exposed as ROW_ID. Because the state table is left-joined,
      ' its columns are NULL for a base record that has no state row, while ROW_ID is still
      ' filled.
      strSqlSelect.AppendLine("select ")
      strSqlSelect.AppendLine("  T_JKSDAITYO_STATE.* ")
      strSqlSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
      strSqlSelect.AppendLine("from ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ( ")
      strSqlSelect.AppendLine("      ( ")
      ' The nested parentheses fix the join order: base to first application, then to second
      ' application, then to income, then to state management, and only then the left join of the
      ' table being read.
      strSqlSelect.AppendLine("        T_JKSDAITYO_BASE ")
      strSqlSelect.AppendLine("          INNER JOIN ")
      ' T_SHINSEIINFO is joined twice under two aliases so that one base record can be matched
      ' against two different application rows at the same time. The WHERE clause pins alias 1 to
      ' APPLY_KUBUN '01' and alias 2 to '04', so a base record is returned only if it has both
      ' kinds of application.
      strSqlSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("      ) ")
      strSqlSelect.AppendLine("        INNER JOIN ")
      strSqlSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
      strSqlSelect.AppendLine("        ON ")
      strSqlSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("    ) ")
      strSqlSelect.AppendLine("      INNER JOIN ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
      strSqlSelect.AppendLine("      ON ")
      ' The income row must match the '04' application on both CERTIFICATION_ID and SERIAL_NUMBER.
      ' A base record whose '04' application has no such T_JKSDAITYO_SYUNYU row is dropped, and
      ' several matching income rows repeat every output row once per income row.
      strSqlSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
      strSqlSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("    INNER JOIN ")
      strSqlSelect.AppendLine("      T_STATE_MANAGE ")
      strSqlSelect.AppendLine("    ON ")
      ' Both applications must point at the same T_STATE_MANAGE row. For example, if alias 1 has
      ' SCHOOL_SERIAL_NUMBER 5 and alias 2 has 6, no single state row can equal both, and the
      ' record drops out of the result.
      strSqlSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("    ) ")
      ' LEFT rather than INNER, so each selected base record is listed even when it has no state
      ' row yet. Each extra state row for the same CERTIFICATION_ID adds one more output row for
      ' that record.
      strSqlSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_STATE ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
      strSqlSelect.AppendLine(" ")
      strSqlSelect.AppendLine("WHERE ")
      strSqlSelect.AppendLine("  ( ")
      ' These conditions tie the query to the selection held in clsDefine. The four string values
      ' are escaped; _intShoriNendo is concatenated without escaping and placed inside quotes, so
      ' TARGET_YEAR is compared as text.
      strSqlSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & EscapeLiteral(clsDefine._strTDFKCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeLiteral(clsDefine._strSchoolShu) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeLiteral(clsDefine._strSchoolCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & EscapeLiteral(clsDefine._strSchoolCource) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
      ' As in the other queries, students under a processing class other than '01' are left out.
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
      ' When bDisp is True the result is narrowed to the one T_STATE_MANAGE SERIAL_NUMBER equal to
      ' the form's iSinseiNo. When it is False, or omitted, every state row matching the selection
      ' contributes.
      If bDisp = True Then
        strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
      End If
      ' Both applications must have STATUS '2' and the base record must have CREDIT_FLAG '1'. A
      ' record that fails any one of these is left out even when every join matched.
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
      strSqlSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("ORDER BY ")
      ' Rows are grouped by REGISTER_ID and, within one register, ordered by the state table's
      ' TARGET_YEAR ascending. SQLite sorts NULL before other values, so a record with no state
      ' row still sits at its REGISTER_ID position as one NULL-filled row.
      strSqlSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

      ' ToString returns the whole statement with a line break after each appended piece, which
      ' keeps tokens from separate pieces apart.
      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_State：終了", Nothing)
    End Try
  End Function

  '--------------------------------------------------------------------------------------------------------'
  '   【SQL】帳票用データ抽出 　(高等専攻科修学者（単位制）
  '     引数：③  bDisp  一括処理か否か  True：指定の学校情報のみ。  False：全ての学校情報
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function Search_JksDaityo_Kasan(Optional ByVal bDisp As Boolean = False) As String
    ' Same statement shape, joins and filters as Search_JksDaityo_State, with T_JKSDAITYO_KASAN
    ' used for the selected columns, the left join and the secondary sort key.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_Kasan：開始", Nothing)

      'SQL文
      Dim strSqlSelect As New StringBuilder

      strSqlSelect.AppendLine("select ")
      ' Returns every T_JKSDAITYO_KASAN column plus the base record's rowid as ROW_ID. The KASAN
      ' columns are NULL when the base record has no KASAN row.
      strSqlSelect.AppendLine("  T_JKSDAITYO_KASAN.* ")
      strSqlSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
      strSqlSelect.AppendLine("from ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ( ")
      strSqlSelect.AppendLine("      ( ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_BASE ")
      strSqlSelect.AppendLine("          INNER JOIN ")
      strSqlSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("      ) ")
      strSqlSelect.AppendLine("        INNER JOIN ")
      strSqlSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
      strSqlSelect.AppendLine("        ON ")
      strSqlSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("    ) ")
      strSqlSelect.AppendLine("      INNER JOIN ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
      strSqlSelect.AppendLine("      ON ")
      strSqlSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
      strSqlSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("    INNER JOIN ")
      strSqlSelect.AppendLine("      T_STATE_MANAGE ")
      strSqlSelect.AppendLine("    ON ")
      strSqlSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("    ) ")
      ' Left join, so a selected base record with no KASAN row still yields exactly one row, and
      ' one with three KASAN rows yields three.
      strSqlSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_KASAN ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
      strSqlSelect.AppendLine(" ")
      strSqlSelect.AppendLine("WHERE ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & EscapeLiteral(clsDefine._strTDFKCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeLiteral(clsDefine._strSchoolShu) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeLiteral(clsDefine._strSchoolCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & EscapeLiteral(clsDefine._strSchoolCource) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
      ' bDisp works as in the other queries: True adds the single SERIAL_NUMBER condition taken
      ' from iSinseiNo.
      If bDisp = True Then
        strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
      End If
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
      strSqlSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("ORDER BY ")
      ' Ordered by REGISTER_ID, then by the KASAN row's TARGET_YEAR, so a record's rows come out
      ' oldest year first.
      strSqlSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_Kasan：終了", Nothing)
    End Try
  End Function

  '--------------------------------------------------------------------------------------------------------'
  '   【SQL】帳票用データ抽出 　(高等専攻科修学者（単位制）
  '     引数：③  bDisp  一括処理か否か  True：指定の学校情報のみ。  False：全ての学校情報
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function Search_JksDaityo_Detail(Optional ByVal bDisp As Boolean = False) As String
    ' Same statement shape, joins and filters as Search_JksDaityo_State, reading
    ' T_JKSDAITYO_DETAIL instead of the state table.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_Detail：開始", Nothing)

      'SQL文
      Dim strSqlSelect As New StringBuilder

      strSqlSelect.AppendLine("select ")
      ' Every T_JKSDAITYO_DETAIL column plus ROW_ID from the base row. The DETAIL columns are NULL
      ' for a base record without detail rows.
      strSqlSelect.AppendLine("  T_JKSDAITYO_DETAIL.* ")
      strSqlSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
      strSqlSelect.AppendLine("from ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ( ")
      strSqlSelect.AppendLine("      ( ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_BASE ")
      strSqlSelect.AppendLine("          INNER JOIN ")
      strSqlSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("      ) ")
      strSqlSelect.AppendLine("        INNER JOIN ")
      strSqlSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
      strSqlSelect.AppendLine("        ON ")
      strSqlSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("    ) ")
      strSqlSelect.AppendLine("      INNER JOIN ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
      strSqlSelect.AppendLine("      ON ")
      strSqlSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
      strSqlSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("    INNER JOIN ")
      strSqlSelect.AppendLine("      T_STATE_MANAGE ")
      strSqlSelect.AppendLine("    ON ")
      strSqlSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("    ) ")
      ' Left join on CERTIFICATION_ID only, so one output row is produced for each detail row of a
      ' selected base record, or a single NULL-filled row when it has none.
      strSqlSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_DETAIL ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
      strSqlSelect.AppendLine(" ")
      strSqlSelect.AppendLine("WHERE ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & EscapeLiteral(clsDefine._strTDFKCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeLiteral(clsDefine._strSchoolShu) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeLiteral(clsDefine._strSchoolCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & EscapeLiteral(clsDefine._strSchoolCource) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
      If bDisp = True Then
        strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
      End If
      ' STATUS '2' on both applications, the same as the STATE and KASAN queries, so these three
      ' select the same base records.
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
      strSqlSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("ORDER BY ")
      ' The secondary sort on the detail row's TARGET_YEAR keeps each register's detail rows in
      ' year order.
      strSqlSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_JksDaityo_Detail：終了", Nothing)
    End Try
  End Function

  '--------------------------------------------------------------------------------------------------------'
  '   【SQL】帳票用データ抽出 　(高等専攻科修学者（単位制）
  '     引数：③  bDisp  一括処理か否か  True：指定の学校情報のみ。  False：全ての学校情報
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function Search_GroupInfo(Optional ByVal bDisp As Boolean = False) As String
    ' Uses the same join skeleton as the three queries above, but with three differences that
    ' change what comes back: T_GROUP_INFO is inner-joined, the applications must have STATUS '1'
    ' instead of '2', and rows are ordered by REGISTER_ID only.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_GroupInfo：開始", Nothing)

      'SQL文
      Dim strSqlSelect As New StringBuilder

      strSqlSelect.AppendLine("select ")
      ' Every T_GROUP_INFO column plus the base record's rowid as ROW_ID. Because the join is
      ' inner, none of these columns come from an unmatched row.
      strSqlSelect.AppendLine("  T_GROUP_INFO.* ")
      strSqlSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
      strSqlSelect.AppendLine("from ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ( ")
      strSqlSelect.AppendLine("      ( ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_BASE ")
      strSqlSelect.AppendLine("          INNER JOIN ")
      strSqlSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("      ) ")
      strSqlSelect.AppendLine("        INNER JOIN ")
      strSqlSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
      strSqlSelect.AppendLine("        ON ")
      strSqlSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("    ) ")
      strSqlSelect.AppendLine("      INNER JOIN ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
      strSqlSelect.AppendLine("      ON ")
      strSqlSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
      strSqlSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("    INNER JOIN ")
      strSqlSelect.AppendLine("      T_STATE_MANAGE ")
      strSqlSelect.AppendLine("    ON ")
      strSqlSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("    ) ")
      ' INNER JOIN, so a base record with no T_GROUP_INFO row produces nothing at all. By
      ' contrast, the left-joined queries still yield one NULL-filled row for such a record.
      strSqlSelect.AppendLine("      INNER JOIN T_GROUP_INFO ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
      strSqlSelect.AppendLine(" ")
      strSqlSelect.AppendLine("WHERE ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & EscapeLiteral(clsDefine._strTDFKCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeLiteral(clsDefine._strSchoolShu) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeLiteral(clsDefine._strSchoolCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & EscapeLiteral(clsDefine._strSchoolCource) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
      If bDisp = True Then
        strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
      End If
      ' STATUS '1' selects a different set of applications from the STATUS '2' queries. A record
      ' whose applications are at '2' is not returned here, and one at '1' is not returned there.
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
      strSqlSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("ORDER BY ")
      ' There is no secondary key, so several group rows for one REGISTER_ID come back in whatever
      ' order SQLite produces them.
      strSqlSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_GroupInfo：終了", Nothing)
    End Try
  End Function

  '--------------------------------------------------------------------------------------------------------'
  '   【SQL】帳票用データ抽出 　(高等専攻科修学者（単位制）
  '     引数：③  bDisp  一括処理か否か  True：指定の学校情報のみ。  False：全ての学校情報
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function Search_JyuTanni(Optional ByVal bDisp As Boolean = False) As String
    ' Uses Search_GroupInfo's STATUS '1' filter and REGISTER_ID-only ordering, but left-joins
    ' T_JKSDAITYO_UNITS. A selected base record without unit rows therefore still appears once,
    ' with NULL unit columns.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_GroupInfo：開始", Nothing)

      'SQL文
      Dim strSqlSelect As New StringBuilder

      strSqlSelect.AppendLine("select ")
      ' Every T_JKSDAITYO_UNITS column plus the base record's rowid as ROW_ID, which lets rows be
      ' matched back to their base record even when the unit columns are NULL.
      strSqlSelect.AppendLine("  T_JKSDAITYO_UNITS.* ")
      strSqlSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
      strSqlSelect.AppendLine("from ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ( ")
      strSqlSelect.AppendLine("      ( ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_BASE ")
      strSqlSelect.AppendLine("          INNER JOIN ")
      strSqlSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("      ) ")
      strSqlSelect.AppendLine("        INNER JOIN ")
      strSqlSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
      strSqlSelect.AppendLine("        ON ")
      strSqlSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
      strSqlSelect.AppendLine("    ) ")
      strSqlSelect.AppendLine("      INNER JOIN ")
      strSqlSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
      strSqlSelect.AppendLine("      ON ")
      strSqlSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
      strSqlSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("    INNER JOIN ")
      strSqlSelect.AppendLine("      T_STATE_MANAGE ")
      strSqlSelect.AppendLine("    ON ")
      strSqlSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
      strSqlSelect.AppendLine("    ) ")
      ' Left join on CERTIFICATION_ID: one output row per unit row of each selected base record.
      strSqlSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_UNITS ")
      strSqlSelect.AppendLine("          ON ")
      strSqlSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")
      strSqlSelect.AppendLine(" ")
      strSqlSelect.AppendLine("WHERE ")
      strSqlSelect.AppendLine("  ( ")
      strSqlSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & EscapeLiteral(clsDefine._strTDFKCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeLiteral(clsDefine._strSchoolShu) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeLiteral(clsDefine._strSchoolCode) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & EscapeLiteral(clsDefine._strSchoolCource) & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
      strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
      If bDisp = True Then
        strSqlSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
      End If
      ' Both applications at STATUS '1' and the base record at CREDIT_FLAG '1', the same record
      ' set as Search_GroupInfo except that records without group rows are kept here.
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
      strSqlSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
      strSqlSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
      strSqlSelect.AppendLine("  ) ")
      strSqlSelect.AppendLine("ORDER BY ")
      ' Only REGISTER_ID is sorted, so unit rows within one register have no defined order.
      strSqlSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]Search_GroupInfo：終了", Nothing)
    End Try
  End Function

  '------------------------------------------------------------------------------------------------------------------------
  '   【SQL】状態管理マスタより処理区分を取得する。
  '     引数：serialNum　順列番号
  '     戻値：String SQL文
  '------------------------------------------------------------------------------------------------------------------------
  Private Function CreateSQL_SearchSinseiRenban(ByVal serialNum As String) As String
    ' Builds a lookup of SYORI_KBN for the state rows identified by the clsDefine selection plus
    ' serialNum; no trace entries are written. No match returns no rows, and duplicate keys return
    ' one row per duplicate.
    Try
      Dim strSqlSelect As New StringBuilder

      strSqlSelect.AppendLine("SELECT SYORI_KBN ")
      strSqlSelect.AppendLine("FROM T_STATE_MANAGE ")
      ' The first five conditions match the selection used by the report queries; only
      ' SERIAL_NUMBER comes from the argument.
      strSqlSelect.AppendLine("WHERE TDFK_ID = '" & EscapeLiteral(clsDefine._strTDFKCode) & "'")
      strSqlSelect.AppendLine(" AND SCHOOL_SYU = '" & EscapeLiteral(clsDefine._strSchoolShu) & "' ")
      strSqlSelect.AppendLine(" AND SCHOOL_ID = '" & EscapeLiteral(clsDefine._strSchoolCode) & "' ")
      strSqlSelect.AppendLine(" AND COURSE = '" & EscapeLiteral(clsDefine._strSchoolCource) & "' ")
      strSqlSelect.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
      ' serialNum goes through EscapeLiteral, so a quote inside it is doubled instead of ending
      ' the literal.
      strSqlSelect.AppendLine(" AND SERIAL_NUMBER = '" & EscapeLiteral(serialNum) & "' ")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  '---------------------------------------------------------------------------------------------------------'
  '   【SQL】申請の有無を取得する。
  '     引数　pStrCertificationStatus:認定区分
  '     戻値：SQL文
  '---------------------------------------------------------------------------------------------------------
  Private Function CreateSQL_SearchStudentShinsei(ByVal pStrCertificationStatus As String) As String
    ' Builds a count of the applications with the given CERTIFICATION_ID whose state row belongs
    ' to this school and course but is not at SYORI_KBN '01'.
    Try
      Dim strSqlSelect As New StringBuilder
      ' COUNT(*) yields exactly one row, with 0 when nothing matches, so the result can be read
      ' without first checking for an empty set.
      strSqlSelect.AppendLine("SELECT COUNT(*) AS COUNT ")
      strSqlSelect.AppendLine("FROM T_SHINSEIINFO ")
      strSqlSelect.AppendLine("INNER JOIN T_STATE_MANAGE ")
      strSqlSelect.AppendLine("ON ")
      strSqlSelect.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
      ' The parameter is compared with T_SHINSEIINFO.CERTIFICATION_ID and is escaped like the
      ' other string values.
      strSqlSelect.AppendLine("WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & EscapeLiteral(pStrCertificationStatus) & "' ")
      ' Only SCHOOL_SYU, SCHOOL_ID and COURSE are fixed here. TDFK_ID and TARGET_YEAR are not
      ' filtered, so matching applications under any TARGET_YEAR are counted.
      strSqlSelect.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU = '" & EscapeLiteral(clsDefine._strSchoolShu) & "' ")
      strSqlSelect.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID = '" & EscapeLiteral(clsDefine._strSchoolCode) & "' ")
      strSqlSelect.AppendLine(" AND T_STATE_MANAGE.COURSE = '" & EscapeLiteral(clsDefine._strSchoolCource) & "' ")
      ' The complement of the SYORI_KBN '01' filter used by the report queries: only applications
      ' under state rows at any other SYORI_KBN are counted.
      strSqlSelect.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN <> '01' ")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  '------------------------------------------------------------------------------------------------------------------------
  '   【SQL】状態管理マスタより該当レコードを削除する。
  '     引数：serialNum　順列番号
  '     戻値：String SQL文
  '------------------------------------------------------------------------------------------------------------------------
  Private Function CreateSQL_DeleteStateManegeMax(ByVal serialNum As String) As String
    ' Builds a DELETE keyed exactly like CreateSQL_SearchSinseiRenban, so that lookup run with the
    ' same serialNum reads the SYORI_KBN of the row this statement removes.
    Try
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_DeleteStateManegeMax：開始", Nothing)

      Dim strSqlSelect As New StringBuilder

      ' Every T_STATE_MANAGE row matching all six conditions is removed. With no match the
      ' statement deletes nothing and raises no error.
      strSqlSelect.AppendLine("DELETE ")
      strSqlSelect.AppendLine("FROM T_STATE_MANAGE ")
      strSqlSelect.AppendLine("WHERE TDFK_ID = '" & EscapeLiteral(clsDefine._strTDFKCode) & "'")
      strSqlSelect.AppendLine(" AND SCHOOL_SYU = '" & EscapeLiteral(clsDefine._strSchoolShu) & "' ")
      strSqlSelect.AppendLine(" AND SCHOOL_ID = '" & EscapeLiteral(clsDefine._strSchoolCode) & "' ")
      strSqlSelect.AppendLine(" AND COURSE = '" & EscapeLiteral(clsDefine._strSchoolCource) & "' ")
      ' TARGET_YEAR is compared as quoted text, as in the other statements, so the stored value
      ' must match the year's string form.
      strSqlSelect.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
      strSqlSelect.AppendLine(" AND SERIAL_NUMBER = '" & EscapeLiteral(serialNum) & "' ")

      Return strSqlSelect.ToString

    Catch ex As Exception
      Throw ex
    Finally
      clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_DeleteStateManegeMax：終了", Nothing)
    End Try
  End Function

  '------------------------------------------------------------------'
  '　シリアル番号
  '------------------------------------------------------------------'

  '------------------------------------------------------------------'
  '　SQL文字列リテラル用に単一引用符を二重化する
  '------------------------------------------------------------------'
  Private Shared Function EscapeLiteral(ByVal value As String) As String
    ' A Nothing value is turned into an empty string before the replacement. Each single quote is
    ' doubled, so ab'c becomes ab''c, which SQLite reads back inside '...' as ab'c.
    Return If(value, String.Empty).Replace("'", "''")
  End Function

End Class
