' Builds, without running, the SQL text this form uses to read application data for the school
' context held in shared clsDefine fields. Five functions share one inner-join chain from
' T_JKSDAITYO_BASE through two aliases of T_SHINSEIINFO, T_JKSDAITYO_SYUNYU and T_STATE_MANAGE,
' with identical filters. They differ only in the columns returned and, for three of them, a
' left-joined extra table. Three others return a single max value, and one reads base rows under
' looser conditions. The clsDefine values and Me.iSinseiNo are read when a function is called, so
' they must be set first.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Text

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

    '画面でのSQL文の内の文字列

#Region "SQL Create"
    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <param name="bDisp">指定されたシリアル番号で検索する場合True</param>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String

        ' Returns the base-ledger columns for every record that passes the shared join and
        ' filters. A trace entry is written here and again in Finally, so the end entry appears
        ' even when an exception is rethrown.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：開始")

            ' AppendLine ends every fragment with a line break, so fragments that end without a
            ' trailing space, such as the closing "')" of each condition, still never run into the
            ' next keyword.
            Dim sbSQL As New StringBuilder

            With sbSQL

                .AppendLine("select ")
                ' Only this variant returns base columns plus a constant STATUS of '1' on every
                ' row; the other joined variants return another table's columns.
                .AppendLine("  T_JKSDAITYO_BASE.* ")
                ' ROWID is taken from T_JKSDAITYO_BASE in all five joined variants and exposed as
                ' ROW_ID, so each row carries the key of the base row it came from.
                .AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("  ,'1' AS STATUS ")
                .AppendLine("from ")
                ' The nested parentheses apply the joins one pair at a time: base to
                ' SHINSEIINFO_1, then SHINSEIINFO_2, then SYUNYU, then STATE_MANAGE. Because all
                ' of them are INNER JOINs, the grouping does not change which rows come back.
                .AppendLine("  ( ")
                .AppendLine("    ( ")
                .AppendLine("      ( ")
                .AppendLine("        T_JKSDAITYO_BASE ")
                .AppendLine("          INNER JOIN ")
                ' T_SHINSEIINFO is joined twice on the same CERTIFICATION_ID. The WHERE clause
                ' then requires alias _1 to have APPLY_KUBUN '01' and alias _2 to have '04', both
                ' with STATUS '1'. A certification lacking either record yields no row, and one
                ' with two matching '04' records yields two rows.
                .AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
                .AppendLine("      ) ")
                .AppendLine("        INNER JOIN ")
                .AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
                .AppendLine("        ON ")
                .AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
                .AppendLine("    ) ")
                .AppendLine("      INNER JOIN ")
                .AppendLine("        T_JKSDAITYO_SYUNYU ")
                .AppendLine("      ON ")
                ' SYUNYU is matched on both CERTIFICATION_ID and SERIAL_NUMBER of alias _2, so the
                ' income row must belong to that specific '04' application record rather than to
                ' any record of the certification.
                .AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                .AppendLine("  ) ")
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_STATE_MANAGE ")
                .AppendLine("    ON ")
                ' Both aliases must name the same T_STATE_MANAGE row through SCHOOL_SERIAL_NUMBER.
                ' Two application records that point at different state rows are therefore
                ' excluded.
                .AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine(" ")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' Each school-context string from clsDefine is passed through clsDBCommon.RpKg and
                ' then placed between single quotes in the statement text.
                .AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
                ' The year value is concatenated directly, without RpKg, and compared as quoted
                ' text. A value of 5, for example, produces TARGET_YEAR='5'.
                .AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
                'シリアル番号指定で検索する場合
                If bDisp Then
                    ' With the default bDisp of False this condition is absent and every state row
                    ' for the school context qualifies. When iSinseiNo is 3, for example, the line
                    ' reads SERIAL_NUMBER='3'. It sits inside the AND group, so it can only narrow
                    ' the result.
                    .AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & Me.iSinseiNo.ToString() & "')")
                End If
                ' These codes and the CREDIT_FLAG condition are repeated verbatim in the other
                ' four joined variants. If one copy changes alone, the variants stop describing
                ' the same base rows.
                .AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
                .AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
                .AppendLine("  ) ")

                .AppendLine("ORDER BY ")
                ' All five joined variants sort first by REGISTER_ID, so for the same inputs their
                ' rows follow the same base-row sequence.
                .AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            End With

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <param name="bDisp">指定されたシリアル番号で検索する場合True</param>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String

        ' Uses the same join chain and filters as CreateSQL_JksBaseSinseiData_Search but returns
        ' the T_JKSDAITYO_SYUNYU columns, without the constant STATUS column.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：開始")

            Dim sbSQL As New StringBuilder

            With sbSQL

                .AppendLine("select ")
                ' Because SYUNYU is joined through alias _2's serial number, each row here is the
                ' income record of the qualifying '04' application.
                .AppendLine("  T_JKSDAITYO_SYUNYU.* ")
                ' ROW_ID still comes from the base table, so each income row can be related to its
                ' base row from the first query.
                .AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("from ")
                .AppendLine("  ( ")
                .AppendLine("    ( ")
                .AppendLine("      ( ")
                .AppendLine("        T_JKSDAITYO_BASE ")
                .AppendLine("          INNER JOIN ")
                .AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
                .AppendLine("      ) ")
                .AppendLine("        INNER JOIN ")
                .AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
                .AppendLine("        ON ")
                .AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
                .AppendLine("    ) ")
                .AppendLine("      INNER JOIN ")
                .AppendLine("        T_JKSDAITYO_SYUNYU ")
                .AppendLine("      ON ")
                .AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                .AppendLine("  ) ")
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_STATE_MANAGE ")
                .AppendLine("    ON ")
                .AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine(" ")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                .AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
                'シリアル番号指定で検索する場合
                If bDisp Then
                    ' Same serial-number narrowing as the base query, read from Me.iSinseiNo at
                    ' call time.
                    .AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & Me.iSinseiNo.ToString() & "')")
                End If
                .AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
                .AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
                .AppendLine("  ) ")

                .AppendLine("ORDER BY ")
                ' Ordered by REGISTER_ID like the base query, so rows appear in the same base-row
                ' order.
                .AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            End With

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <param name="bDisp">指定されたシリアル番号で検索する場合True</param>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_State(Optional ByVal bDisp As Boolean = False) As String

        ' Returns the T_JKSDAITYO_STATE columns for each qualifying base record, with the four
        ' inner joins kept unchanged and one LEFT JOIN added on top.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_State：開始")

            Dim sbSQL As New StringBuilder

            With sbSQL

                .AppendLine("select ")
                .AppendLine("  T_JKSDAITYO_STATE.* ")
                .AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("from ")
                ' The extra outer parenthesis wraps the whole inner-join chain, so the LEFT JOIN
                ' below is applied to its result as one unit.
                .AppendLine("  ( ")
                .AppendLine("  ( ")
                .AppendLine("    ( ")
                .AppendLine("      ( ")
                .AppendLine("        T_JKSDAITYO_BASE ")
                .AppendLine("          INNER JOIN ")
                .AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
                .AppendLine("      ) ")
                .AppendLine("        INNER JOIN ")
                .AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
                .AppendLine("        ON ")
                .AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
                .AppendLine("    ) ")
                .AppendLine("      INNER JOIN ")
                .AppendLine("        T_JKSDAITYO_SYUNYU ")
                .AppendLine("      ON ")
                .AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                .AppendLine("  ) ")
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_STATE_MANAGE ")
                .AppendLine("    ON ")
                .AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("    ) ")
                ' As a LEFT JOIN, it keeps base records that have no STATE row; their STATE
                ' columns come back null while ROW_ID is still filled. A base record with two
                ' STATE rows appears twice.
                .AppendLine("      LEFT JOIN T_JKSDAITYO_STATE ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                .AppendLine(" ")
                .AppendLine("WHERE ")
                ' The WHERE clause never tests T_JKSDAITYO_STATE columns. A condition on them
                ' added here would drop base records that have no STATE row and make the join
                ' behave like an inner one.
                .AppendLine("  ( ")
                .AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
                'シリアル番号指定で検索する場合
                If bDisp Then
                    .AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & Me.iSinseiNo.ToString() & "')")
                End If
                .AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
                .AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
                .AppendLine("  ) ")

                .AppendLine("ORDER BY ")
                ' Sorting by REGISTER_ID, then STATE.TARGET_YEAR keeps each base record's STATE
                ' rows together in ascending year order.
                .AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            End With

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_State：終了")
        End Try

    End Function
    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <param name="bDisp">指定されたシリアル番号で検索する場合True</param>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Kasan(Optional ByVal bDisp As Boolean = False) As String

        ' Same construction as Search_JksDaityo_State, but the left-joined table is
        ' T_JKSDAITYO_KASAN, matched on CERTIFICATION_ID.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Kasan：開始")

            Dim sbSQL As New StringBuilder

            With sbSQL

                .AppendLine("select ")
                .AppendLine("  T_JKSDAITYO_KASAN.* ")
                .AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("from ")
                .AppendLine("  ( ")
                .AppendLine("  ( ")
                .AppendLine("    ( ")
                .AppendLine("      ( ")
                .AppendLine("        T_JKSDAITYO_BASE ")
                .AppendLine("          INNER JOIN ")
                .AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
                .AppendLine("      ) ")
                .AppendLine("        INNER JOIN ")
                .AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
                .AppendLine("        ON ")
                .AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
                .AppendLine("    ) ")
                .AppendLine("      INNER JOIN ")
                .AppendLine("        T_JKSDAITYO_SYUNYU ")
                .AppendLine("      ON ")
                .AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                .AppendLine("  ) ")
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_STATE_MANAGE ")
                .AppendLine("    ON ")
                .AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("    ) ")
                ' Base records without KASAN rows still appear once with null KASAN columns, and
                ' one with several KASAN rows appears once per row.
                .AppendLine("      LEFT JOIN T_JKSDAITYO_KASAN ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                .AppendLine(" ")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                .AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
                'シリアル番号指定で検索する場合
                If bDisp Then
                    ' Same optional serial-number condition, inside the AND group.
                    .AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & Me.iSinseiNo.ToString() & "')")
                End If
                .AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
                .AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
                .AppendLine("  ) ")

                .AppendLine("ORDER BY ")
                ' Groups each base record's KASAN rows together, ordered by their TARGET_YEAR.
                .AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            End With

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Kasan：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <param name="bDisp">指定されたシリアル番号で検索する場合True</param>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_Detail(Optional ByVal bDisp As Boolean = False) As String

        ' Same construction again, left-joining T_JKSDAITYO_DETAIL so that every qualifying base
        ' record appears even without detail rows.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Detail：開始")

            Dim sbSQL As New StringBuilder

            With sbSQL

                .AppendLine("select ")
                .AppendLine("  T_JKSDAITYO_DETAIL.* ")
                .AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("from ")
                .AppendLine("  ( ")
                .AppendLine("  ( ")
                .AppendLine("    ( ")
                .AppendLine("      ( ")
                .AppendLine("        T_JKSDAITYO_BASE ")
                .AppendLine("          INNER JOIN ")
                .AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
                .AppendLine("      ) ")
                .AppendLine("        INNER JOIN ")
                .AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
                .AppendLine("        ON ")
                .AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
                .AppendLine("    ) ")
                .AppendLine("      INNER JOIN ")
                .AppendLine("        T_JKSDAITYO_SYUNYU ")
                .AppendLine("      ON ")
                .AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                .AppendLine("  ) ")
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_STATE_MANAGE ")
                .AppendLine("    ON ")
                .AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                .AppendLine("    ) ")
                ' Null DETAIL columns mark a base record that has no detail rows. Several detail
                ' rows per certification multiply the output rows.
                .AppendLine("      LEFT JOIN T_JKSDAITYO_DETAIL ")
                .AppendLine("          ON ")
                .AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
                .AppendLine(" ")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                .AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                .AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
                'シリアル番号指定で検索する場合
                If bDisp Then
                    .AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & Me.iSinseiNo.ToString() & "')")
                End If
                .AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
                .AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
                .AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
                .AppendLine("  ) ")

                .AppendLine("ORDER BY ")
                ' REGISTER_ID first keeps this result aligned with the other joined queries, and
                ' TARGET_YEAR orders the detail rows within each base record.
                .AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            End With

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Detail：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_OldJksData_Search() As String

        ' Reads base rows joined only to T_JKSDAITYO_SYUNYU, with no T_SHINSEIINFO or
        ' T_STATE_MANAGE conditions and no prefecture, course or year filter.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：開始")

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT T_JKSDAITYO_BASE.* ")
            ' Only base columns are selected, but a base row matching several SYUNYU rows is
            ' returned once per SYUNYU row.
            sbSQL.AppendLine("FROM T_JKSDAITYO_BASE INNER JOIN T_JKSDAITYO_SYUNYU")
            sbSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID")
            '旧ナンバリング条件
            sbSQL.AppendLine("AND T_JKSDAITYO_BASE.DELETE_FLG = 0")
            ' These school conditions are part of the ON clause rather than a WHERE clause. For an
            ' INNER JOIN this filters the same rows a WHERE would.
            sbSQL.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSQL.AppendLine("ORDER BY  T_JKSDAITYO_BASE.REGISTER_ID")
            ' This trailing empty line only adds a line break and does not change the statement.
            sbSQL.AppendLine("")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksStateMaxGet() As String

        ' Returns one row, SRL_MAX, holding the highest T_STATE_MANAGE serial for the prefecture,
        ' school type, school and course across all years and SYORI_KBN values. MAX over no rows
        ' is null, and ifnull turns that into 0: serials 1, 2 and 5 give 5, and no rows give 0.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksStateMaxGet：開始")

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SRL_MAX ")
            sbSQL.AppendLine("FROM   T_STATE_MANAGE  ")
            sbSQL.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("AND    SCHOOL_ID  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSQL.AppendLine("AND    COURSE  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksStateMaxGet：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ModifyMaxGet() As String

        ' Returns one row, MDFY_MAX, holding the highest MODIFY_TIMES among state rows for the
        ' current school context and year with SYORI_KBN '01' and STATUS 1. No matching rows give
        ' 0 through ifnull.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：開始")

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ifnull(  max( MODIFY_TIMES ) , 0 ) as MDFY_MAX ")
            sbSQL.AppendLine("FROM   T_STATE_MANAGE  ")
            sbSQL.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("AND    SCHOOL_ID  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSQL.AppendLine("AND    COURSE  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            sbSQL.AppendLine("AND    TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSQL.AppendLine("AND    SYORI_KBN = '01'")
            ' STATUS is compared with an unquoted number here, while the joined queries compare
            ' T_SHINSEIINFO STATUS with the quoted text '1'.
            sbSQL.AppendLine("AND    STATUS = 1 ")


            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：終了")
        End Try

    End Function

    ''' <summary>
    ''' 検索用SQLの作成を行う処理
    ''' </summary>
    ''' <returns>作成した検索文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoMaxGet(ByVal dCertificationID As String) As String

        ' Returns one row, SERIAL_MAX, holding the highest T_SHINSEIINFO serial for the given
        ' certification, whatever the status or APPLY_KUBUN of those rows. Serials 1 and 2 give 2,
        ' and a certification with no records gives 0.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：開始")

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sbSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            ' The certification ID argument goes through clsDBCommon.RpKg before being quoted,
            ' like the clsDefine values in the other functions.
            sbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            Return sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_CorrectMaxGet：終了")
        End Try

    End Function

#End Region


End Class
