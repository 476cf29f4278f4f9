' Builds the SQL text for this form's credit-system certification screen and loads the query
' results into a caller-supplied DataSet. One builder returns an UPDATE that writes a document
' number into T_JKSDAITYO_BASE. Five SELECT builders share one join and filter skeleton. That
' skeleton pairs each base record with two application rows, its income row and the school's
' state-management row, all scoped to the school, course and year held in clsDefine. DataSearch
' opens the school database, fills the base table first, and fills the four dependent tables only
' when the base query returned rows. Every builder takes the same optional bDisp switch, which
' narrows all result sets to the application serial number in iSinseiNo.
Option Explicit On

Imports CASTCommon
Imports System.Text
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports

Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

    '使用テーブル名
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
    ''' <summary>
    ''' These names are spliced into the query text. T_JKSDAITYO_SYUNYU also serves as the DataSet
    ''' table key in DataSearch, so the SQL table name and the in-memory table name stay identical.
    ''' </summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"

    ''' <summary>
    ''' 文書番号を登録するUPDATE文作成 -- 2014/11/10
    ''' </summary>
    Private Function CreateSQL_UpdateBunsyoBangou(ByVal dCertificationID As String, status As String) As String

        ' The Finally block writes the end trace whether the SQL is built or an exception escapes,
        ' so start and end entries always appear in pairs in the log.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_UpdateBunsyoBangou：開始", Nothing)

            ' The statement is assembled line by line. Each AppendLine adds a line break, which
            ' separates the clauses.
            Dim sql As New StringBuilder

            sql.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            ' Only the exact string "2" writes the OK number column. Any other value writes the NG
            ' column from the NG text box, and that includes Nothing or an empty string, which VB
            ' string comparison treats as unequal to "2".
            If status = "2" Then
                ' The box's text goes through clsDBCommon.RpKg before it is wrapped in single
                ' quotes, the same as the NG text and the certification ID below.
                sql.AppendLine("SET CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                sql.AppendLine("SET CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If

            ' For status "2" and ID "A1", the result reads UPDATE T_JKSDAITYO_BASE / SET
            ' CBUNSYO_NO_OK = '<RpKg of the OK text>' / WHERE CERTIFICATION_ID = '<RpKg of A1>'.
            ' Every base row carrying that ID is updated.
            sql.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")

            ' Only the statement text is returned. Running it is left to the caller.
            Return sql.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_UpdateBunsyoBangou：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' SQL文作成（申請情報検索）
    ''' </summary>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional bDisp As Boolean = False) As String
        ' Builds the main base-record query. Its result is the set of base rows that the four
        ' dependent queries below are keyed to.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sql As New StringBuilder

            sql.AppendLine("select ")
            sql.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' The base row's ROWID is exposed as ROW_ID. Every dependent query selects the same
            ' expression, so each dependent row carries the identifier of the base row it was
            ' produced from.
            sql.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' Each returned row gets a literal STATUS of '0'. The value comes from the query
            ' itself, not from any table.
            sql.AppendLine("  ,'0' AS STATUS ")
            sql.AppendLine("  ,T_SHINSEIINFO.SETVALUE AS SHINSEIINFO_SETVALUE ")
            sql.AppendLine("from ")
            ' The nested parentheses group the joins so that each join's result feeds the next
            ' one: base with application row 1, then application row 2, then the income table,
            ' then state management.
            sql.AppendLine("  ( ")
            sql.AppendLine("    ( ")
            sql.AppendLine("      ( ")
            sql.AppendLine("        " & T_JKSDAITYO_BASE & " ")
            sql.AppendLine("          INNER JOIN ")
            ' T_SHINSEIINFO is joined twice under two aliases. One base record must therefore have
            ' two separate application rows, and the WHERE clause tells them apart by APPLY_KUBUN.
            sql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sql.AppendLine("      ) ")
            sql.AppendLine("        INNER JOIN ")
            sql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sql.AppendLine("        ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sql.AppendLine("    ) ")
            sql.AppendLine("      INNER JOIN ")
            sql.AppendLine("        " & T_JKSDAITYO_SYUNYU & " ")
            sql.AppendLine("      ON ")
            ' An income row qualifies only if it shares both the certification ID and the serial
            ' number of application row 2. This ties each income row to that one application.
            sql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = " & T_JKSDAITYO_SYUNYU & ".CERTIFICATION_ID) ")
            sql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = " & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER) ")
            sql.AppendLine("  ) ")
            sql.AppendLine("    INNER JOIN ")
            sql.AppendLine("      " & T_STATE_MANAGE & " ")
            sql.AppendLine("    ON ")
            ' Both application rows must point to the same state-management serial number. A
            ' record whose two applications belong to different state-management rows drops out.
            sql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            ' This third, un-aliased copy of T_SHINSEIINFO is outer-joined on the certification ID
            ' and the income row's serial number. It supplies SHINSEIINFO_SETVALUE, which is null
            ' when no such row exists, and no base row is lost for lack of a match.
            sql.AppendLine("    LEFT OUTER JOIN ")
            sql.AppendLine("      " & T_SHINSEIINFO & " ")
            sql.AppendLine("    ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = " & T_SHINSEIINFO & ".CERTIFICATION_ID ")
            sql.AppendLine("        AND (" & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER = " & T_SHINSEIINFO & ".SERIAL_NUMBER) ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("  ( ")
            ' These five conditions restrict results to the current prefecture, school type,
            ' school, course and processing year held in clsDefine. The values are quoted as
            ' string literals.
            sql.AppendLine("    ((" & T_STATE_MANAGE & ".TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".COURSE)='" & clsDefine._strSchoolCource & "')")
            ' The integer year is converted with CStr, so TARGET_YEAR is compared as text. For
            ' example, a year of 5 becomes the literal '5'.
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SYORI_KBN)='01')")

            ' When bDisp is True, results are narrowed to the single state-management serial
            ' number in iSinseiNo. When it is False, every matching serial number for the school
            ' and year is returned.
            If (bDisp = True) Then
                sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SERIAL_NUMBER)='" + iSinseiNo.ToString + "')")
            End If

            ' Application row 1 must have APPLY_KUBUN '01' and application row 2 must have '04',
            ' and both must have STATUS '3'. A record missing either kind of row, in that status,
            ' is excluded.
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            ' Only base records with CREDIT_FLAG '1' are kept. The same flag filter appears in
            ' every SELECT builder here.
            sql.AppendLine("    AND ((" & T_JKSDAITYO_BASE & ".CREDIT_FLAG) = '1')")
            sql.AppendLine("  ) ")

            ' Sorting by REGISTER_ID gives the base rows the same order as the rows of the
            ' dependent queries.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("    " & T_JKSDAITYO_BASE & ".REGISTER_ID")

            Return sql.ToString()

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_JksDataSearch：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' SQL文作成（申請情報検索）
    ''' </summary>
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional bDisp As Boolean = False) As String
        ' Selects the income-table columns using the same joins and filters as the base query,
        ' minus the trailing outer join. The rows returned therefore belong to exactly the base
        ' records that query selects. Each combination of matching application and income rows
        ' produces its own row.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sql As New StringBuilder

            sql.AppendLine("select ")
            sql.AppendLine("  " & T_JKSDAITYO_SYUNYU & ".* ")
            ' The base ROWID is returned as ROW_ID so each income row can be matched back to its
            ' base row.
            sql.AppendLine("  ," & T_JKSDAITYO_BASE & ".ROWID AS ROW_ID ")
            sql.AppendLine("from ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ( ")
            sql.AppendLine("      ( ")
            sql.AppendLine("        " & T_JKSDAITYO_BASE & " ")
            sql.AppendLine("          INNER JOIN ")
            sql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sql.AppendLine("      ) ")
            sql.AppendLine("        INNER JOIN ")
            sql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sql.AppendLine("        ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sql.AppendLine("    ) ")
            sql.AppendLine("      INNER JOIN ")
            sql.AppendLine("        " & T_JKSDAITYO_SYUNYU & " ")
            sql.AppendLine("      ON ")
            sql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = " & T_JKSDAITYO_SYUNYU & ".CERTIFICATION_ID) ")
            sql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = " & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER) ")
            sql.AppendLine("  ) ")
            sql.AppendLine("    INNER JOIN ")
            sql.AppendLine("      " & T_STATE_MANAGE & " ")
            sql.AppendLine("    ON ")
            sql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ((" & T_STATE_MANAGE & ".TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".COURSE)='" & clsDefine._strSchoolCource & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SYORI_KBN)='01')")

            ' The bDisp filter must match the one in the base query. Otherwise the income rows
            ' would cover a different set of applications than the base rows.
            If (bDisp = True) Then
                sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SERIAL_NUMBER)='" + iSinseiNo.ToString + "')")
            End If

            sql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sql.AppendLine("    AND ((" & T_JKSDAITYO_BASE & ".CREDIT_FLAG) = '1')")
            sql.AppendLine("  ) ")

            ' Ordered by REGISTER_ID only, like the base query.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("    " & T_JKSDAITYO_BASE & ".REGISTER_ID")

            Return sql.ToString()

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_JksDataSearch：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' SQL文作成（T_JKSDAITYO_STATEテーブル検索）
    ''' </summary>
    Private Function Search_JksDaityo_State(Optional bDisp As Boolean = False) As String
        ' Selects T_JKSDAITYO_STATE columns for the same filtered base records, with the base
        ' ROWID as ROW_ID.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_State：開始", Nothing)

            Dim sql As New StringBuilder

            sql.AppendLine("select ")
            ' Only the state table's columns and ROW_ID are returned. The joined base, application
            ' and income columns serve purely as filters.
            sql.AppendLine("  " & T_JKSDAITYO_STATE & ".* ")
            sql.AppendLine("  ," & T_JKSDAITYO_BASE & ".ROWID AS ROW_ID ")
            sql.AppendLine("from ")
            sql.AppendLine("  ( ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ( ")
            sql.AppendLine("      ( ")
            sql.AppendLine("        " & T_JKSDAITYO_BASE & " ")
            sql.AppendLine("          INNER JOIN ")
            sql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sql.AppendLine("      ) ")
            sql.AppendLine("        INNER JOIN ")
            sql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sql.AppendLine("        ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sql.AppendLine("    ) ")
            sql.AppendLine("      INNER JOIN ")
            sql.AppendLine("        " & T_JKSDAITYO_SYUNYU & " ")
            sql.AppendLine("      ON ")
            sql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = " & T_JKSDAITYO_SYUNYU & ".CERTIFICATION_ID) ")
            sql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = " & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER) ")
            sql.AppendLine("  ) ")
            sql.AppendLine("    INNER JOIN ")
            sql.AppendLine("      " & T_STATE_MANAGE & " ")
            sql.AppendLine("    ON ")
            sql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            ' This closing parenthesis wraps the whole inner join chain, so the LEFT JOIN below
            ' applies to its complete result.
            sql.AppendLine("    ) ")
            ' The state table is outer-joined on certification ID. A base record with no state
            ' rows still yields one row, with every state column null and only ROW_ID filled in. A
            ' record with several state rows yields one row per state row.
            sql.AppendLine("      LEFT JOIN " & T_JKSDAITYO_STATE & " ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = " & T_JKSDAITYO_STATE & ".CERTIFICATION_ID ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ((" & T_STATE_MANAGE & ".TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".COURSE)='" & clsDefine._strSchoolCource & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SYORI_KBN)='01')")

            If (bDisp = True) Then
                sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SERIAL_NUMBER)='" + iSinseiNo.ToString + "')")
            End If

            sql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sql.AppendLine("    AND ((" & T_JKSDAITYO_BASE & ".CREDIT_FLAG) = '1')")
            sql.AppendLine("  ) ")

            sql.AppendLine("ORDER BY ")
            ' The secondary sort on TARGET_YEAR orders multiple state rows of one base record by
            ' year. Rows with a null year sort according to the database's own null ordering.
            sql.AppendLine("    " & T_JKSDAITYO_BASE & ".REGISTER_ID," & T_JKSDAITYO_STATE & ".TARGET_YEAR")
            Return sql.ToString()

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_State：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' SQL文作成（T_JKSDAITYO_KASANテーブル検索）
    ''' </summary>
    Private Function Search_JksDaityo_Kasan(Optional bDisp As Boolean = False) As String
        ' Same structure as the state query, applied to T_JKSDAITYO_KASAN: filtered base records
        ' outer-joined to their KASAN rows, each tagged with the base ROWID.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_Kasan：開始", Nothing)

            Dim sql As New StringBuilder

            sql.AppendLine("select ")
            sql.AppendLine("  " & T_JKSDAITYO_KASAN & ".* ")
            sql.AppendLine("  ," & T_JKSDAITYO_BASE & ".ROWID AS ROW_ID ")
            sql.AppendLine("from ")
            sql.AppendLine("  ( ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ( ")
            sql.AppendLine("      ( ")
            sql.AppendLine("        " & T_JKSDAITYO_BASE & " ")
            sql.AppendLine("          INNER JOIN ")
            sql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sql.AppendLine("      ) ")
            sql.AppendLine("        INNER JOIN ")
            sql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sql.AppendLine("        ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sql.AppendLine("    ) ")
            sql.AppendLine("      INNER JOIN ")
            sql.AppendLine("        " & T_JKSDAITYO_SYUNYU & " ")
            sql.AppendLine("      ON ")
            sql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = " & T_JKSDAITYO_SYUNYU & ".CERTIFICATION_ID) ")
            sql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = " & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER) ")
            sql.AppendLine("  ) ")
            sql.AppendLine("    INNER JOIN ")
            sql.AppendLine("      " & T_STATE_MANAGE & " ")
            sql.AppendLine("    ON ")
            sql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("    ) ")
            ' The outer join keeps base records without KASAN rows as a single row of nulls plus
            ' ROW_ID.
            sql.AppendLine("      LEFT JOIN " & T_JKSDAITYO_KASAN & " ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = " & T_JKSDAITYO_KASAN & ".CERTIFICATION_ID ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ((" & T_STATE_MANAGE & ".TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".COURSE)='" & clsDefine._strSchoolCource & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SYORI_KBN)='01')")

            If (bDisp = True) Then
                sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SERIAL_NUMBER)='" + iSinseiNo.ToString + "')")
            End If

            sql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sql.AppendLine("    AND ((" & T_JKSDAITYO_BASE & ".CREDIT_FLAG) = '1')")
            sql.AppendLine("  ) ")

            sql.AppendLine("ORDER BY ")
            ' Sorts by REGISTER_ID, then by the KASAN row's TARGET_YEAR.
            sql.AppendLine("    " & T_JKSDAITYO_BASE & ".REGISTER_ID," & T_JKSDAITYO_KASAN & ".TARGET_YEAR")
            Return sql.ToString()

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_Kasan：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' SQL文作成(科目情報)
    ''' </summary>
    Private Function Search_JksDaityo_Detail(Optional bDisp As Boolean = False) As String
        ' Same structure again for T_JKSDAITYO_DETAIL, the subject information per the summary. It
        ' returns one row per detail row of each selected base record, or one null-filled row when
        ' a record has none.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_Detail：開始", Nothing)

            Dim sql As New StringBuilder

            sql.AppendLine("select ")
            sql.AppendLine("  " & T_JKSDAITYO_DETAIL & ".* ")
            sql.AppendLine("  ," & T_JKSDAITYO_BASE & ".ROWID AS ROW_ID ")
            sql.AppendLine("from ")
            sql.AppendLine("  ( ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ( ")
            sql.AppendLine("      ( ")
            sql.AppendLine("        " & T_JKSDAITYO_BASE & " ")
            sql.AppendLine("          INNER JOIN ")
            sql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sql.AppendLine("      ) ")
            sql.AppendLine("        INNER JOIN ")
            sql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sql.AppendLine("        ON ")
            sql.AppendLine("          " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sql.AppendLine("    ) ")
            sql.AppendLine("      INNER JOIN ")
            sql.AppendLine("        " & T_JKSDAITYO_SYUNYU & " ")
            sql.AppendLine("      ON ")
            sql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = " & T_JKSDAITYO_SYUNYU & ".CERTIFICATION_ID) ")
            sql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = " & T_JKSDAITYO_SYUNYU & ".SERIAL_NUMBER) ")
            sql.AppendLine("  ) ")
            sql.AppendLine("    INNER JOIN ")
            sql.AppendLine("      " & T_STATE_MANAGE & " ")
            sql.AppendLine("    ON ")
            sql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = " & T_STATE_MANAGE & ".SERIAL_NUMBER) ")
            sql.AppendLine("    ) ")
            ' This is an outer join on certification ID only. Every detail row of a certification
            ' is returned regardless of year, and the ORDER BY groups them by year.
            sql.AppendLine("      LEFT JOIN " & T_JKSDAITYO_DETAIL & " ")
            sql.AppendLine("          ON ")
            sql.AppendLine("            " & T_JKSDAITYO_BASE & ".CERTIFICATION_ID = " & T_JKSDAITYO_DETAIL & ".CERTIFICATION_ID ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("  ( ")
            sql.AppendLine("    ((" & T_STATE_MANAGE & ".TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".COURSE)='" & clsDefine._strSchoolCource & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SYORI_KBN)='01')")

            If (bDisp = True) Then
                sql.AppendLine("    AND ((" & T_STATE_MANAGE & ".SERIAL_NUMBER)='" + iSinseiNo.ToString + "')")
            End If

            sql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sql.AppendLine("    AND ((" & T_JKSDAITYO_BASE & ".CREDIT_FLAG) = '1')")
            sql.AppendLine("  ) ")

            sql.AppendLine("ORDER BY ")
            ' Orders detail rows by base record, then by TARGET_YEAR.
            sql.AppendLine("    " & T_JKSDAITYO_BASE & ".REGISTER_ID," & T_JKSDAITYO_DETAIL & ".TARGET_YEAR")

            Return sql.ToString()

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]Search_JksDaityo_Detail：終了", Nothing)

        End Try
    End Function

    ''' <summary>
    ''' データセットに検索結果を返す（申請情報）
    ''' </summary>
    ''' <param name="dstData">検索結果を返すデータセット</param>
    Private Sub DataSearch(ByRef dstData As DataSet, Optional bDisp As Boolean = False)

        ' Fills dstData in a fixed order: base table first, then the four dependent tables only if
        ' the base query found rows. When it finds none, the dependent tables are not queried.
        ' Each target table is looked up by the same name constant used in the SQL, so dstData is
        ' expected to hold tables under those names.
        Try
            ' The Using block ensures clsDb is disposed on both the success and the failure path.
            Using clsDb As New clsDBCommon

                Try
                    'DBオープン
                    clsDb.Open(strSchoolFile)

                    ' The same bDisp flag goes to every builder, so all five result sets cover the
                    ' same application selection.
                    clsDb.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))

                    ' The dependent queries repeat the base query's joins and filters. An empty
                    ' base result means they would return nothing anyway, so they are skipped.
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                        'Daityo_Syunyu
                        clsDb.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))

                        'T_JKSDAITYO_STATE
                        clsDb.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))

                        'T_JKSDAITYO_KASAN
                        clsDb.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))

                        'T_JKSDAITYO_DETAIL
                        clsDb.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))
                    End If


                    ' クローズ
                    clsDb.Close()

                Catch ex As Exception
                    ' If any Fill throws, execution skips the explicit Close. Only the Using
                    ' block's disposal of clsDb runs before the exception reaches the outer
                    ' handler.
                    Throw ex

                End Try

            End Using

        Catch ex As Exception
            ' The error is first passed to clsCommon.subException with this form and then
            ' rethrown, so the caller still sees the failure and must handle it too.
            clsCommon.subException(Me, ex)
            Throw ex

        End Try

    End Sub

End Class
