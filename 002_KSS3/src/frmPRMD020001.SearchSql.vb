Option Explicit On
Option Strict On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports System.Data.SqlClient

Imports KSS3.clsDefine

Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

    '========================================================================================
    '   グローバル変数
    '========================================================================================

#Region "SQL文生成処理"

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_JKSDAITYO_DETAIL
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Detail(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Builds the query for T_JKSDAITYO_DETAIL as text only and runs nothing. The mode chooses
        ' both the extra joins and the WHERE clause, and the two choices must agree. The eDecide
        ' and eDisp filters below test T_STATE_MANAGE and T_SHINSEIINFO, and those tables are in
        ' the query only because the join block is added for the same two modes.
        Try
            ' Every fragment is added with AppendLine, so each piece ends in a line break. That
            ' break keeps a table name apart from the next keyword, such as ON. Changing any call
            ' to Append would run the words together.
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            ' ROW_ID comes from the base table, not the detail table. It is filled even when the
            ' LEFT JOIN below finds no detail row and every T_JKSDAITYO_DETAIL column is NULL, so
            ' the caller can still tie such a row back to its base record.
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            '--------------------------------------------------
            'FROM句セット
            '--------------------------------------------------
            '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' The chain runs from base to application to state record. A certification with no
                ' matching application or state row drops out here. A certification with two
                ' matching application rows appears twice, and that count is then multiplied by
                ' its detail rows.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            sql_sb.AppendLine(" ")
            ' LEFT JOIN keeps each selected base record even when it has no detail rows, giving
            ' one row of NULL detail columns for it. A certification with three detail rows gives
            ' three rows.
            sql_sb.AppendLine("LEFT JOIN ")
            sql_sb.AppendLine("     T_JKSDAITYO_DETAIL ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                ' The list text is pasted between the parentheses as given. The caller must pass
                ' it already written as SQL values separated by commas, for example 'A1','B2' for
                ' text keys. The default empty string leaves IN (), which the database rejects, so
                ' this mode needs a non-empty list.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                ' Each value is wrapped in single quotes and compared as text. The integer year is
                ' turned into text first, so 7 becomes '7', and the & operator converts
                ' g_intStateSerialNo the same way. The fields are read when this runs, so they
                ' must already hold the school, course and year chosen on the form.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                ' This test is the only difference between the eDecide and eDisp filters. It
                ' narrows the rows to the one state record whose serial is g_intStateSerialNo,
                ' while eDisp covers every state record of the same school, course and year.
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                ' Both application tests are fixed text literals, so the stored values must match
                ' these exact strings, including the leading zero in '02'.
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                ' With no serial-number test, a certification whose applications point at
                ' different state records in the chosen year comes back once for each such
                ' application.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            ' ORDER BY is added for every mode, so one certification's rows stay together and run
            ' by detail year within it. A mode value outside the three named ones adds no join and
            ' no WHERE, and returns every base record in this order.
            sql_sb.AppendLine("ORDER BY ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_DETAIL.TARGET_YEAR")

            ' The result is returned by assigning to the function name. The Catch below hands any
            ' exception straight to the caller, so a failure shows up where the query text was
            ' requested.
            CreateSQL_SelectJksDaityo_Detail = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_JKSDAITYO_TEISHI
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Teishi(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Same shape as the detail query, but this one uses an inner join to T_JKSDAITYO_TEISHI.
        ' Certifications with no row in that table are left out entirely rather than appearing
        ' with NULL columns.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            ' ROW_ID again comes from the base table. Because of the inner join, a missing match
            ' never produces an all-NULL row here.
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            '--------------------------------------------------
            'FROM句セット
            '--------------------------------------------------
            '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' Added only for the two status-driven modes, because their WHERE clauses test
                ' columns of these two tables. eCsvIn skips them and filters on the base key
                ' alone.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            ' No spacer line comes before this join, and none is needed, because the previous
            ' fragment already ended with a line break.
            sql_sb.AppendLine("INNER JOIN ")
            sql_sb.AppendLine("     T_JKSDAITYO_TEISHI ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                ' The list is inserted verbatim, as in the detail query, and must be a non-empty
                ' run of SQL values separated by commas.
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                ' eDecide limits the rows to the single state record in g_intStateSerialNo. The
                ' eDisp branch below repeats the other tests without this one.
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            sql_sb.AppendLine("ORDER BY ")
            ' Rows are sorted by certification, then by the T_JKSDAITYO_TEISHI year, so a reader
            ' walking the rows sees each certification's rows together in year order.
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_TEISHI.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Teishi = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_JKSDAITYO_KASAN
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Kasan(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Builds the query for T_JKSDAITYO_KASAN. Its joins, filters and sort follow the detail
        ' query, including the LEFT JOIN, so a base record with no row here still comes back once
        ' with NULL columns and a filled ROW_ID.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_JKSDAITYO_KASAN.* ")
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            '--------------------------------------------------
            'FROM句セット
            '--------------------------------------------------
            '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' This block is skipped for eCsvIn, whose WHERE clause tests only the base key.
                ' Without it, the state and application tests below would name tables the query
                ' does not contain.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            sql_sb.AppendLine(" ")
            sql_sb.AppendLine("LEFT JOIN ")
            sql_sb.AppendLine("     T_JKSDAITYO_KASAN ")
            sql_sb.AppendLine(" ON ")
            ' The join is on the certification key only, so every T_JKSDAITYO_KASAN row of a
            ' certification is returned, across all its years. The WHERE clause filters the state
            ' record's year, not this table's year.
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                ' The caller owns the quoting and separators of this list. The text goes into IN (
                ' ) unchanged.
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                ' Only eDecide adds this serial test, which narrows the result to one state
                ' record. The eDisp branch is otherwise identical.
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            sql_sb.AppendLine("ORDER BY ")
            ' Rows are sorted by certification, then year, the same order as the detail and
            ' T_JKSDAITYO_TEISHI queries. Rows from the three tables therefore line up per
            ' certification when read side by side.
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Kasan = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_SHINSEIINFO
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectShinseiInfo(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Unlike the other builders, this one changes its SELECT list with the mode. eCsvIn
        ' returns only the certification key and ROW_ID straight from the base table, with no
        ' join. eDecide and eDisp return every T_SHINSEIINFO column through the same join chain as
        ' the other queries.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句、FROM句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                ' With no join to T_SHINSEIINFO, this mode gives one row for each base record
                ' whose key is in the list. It can never repeat a record because of several
                ' applications.
                sql_sb.AppendLine("SELECT ")
                sql_sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                sql_sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sql_sb.AppendLine("FROM ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE ")
                '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' Here each result row is an application row. A certification with two matching
                ' applications gives two rows, both carrying the same base ROW_ID.
                sql_sb.AppendLine("SELECT ")
                sql_sb.AppendLine("     T_SHINSEIINFO.* ")
                sql_sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sql_sb.AppendLine("FROM ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                ' The SELECT and FROM come only from the two branches above. For a mode outside
                ' the three named values, nothing is added before ORDER BY, and the returned text
                ' is not a runnable query, so callers must pass one of the three modes.
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            'ORDER BY句セット
            If p_intDispMode = enDispMode.eDisp Then
                ' In eDisp the rows may span several state records, so they are sorted by state
                ' serial number first, which keeps each record's applications together.
                ' Certification order follows within each record.
                sql_sb.AppendLine("ORDER BY ")
                sql_sb.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID")
            Else
                ' This branch also serves eCsvIn, whose query has no T_STATE_MANAGE, so this sort
                ' may use only base-table columns.
                sql_sb.AppendLine("ORDER BY ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            End If

            CreateSQL_SelectShinseiInfo = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_SHINSEIINFO_BEF_KINGAKU
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectShinseiInfo_BefKingaku(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' This builder uses neither parameter. It always adds the full join chain and the
        ' eDecide-style filter, including the single state serial number, so for any mode it
        ' returns only rows tied to the state record in g_intStateSerialNo.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU.* ")
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            'FROM句セット
            sql_sb.AppendLine(" ")
            sql_sb.AppendLine("INNER JOIN ")
            sql_sb.AppendLine("     T_SHINSEIINFO ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sql_sb.AppendLine(" ")
            sql_sb.AppendLine("INNER JOIN ")
            sql_sb.AppendLine("     T_STATE_MANAGE ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sql_sb.AppendLine(" ")
            ' The join matches both the certification and the application serial number, so each
            ' amount row attaches only to the application row it belongs to. Without the second
            ' condition, each amount row would pair with every application of that certification
            ' and be repeated.
            sql_sb.AppendLine("INNER JOIN ")
            sql_sb.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            sql_sb.AppendLine(" AND T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER ")

            'WHERE句セット
            sql_sb.AppendLine(" ")
            sql_sb.AppendLine("WHERE ")
            ' These values are read from the form fields when the text is built and compared as
            ' quoted text, so a year of 7 becomes '7'.
            sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
            sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
            sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
            sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
            sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
            sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
            sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
            sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

            ' Rows are sorted by certification only. Rows of one certification that come from
            ' different application serials have no fixed order among themselves.
            sql_sb.AppendLine("ORDER BY ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            CreateSQL_SelectShinseiInfo_BefKingaku = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_GROUP_INFO
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectGroupInfo(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Builds the T_GROUP_INFO query with an inner join. Certifications with no group rows drop
        ' out, and each group row of a kept certification gives its own result row.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_GROUP_INFO.* ")
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            '--------------------------------------------------
            'FROM句セット
            '--------------------------------------------------
            '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            sql_sb.AppendLine(" ")
            ' This fragment has no trailing space. That is harmless only because AppendLine ends
            ' it with a line break before the table name.
            sql_sb.AppendLine("INNER JOIN")
            sql_sb.AppendLine("     T_GROUP_INFO ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                ' The caller's list goes in verbatim, as in the other builders, and the same
                ' non-empty, comma-separated format is required.
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                ' eDecide narrows the rows to one state record. The eDisp branch drops only this
                ' test.
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            sql_sb.AppendLine("ORDER BY ")
            ' Rows are ordered by certification, then group ID, so each certification's groups
            ' come out as one run in group order.
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")

            CreateSQL_SelectGroupInfo = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能      : SQL文生成処理
    '             (WHERE句を追加したSELECT文を作成する)
    '             対象テーブル:T_JKSDAITYO_UNITS
    ' 返り値    : string              'SQL文
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' ----------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Tanni(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String
        ' Builds the T_JKSDAITYO_UNITS query with a LEFT JOIN, like the detail and
        ' T_JKSDAITYO_KASAN queries. A base record with no unit rows still returns once, with NULL
        ' unit columns and a filled ROW_ID.
        Try
            Dim sql_sb As New System.Text.StringBuilder

            'SELECT句セット
            sql_sb.AppendLine("SELECT ")
            sql_sb.AppendLine("     T_JKSDAITYO_UNITS.* ")
            sql_sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sql_sb.AppendLine("FROM ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE ")

            '--------------------------------------------------
            'FROM句セット
            '--------------------------------------------------
            '表示モードが、2:状況参照から、または3:選択リスト から呼ばれた場合
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_SHINSEIINFO ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("INNER JOIN ")
                sql_sb.AppendLine("     T_STATE_MANAGE ")
                sql_sb.AppendLine(" ON ")
                sql_sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            sql_sb.AppendLine(" ")
            ' This LEFT JOIN also has no trailing space, and the line break from AppendLine keeps
            ' it apart from the table name.
            sql_sb.AppendLine("LEFT JOIN")
            sql_sb.AppendLine("     T_JKSDAITYO_UNITS ")
            sql_sb.AppendLine(" ON ")
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            'WHERE句セット
            '表示モードが、1:印刷押下から呼ばれた場合
            If p_intDispMode = enDispMode.eCsvIn Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                ' The list is inserted unchanged, so it must already be valid SQL values separated
                ' by commas.
                sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
                '表示モードが、2:状況参照から呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & _intShoriNendo.ToString & "'")
                ' This is the serial-number test that only eDecide carries, limiting the result to
                ' the state record in g_intStateSerialNo.
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                '表示モードが、3:選択リストから呼ばれた場合
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sql_sb.AppendLine(" ")
                sql_sb.AppendLine("WHERE ")
                sql_sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & _strTDFKCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & _strSchoolShu & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & _strSchoolCode & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & _strSchoolCource & "'")
                sql_sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & _intShoriNendo.ToString & "'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                sql_sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            sql_sb.AppendLine("ORDER BY ")
            ' The sort uses three keys: certification, then group ID, then year. Unit rows are
            ' thus grouped per certification and per group, and each group runs in year order. For
            ' a base record with no unit rows, both group and year are NULL on its single row.
            sql_sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_UNITS.GROUP_ID, T_JKSDAITYO_UNITS.TARGET_YEAR")

            ' The query string is handed back by assigning it to the function name. Any exception
            ' is passed on to the caller by the Catch below.
            CreateSQL_SelectJksDaityo_Tanni = sql_sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
