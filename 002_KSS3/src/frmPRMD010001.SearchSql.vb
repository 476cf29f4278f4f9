Option Explicit On

Imports GrapeCity.ActiveReports
Imports CASTCommon
Imports CASTCommon.Message
Imports CASTCommon.Validation
Imports CASTCommon.Math
Imports CustomerInfoController
Imports System.Text

Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

#Region "自由設計情報関連"

#Region  "T_JKSDAITYO_DETAIL自由設計情報詳細データ検索"

    ''' <summary>
    ''' Builds, but does not run, the SELECT text that reads T_JKSDAITYO_DETAIL rows for the
    ''' certification records chosen by p_intDispMode, and returns it as one newline-separated
    ''' string. The stop, added-amount, group and unit builders below repeat the same skeleton: base
    ''' table, then the optional application and state joins, then the child join, then a WHERE
    ''' clause for the mode, then ORDER BY. A change to the filter rules therefore usually has to be
    ''' repeated in each of them.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Detail(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            ' Every row carries the base record's ROWID under the alias ROW_ID, so a caller can
            ' tie each child row back to the exact base row it came from.
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            ' The application and state-management tables are joined only in the two modes whose
            ' WHERE clauses filter on them. In eCsvIn the base table is filtered by ID alone. Any
            ' other mode value gets no joins and no WHERE, so every base record is returned.
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' A blank AppendLine only adds a line break. Because AppendLine ends every
                ' fragment with a newline, keywords and table names never run together, even where
                ' a fragment has no trailing space.
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                ' An inner join drops base records that have no application row with the same
                ' CERTIFICATION_ID, and repeats a base record once for each matching application
                ' row.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                ' The state row is reached through the application's SCHOOL_SERIAL_NUMBER, not
                ' through the base table. An application whose serial has no state row is dropped
                ' here.
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            sbSelectCmd.AppendLine(" ")
            ' LEFT JOIN keeps base records that have no detail rows. Such a record still yields
            ' one row, with every detail column null but ROW_ID filled. A record with three detail
            ' rows yields three rows that share one ROW_ID.
            sbSelectCmd.AppendLine("LEFT JOIN ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_DETAIL ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            ' p_strCertificationIdList is read only in this branch. The decide and display modes
            ' ignore it and filter by the shared school settings instead.
            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' The list is pasted between the parentheses unchanged. The caller must therefore
                ' pass it already written as comma-separated SQL literals, for example 'A1','B2',
                ' or the statement will not parse.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' Filter values come from shared settings on clsDefine and are all written as
                ' quoted string literals. The integer processing year is turned into text first,
                ' so every column here is compared against a text value.
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' Only eDecide narrows the rows to the single state-management row held in
                ' g_intStateSerialNo. With a serial of 7, this clause reads SERIAL_NUMBER = '7'.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            ' Rows come back ordered by certification ID and then by detail year. All rows of one
            ' record are therefore adjacent, and a caller can group them in a single pass.
            sbSelectCmd.AppendLine("ORDER BY ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            ' The handler only rethrows, so any failure while building the text reaches the
            ' caller. The Finally block does no cleanup.
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_JKSDAITYO_TEISHI停止データ検索"

    ''' <summary>
    ''' Builds the stop-data query on the same skeleton as the detail query. Its child join is an
    ''' inner join, so the result lists only certification records that have at least one
    ''' T_JKSDAITYO_TEISHI row.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Teishi(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            ' Unlike the detail, added-amount and unit queries, this join is INNER. A base record
            ' with no stop row is left out rather than returned with null columns. The previous
            ' AppendLine already supplies the line break before it.
            sbSelectCmd.AppendLine("INNER JOIN ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_TEISHI ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' The same rule applies as in the detail query: the ID list is inserted verbatim
                ' and must already be formatted as comma-separated SQL literals.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' This condition exists only in decide mode and limits the rows to the state row
                ' g_intStateSerialNo.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            sbSelectCmd.AppendLine("ORDER BY ")
            ' Stop rows are ordered by year within each certification record, so one record's
            ' history is contiguous.
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_TEISHI.TARGET_YEAR")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_JKSDAITYO_KASAN過算データ検索"

    ''' <summary>
    ''' Builds the T_JKSDAITYO_KASAN query on the detail-query skeleton, with the same joins, the
    ''' same WHERE branches for each mode, and ROW_ID taken from the base row.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Kasan(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_KASAN.* ")
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            sbSelectCmd.AppendLine(" ")
            ' LEFT JOIN means a listed or filtered certification record with no added-amount rows
            ' still appears once, with null added-amount columns and a filled ROW_ID.
            sbSelectCmd.AppendLine("LEFT JOIN ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_KASAN ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' In CSV-import mode only the listed IDs are read, and no application or state
                ' table is joined.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' Decide mode pins the result to one state-management serial; the display branch
                ' below does not.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            sbSelectCmd.AppendLine("ORDER BY ")
            ' Ordering by certification ID and then year keeps each record's added-amount rows
            ' together, in year order.
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_SHINSEIINFO申請情報データ検索"

    ''' <summary>
    ''' Builds the application-information query. Unlike the other builders, its SELECT and FROM
    ''' clauses change with the mode, and it is written only for eCsvIn, eDecide and eDisp, so
    ''' callers must pass one of those three.
    ''' </summary>
    Private Function CreateSQL_SelectShinseiInfo(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            ' In CSV-import mode only the certification ID and ROW_ID of the base table are
            ' selected, with no joins. The result lists which of the given IDs exist in
            ' T_JKSDAITYO_BASE.
            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine("SELECT ")
                sbSelectCmd.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSelectCmd.AppendLine("FROM ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            ElseIf p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then

                sbSelectCmd.AppendLine("SELECT ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.* ")
                sbSelectCmd.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sbSelectCmd.AppendLine("FROM ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' The ID list is inserted verbatim, as in the other builders, and is the only
                ' filter in this mode.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' Only decide mode limits the applications to the state row g_intStateSerialNo.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            ' Display mode can span several state rows, so it sorts by state serial first and
            ' keeps each state row's applications together. The other modes sort by certification
            ' ID alone.
            If p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine("ORDER BY ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID")
            Else
                sbSelectCmd.AppendLine("ORDER BY ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            End If

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_SHINSEIINFO_BEF_KINGAKU申請情報訂正前金額データ検索"

    ''' <summary>
    ''' Builds the query for the pre-correction amounts. Both parameters are ignored: the joins and
    ''' the decide-mode filter, including the state serial, are always applied, whatever mode is
    ''' passed.
    ''' </summary>
    Private Function CreateSQL_SelectShinseiInfo_BefKingaku(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU.* ")
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            sbSelectCmd.AppendLine(" ")
            sbSelectCmd.AppendLine("INNER JOIN ")
            sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSelectCmd.AppendLine(" ")
            ' All three joins are inner, so only base records that have an application, a state
            ' row and a matching pre-correction amount row appear.
            sbSelectCmd.AppendLine("INNER JOIN ")
            sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSelectCmd.AppendLine(" ")
            sbSelectCmd.AppendLine("INNER JOIN ")
            sbSelectCmd.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            ' Matching on both the certification ID and the application SERIAL_NUMBER ties each
            ' amount row to the particular application row joined above, not to every application
            ' of the same certification.
            sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER ")

            sbSelectCmd.AppendLine(" ")
            sbSelectCmd.AppendLine("WHERE ")
            sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
            sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
            sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
            sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
            sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
            ' The result is always restricted to the state row g_intStateSerialNo, so the caller
            ' must set that value before calling this builder.
            sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
            sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
            sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）

            sbSelectCmd.AppendLine("ORDER BY ")
            ' Ordering is by certification ID only. Amount rows of one record come out adjacent,
            ' but in no guaranteed order among themselves.
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_GROUP_INFOグループ情報データ検索"

    ''' <summary>
    ''' Builds the T_GROUP_INFO query on the shared skeleton, returning every group column together
    ''' with the base ROW_ID.
    ''' </summary>
    Private Function CreateSQL_SelectGroupInfo(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_GROUP_INFO.* ")
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            sbSelectCmd.AppendLine(" ")
            ' This is an inner join, so certification records without group rows are excluded. The
            ' missing trailing space does no harm because AppendLine ends the fragment with a line
            ' break.
            sbSelectCmd.AppendLine("INNER JOIN")
            sbSelectCmd.AppendLine("     T_GROUP_INFO ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' In CSV-import mode only the listed IDs are read, and the list must already be
                ' quoted and comma-separated.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' Decide mode narrows the groups to those under state row g_intStateSerialNo.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            sbSelectCmd.AppendLine("ORDER BY ")
            ' Groups are ordered by GROUP_ID within each certification record, giving a stable
            ' order for matching against the unit rows, which are sorted the same way.
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region  "T_JKSDAITYO_UNITS単位データ検索"

    ''' <summary>
    ''' Builds the query that reads T_JKSDAITYO_UNITS rows on the shared skeleton, with the same
    ''' mode handling as the detail query.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Tanni(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

        Try
            Dim sbSelectCmd As New StringBuilder

            sbSelectCmd.AppendLine("SELECT ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_UNITS.* ")
            sbSelectCmd.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSelectCmd.AppendLine("FROM ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE ")
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("INNER JOIN ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE ")
                sbSelectCmd.AppendLine(" ON ")
                sbSelectCmd.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            sbSelectCmd.AppendLine(" ")
            ' LEFT JOIN keeps certification records that have no unit rows, as one row with null
            ' unit columns.
            sbSelectCmd.AppendLine("LEFT JOIN")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_UNITS ")
            sbSelectCmd.AppendLine(" ON ")
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                ' In CSV-import mode the base table is filtered only by the verbatim ID list.
                sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' Decide mode pins the rows to state row g_intStateSerialNo; display mode, below,
                ' does not.
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")     '申請状態：2（申請データ作成済）
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSelectCmd.AppendLine(" ")
                sbSelectCmd.AppendLine("WHERE ")
                sbSelectCmd.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                sbSelectCmd.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")    '申請区分：06（就学先連絡）
                sbSelectCmd.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")     '申請状態：2（申請データ作成済）
            End If

            sbSelectCmd.AppendLine("ORDER BY ")
            ' The three-level order (record, then group, then year) keeps each group's unit rows
            ' contiguous inside its record, in the same record and group order as the group query.
            sbSelectCmd.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_UNITS.GROUP_ID, T_JKSDAITYO_UNITS.TARGET_YEAR")

            Return sbSelectCmd.ToString()

        Catch ex As Exception
            ' Exceptions are rethrown to the caller unchanged in kind, and nothing is cleaned up
            ' in Finally.
            Throw ex
        Finally

        End Try

    End Function

#End Region

#End Region

End Class
