' Builds the SQLite statement text this form uses to list target groups and to read, insert and
' delete rows of T_STATE_MANAGE and T_SHINSEIINFO for one school course and processing year. None
' of the functions runs a query; each one assembles a string in a StringBuilder and returns it to
' the caller. The scope values come from shared fields on clsDefine: prefecture code, school type,
' school code, course, processing year and user ID. The insert and delete builders also read the
' form fields g_iSchoolSerialNo, g_iModifyNo, g_strCsvFileName and dtpReportDay, so those must
' hold the intended values before such a builder is called. Every join between the two tables
' links T_STATE_MANAGE.SERIAL_NUMBER to T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, and
' CreateSQL_InsertShinseiInfo fills that link column from g_iSchoolSerialNo.
Imports System.Data
Imports System.Data.SQLite
Imports System.Text

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Excel.Section

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    '変数定義

#Region "SQL文生成処理"
    ''' <summary>
    ''' SQL文生成処理：対象団体一覧・グループＩＤ取得処理
    ''' </summary>
    ''' <param name="iDispMode">画面表示モード(1：新規渇望追加, 2：確定後訂正追加, 3：過去渇望訂正追加)</param>
    ''' <param name="iSchoolSerialNo">申請通番</param>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectGroupInfo(iDispMode As Integer, iSchoolSerialNo As Integer) As String
        Try
            ' Picks one of two query shapes by iDispMode. If iDispMode matches neither branch,
            ' nothing is appended and an empty string is returned. iSchoolSerialNo is read only by
            ' the second shape.
            Dim sql_txt As New StringBuilder

            '画面表示モードによってＳＱＬを作成
            If iDispMode = enDispMode.eSearch Then
                '新規渇望追加の場合
                sql_txt.AppendLine("SELECT ")
                ' Returns every T_GROUP_INFO column plus the SQLite implicit ROWID of the base
                ' row, renamed ROW_ID. Because of the joins, one base row gives a result row for
                ' each matching group row times each matching yearly state row.
                sql_txt.AppendLine("  T_GROUP_INFO.* ")
                sql_txt.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sql_txt.AppendLine("FROM ")
                sql_txt.AppendLine("  ( ")
                sql_txt.AppendLine("        T_JKSDAITYO_BASE")
                sql_txt.AppendLine("    INNER JOIN ")
                sql_txt.AppendLine("      T_JKSDAITYO_STATE")
                sql_txt.AppendLine("    ON ")
                sql_txt.AppendLine("      (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sql_txt.AppendLine("  ) ")
                sql_txt.AppendLine("  INNER JOIN T_GROUP_INFO")
                sql_txt.AppendLine("    ON ")
                sql_txt.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
                sql_txt.AppendLine(" ")
                sql_txt.AppendLine("WHERE ")
                sql_txt.AppendLine("  ( ")
                ' This first shape filters on school type, school code and course of the base
                ' table and on TARGET_YEAR of T_JKSDAITYO_STATE. It has no prefecture condition
                ' and never reads T_STATE_MANAGE.
                sql_txt.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
                sql_txt.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
                sql_txt.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "') ")
                sql_txt.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' A row qualifies when at least one of JUKYU_STATE_1 through JUKYU_STATE_12 holds
                ' any of the four literal codes. The same list is repeated twelve times, so
                ' changing the code set means editing every copy. The extra parenthesis after the
                ' twelfth list also closes the whole OR group opened here.
                sql_txt.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22')) ")
                sql_txt.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sql_txt.AppendLine("       '2' ")
                sql_txt.AppendLine("      ,'11' ")
                sql_txt.AppendLine("      ,'21' ")
                sql_txt.AppendLine("      ,'22'))) ")
                sql_txt.AppendLine("  ) ")
                sql_txt.AppendLine("ORDER BY ")
                ' Sorting by certification ID and then group ID keeps all group rows of one
                ' certification together and in group order.
                sql_txt.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '2:確定後訂正,3過去渇望訂正追加の場合
                sql_txt.AppendLine("SELECT ")
                ' The second shape, for eDecide and eDisp, starts from the applications filed
                ' under school serial iSchoolSerialNo. It walks base to application, to individual
                ' grant, to state management, and then adds the group rows.
                sql_txt.AppendLine("  T_GROUP_INFO.* ")
                sql_txt.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                sql_txt.AppendLine("FROM ")
                sql_txt.AppendLine("  ( ")
                sql_txt.AppendLine("    ( ")
                sql_txt.AppendLine("      ( ")
                sql_txt.AppendLine("        T_JKSDAITYO_BASE")
                sql_txt.AppendLine("          INNER JOIN ")
                sql_txt.AppendLine("            T_SHINSEIINFO")
                sql_txt.AppendLine("          ON ")
                sql_txt.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sql_txt.AppendLine("      ) ")
                sql_txt.AppendLine("      INNER JOIN ")
                sql_txt.AppendLine("        T_KOJINKOUFUINFO ")
                sql_txt.AppendLine("      ON ")
                sql_txt.AppendLine("        (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sql_txt.AppendLine("    ) ")
                sql_txt.AppendLine("    INNER JOIN ")
                sql_txt.AppendLine("      T_STATE_MANAGE")
                sql_txt.AppendLine("    ON ")
                ' T_STATE_MANAGE is reached only through the application's SCHOOL_SERIAL_NUMBER.
                ' The WHERE clause then requires that state row to belong to the current
                ' prefecture, school type, school, course and year.
                sql_txt.AppendLine("      (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sql_txt.AppendLine("  ) ")
                sql_txt.AppendLine("  INNER JOIN T_GROUP_INFO")
                sql_txt.AppendLine("    ON ")
                sql_txt.AppendLine("      T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
                sql_txt.AppendLine(" ")
                sql_txt.AppendLine("WHERE ")
                sql_txt.AppendLine("  ( ")
                sql_txt.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "') ")
                sql_txt.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "') ")
                sql_txt.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "') ")
                sql_txt.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "') ")
                sql_txt.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "') ")
                ' Keeps only grant rows whose APPLY_TIMES equals the application's own
                ' SERIAL_NUMBER. This way each application is paired with its matching grant
                ' rather than with every grant of the certification.
                sql_txt.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                ' Only applications of kind '10' are listed, which is the same code
                ' CreateSQL_InsertShinseiInfo writes into APPLY_KUBUN.
                sql_txt.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' iSchoolSerialNo is embedded as quoted text; for example, 7 produces
                ' SCHOOL_SERIAL_NUMBER = '7'.
                sql_txt.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                sql_txt.AppendLine("  ) ")
                sql_txt.AppendLine("ORDER BY ")
                sql_txt.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID ")
            End If

            Return sql_txt.ToString

        Catch ex As Exception
            ' The Catch only rethrows, so any error raised while building the text goes back to
            ' the caller; the same pattern repeats in every builder below.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：世帯状況管理（既に同様の全課程・年度の処理が行われているか）の取得
    ''' </summary>
    ''' <remarks>処理時は、他処理中でないこと、該当年度以外に処理済みのものがあると処理抜けするため</remarks>
    Private Function CreateSQL_SelectStateManage_CheckOtherApply() As String
        ' Lists active state rows (STATUS '1') of the current prefecture, school type, school,
        ' course and year whose processing kind is anything other than '10'. Each row is joined to
        ' its applications so the caller also gets the certification ID and the base record's
        ' CREDIT_FLAG. The result is empty when no other kind of processing is recorded for this
        ' year.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine(" SELECT ")
            ' Adds the application's CERTIFICATION_ID and the base record's CREDIT_FLAG to all the
            ' state columns.
            sql_txt.AppendLine("  T_STATE_MANAGE.*, T_SHINSEIINFO.CERTIFICATION_ID, T_JKSDAITYO_BASE.CREDIT_FLAG ")
            sql_txt.AppendLine(" FROM ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("  T_SHINSEIINFO")
            sql_txt.AppendLine(" ON ")
            sql_txt.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER    = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER")
            ' The second join condition keeps only applications whose APPLY_KUBUN equals the state
            ' row's SYORI_KBN. A state row therefore repeats once for each such application, each
            ' copy carrying its own CERTIFICATION_ID.
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN        = T_SHINSEIINFO.APPLY_KUBUN")
            sql_txt.AppendLine(" ")
            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("  T_JKSDAITYO_BASE")
            sql_txt.AppendLine(" ON ")
            sql_txt.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_BASE.CERTIFICATION_ID")
            sql_txt.AppendLine(" WHERE  ")
            sql_txt.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
            ' Kind '10' is what CreateSQL_InsertStateManage writes, so rows inserted by that
            ' builder never appear in this result.
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN   <> '10'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            ' Sorting by serial number puts the earliest recorded processing first.
            sql_txt.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' SQL文生成処理：世帯状況管理（既に同様の全課程・異なった年度の取込処理が行われているか）の取得
    ''' </summary>
    ''' <remarks>処理年度に取込済みでない場合は、どの課程のものか判断するために取得する</remarks>
    Private Function CreateSQL_SelectStateManage_CheckTargetYear() As String
        ' Uses the same join and columns as CreateSQL_SelectStateManage_CheckOtherApply, but
        ' selects active rows of every year except the processing year. It does not exclude any
        ' processing kind, so kind '10' rows from other years match as well.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine(" SELECT ")
            sql_txt.AppendLine("  T_STATE_MANAGE.*, T_SHINSEIINFO.CERTIFICATION_ID, T_JKSDAITYO_BASE.CREDIT_FLAG ")
            sql_txt.AppendLine(" FROM ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("  T_SHINSEIINFO")
            sql_txt.AppendLine(" ON ")
            sql_txt.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER    = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SYORI_KBN        = T_SHINSEIINFO.APPLY_KUBUN")
            sql_txt.AppendLine(" ")
            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("  T_JKSDAITYO_BASE")
            sql_txt.AppendLine(" ON ")
            sql_txt.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_BASE.CERTIFICATION_ID")
            sql_txt.AppendLine(" WHERE  ")
            sql_txt.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
            ' The year is compared as text against the string form of clsDefine._intShoriNendo, so
            ' any TARGET_YEAR string that differs from it qualifies.
            sql_txt.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR <> '" & clsDefine._intShoriNendo.ToString() & "'")
            sql_txt.AppendLine(" AND T_STATE_MANAGE.STATUS       = '1'")
            sql_txt.AppendLine(" ORDER BY T_STATE_MANAGE.SERIAL_NUMBER")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：世帯状況管理の取得
    ''' </summary>
    ''' <remarks>実績報告の情報を取得する</remarks>
    Private Function CreateSQL_SelectStateManage_GetJissekiHoukoku() As String
        ' Returns all columns of the state row holding the largest serial number among kind '10'
        ' rows for the current prefecture, school type, school, course and year.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("SELECT ")
            sql_txt.AppendLine("    * ")
            sql_txt.AppendLine("FROM ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine("WHERE  ")
            sql_txt.AppendLine("  SERIAL_NUMBER = ( ")
            sql_txt.AppendLine("  SELECT ")
            ' When no such row exists, IFNULL makes the subquery yield 0, and the outer query then
            ' looks for SERIAL_NUMBER 0. The outer WHERE compares only SERIAL_NUMBER, so all the
            ' scope conditions live inside the subquery.
            sql_txt.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sql_txt.AppendLine("  FROM ")
            sql_txt.AppendLine("    T_STATE_MANAGE")
            sql_txt.AppendLine("  WHERE  ")
            sql_txt.AppendLine("        TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine("    AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine("    AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine("    AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine("    AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine("    AND SYORI_KBN   = '10' ")
            sql_txt.AppendLine(") ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：直近の後付処理回数と更新元の申請通番・確定申請回数の取得処理
    ''' </summary>
    ''' <param name="iDispMode">画面表示モード(1：新規渇望追加, 2：確定後訂正追加, 3：過去渇望訂正追加)</param>
    ''' <param name="iSchoolSerialNo">申請通番</param>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(iDispMode As Integer, iSchoolSerialNo As Integer) As String
        ' Returns MAX_SERIAL_NUMBER, the serial of the chosen kind '08' or '09' state row for the
        ' current scope and year. It also returns MAX_APPLY_TIMES, the highest APPLY_TIMES among
        ' confirmed records of those kinds that belong to that state row's applications.
        Try

            Dim sql_txt As New StringBuilder

            ' Because the SELECT aggregates without GROUP BY, SQLite returns exactly one row. When
            ' the joins match nothing, the bare SERIAL_NUMBER column is NULL and IFNULL turns it
            ' into 0, while MAX_APPLY_TIMES falls back to 1, so the caller reads 0 and 1.
            sql_txt.AppendLine(" SELECT IFNULL(T_STATE_MANAGE.SERIAL_NUMBER, 0) AS MAX_SERIAL_NUMBER , IFNULL(  MAX( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) AS MAX_APPLY_TIMES")
            sql_txt.AppendLine(" FROM ")
            sql_txt.AppendLine("     T_STATE_MANAGE")
            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("     T_SHINSEIINFO")
            sql_txt.AppendLine(" ON ")
            sql_txt.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            ' The subquery picks the single state serial to use. If no '08' or '09' row exists it
            ' yields 0, and the join then looks for serial number 0.
            sql_txt.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER = ( ")
            sql_txt.AppendLine("         SELECT ")
            sql_txt.AppendLine("             IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sql_txt.AppendLine("         FROM ")
            sql_txt.AppendLine("             T_STATE_MANAGE")
            sql_txt.AppendLine("         WHERE  ")
            sql_txt.AppendLine("             TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine("         AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine("         AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine("         AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine("         AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine("         AND SYORI_KBN   IN (")
            sql_txt.AppendLine("                               '08', ")
            sql_txt.AppendLine("                               '09' ")
            sql_txt.AppendLine("         )")

            If iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                ' This is appended before the subquery's closing parenthesis, so it becomes part
                ' of the subquery. In eDecide and eDisp only earlier serials count: with
                ' iSchoolSerialNo 5 and qualifying rows at serials 2 and 6, the subquery picks 2.
                ' In other modes the latest qualifying row is used whatever its serial.
                sql_txt.AppendLine("     AND SERIAL_NUMBER   <  " & iSchoolSerialNo)
            End If

            sql_txt.AppendLine(" ) ")

            sql_txt.AppendLine(" INNER JOIN ")
            sql_txt.AppendLine("     T_KAKUTEIRECORD")
            sql_txt.AppendLine(" ON ")
            ' A confirmed record matches when its SERIAL_NUMBER and CERTIFICATION_ID equal those
            ' of an application of the chosen state row. It must also carry the current school
            ' type, school, course and year and one of the two kinds.
            sql_txt.AppendLine("     T_SHINSEIINFO.SERIAL_NUMBER     = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sql_txt.AppendLine(" AND T_SHINSEIINFO.CERTIFICATION_ID  = T_KAKUTEIRECORD.CERTIFICATION_ID  ")
            sql_txt.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine(" AND T_KAKUTEIRECORD.APPLY_KUBUN   IN (")
            sql_txt.AppendLine("                                         '08', ")
            sql_txt.AppendLine("                                         '09' ")
            sql_txt.AppendLine(" )")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：最大申請通番の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectStateManage_GetMaxSerialNo() As String
        ' Yields one row with the highest serial number recorded for this prefecture, school type,
        ' school and course, or 0 when none exists. There is no TARGET_YEAR or kind condition, so
        ' serials from other years and kinds count as well.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("SELECT ")
            sql_txt.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sql_txt.AppendLine("FROM ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine("WHERE  ")
            sql_txt.AppendLine("( ")
            sql_txt.AppendLine("      TDFK_ID    = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine("  AND COURSE     = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine(") ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：当該処理における最大訂正回数の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectStateManage_GetMaxModify() As String
        ' Returns MDFY_MAX, the largest MODIFY_TIMES among kind '10' rows for the current scope
        ' and year, or 0 when there are none. Rows written by CreateSQL_InsertStateManage have
        ' exactly this kind and scope, so they feed later results of this query.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("SELECT ")
            sql_txt.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            sql_txt.AppendLine("FROM ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine("WHERE ")
            sql_txt.AppendLine("( ")
            sql_txt.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine("  AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine("  AND SYORI_KBN   = '10' ")
            sql_txt.AppendLine(") ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：世帯状況管理 データ登録処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertStateManage() As String
        ' Inserts one state row for the current scope, using g_iSchoolSerialNo as SERIAL_NUMBER
        ' and g_iModifyNo as MODIFY_TIMES, so both fields must be set before this builder is
        ' called.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("INSERT INTO ")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine("(")
            sql_txt.AppendLine("   TDFK_ID ")
            sql_txt.AppendLine(" , SCHOOL_SYU ")
            sql_txt.AppendLine(" , SCHOOL_ID ")
            sql_txt.AppendLine(" , COURSE ")
            sql_txt.AppendLine(" , TARGET_YEAR ")
            sql_txt.AppendLine(" , SERIAL_NUMBER ")
            sql_txt.AppendLine(" , CREATE_DATE ")
            sql_txt.AppendLine(" , CREATE_USER_ID ")
            sql_txt.AppendLine(" , UPDATE_DATE ")
            sql_txt.AppendLine(" , UPDATE_USER_ID ")
            sql_txt.AppendLine(" , DELETE_FLG ")
            sql_txt.AppendLine(" , SYORI_KBN ")
            sql_txt.AppendLine(" , MODIFY_TIMES ")
            sql_txt.AppendLine(" , STATUS ")
            sql_txt.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            sql_txt.AppendLine(") ")
            sql_txt.AppendLine("VALUES ")
            sql_txt.AppendLine("( ")
            sql_txt.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine(" ," & g_iSchoolSerialNo.ToString())
            ' CREATE_DATE and UPDATE_DATE come from SQLite's datetime('now','localtime'). They are
            ' therefore fixed when the statement executes, not when the string is built.
            sql_txt.AppendLine(" ,  datetime('now' , 'localtime') ")
            sql_txt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sql_txt.AppendLine(" ,  datetime('now' , 'localtime') ")
            sql_txt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sql_txt.AppendLine(" ,0 ")
            ' Kind '10' is the value that GetJissekiHoukoku and GetMaxModify filter on and that
            ' CheckOtherApply excludes. STATUS '1' on the next value is what CheckTargetYear
            ' matches in other years.
            sql_txt.AppendLine(" ,'10' ")
            sql_txt.AppendLine(" ,'" & g_iModifyNo.ToString() & "' ")
            sql_txt.AppendLine(" ,'1' ")
            ' The CSV file name comes from g_strCsvFileName and passes through RpKg, as the
            ' prefecture code and school type do.
            sql_txt.AppendLine(" ,'" & clsDBCommon.RpKg(g_strCsvFileName) & "' ")
            sql_txt.AppendLine(") ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：世帯状況管理 削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteStateManage() As String
        ' Removes the state rows of the current scope and year whose SERIAL_NUMBER equals
        ' g_iSchoolSerialNo, whatever their kind or status. Application rows pointing at that
        ' serial through SCHOOL_SERIAL_NUMBER are not touched by this statement.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("DELETE FROM")
            sql_txt.AppendLine("  T_STATE_MANAGE")
            sql_txt.AppendLine("WHERE")
            sql_txt.AppendLine("( ")
            sql_txt.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sql_txt.AppendLine("  AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sql_txt.AppendLine("  AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sql_txt.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sql_txt.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString())
            sql_txt.AppendLine(") ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：申請情報データを取得
    ''' </summary>
    ''' <param name="iSchoolSerialNo">申請通番</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_BySchoolSerialNo(iSchoolSerialNo As Integer) As String
        ' Lists the non-deleted applications of kind '10' filed under school serial
        ' iSchoolSerialNo, ordered by certification ID. The serial is compared as quoted text.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("SELECT ")
            sql_txt.AppendLine("  T_SHINSEIINFO.* ")
            sql_txt.AppendLine("FROM ")
            sql_txt.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            sql_txt.AppendLine("WHERE ")
            sql_txt.AppendLine("  ( ")
            sql_txt.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sql_txt.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '10') ")
            sql_txt.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sql_txt.AppendLine("  ) ")
            sql_txt.AppendLine("ORDER BY ")
            sql_txt.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：最大申請通番の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_GetMaxSerialNo(Optional ByVal strCerId As String = "") As String
        ' Returns one row with the highest application SERIAL_NUMBER, or 0 when nothing matches.
        ' When clsCommon.CheckSetValue accepts strCerId, the maximum is limited to that
        ' certification's non-deleted applications; otherwise it is taken over the whole table,
        ' deleted rows included.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("SELECT ")
            sql_txt.AppendLine("  IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sql_txt.AppendLine("FROM ")
            sql_txt.AppendLine("  T_SHINSEIINFO")
            If clsCommon.CheckSetValue(strCerId) Then
                sql_txt.AppendLine("WHERE  ")
                sql_txt.AppendLine("( ")
                sql_txt.AppendLine("       (T_SHINSEIINFO.CERTIFICATION_ID = '" & strCerId & "') ")
                sql_txt.AppendLine("   AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
                sql_txt.AppendLine(") ")
            End If

            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成処理：申請情報データ登録処理
    ''' </summary>
    ''' <param name="iSerialNo">CSVの申請通番</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertShinseiInfo(drRow As DataRow, iSerialNo As Integer) As String
        ' Builds one application row for the certification in drRow. iSerialNo becomes its
        ' SERIAL_NUMBER, while g_iSchoolSerialNo becomes SCHOOL_SERIAL_NUMBER, which ties the row
        ' to the state row that CreateSQL_InsertStateManage writes under the same serial. drRow
        ' must have CERTIFICATION_ID and BIKOU columns.
        Try

            Dim sql_txt As New StringBuilder

            sql_txt.AppendLine("INSERT INTO T_SHINSEIINFO")
            sql_txt.AppendLine("(")
            sql_txt.AppendLine("   CERTIFICATION_ID ")
            sql_txt.AppendLine(" , SERIAL_NUMBER ")
            sql_txt.AppendLine(" , CREATE_DATE ")
            sql_txt.AppendLine(" , CREATE_USER_ID ")
            sql_txt.AppendLine(" , UPDATE_DATE ")
            sql_txt.AppendLine(" , UPDATE_USER_ID ")
            sql_txt.AppendLine(" , DELETE_FLG ")
            sql_txt.AppendLine(" , APPLY_DAY ")
            sql_txt.AppendLine(" , APPLY_KUBUN ")
            sql_txt.AppendLine(" , START_YM ")
            sql_txt.AppendLine(" , STATUS ")
            sql_txt.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sql_txt.AppendLine(" , BIKOU ")
            sql_txt.AppendLine(" ) ")
            sql_txt.AppendLine("VALUES ")
            sql_txt.AppendLine(" ( ")
            sql_txt.AppendLine("  '" & clsDBCommon.RpKg(drRow.Item("CERTIFICATION_ID")) & "' ")
            sql_txt.AppendLine(" , " & iSerialNo)
            sql_txt.AppendLine(" ,  datetime('now' , 'localtime') ")
            sql_txt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sql_txt.AppendLine(" ,  datetime('now' , 'localtime') ")
            sql_txt.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sql_txt.AppendLine(" ,0 ")
            ' The report date is read from dtpReportDay.Text, and CDate throws if that text cannot
            ' be parsed as a date. The yyyy/MM/dd string is converted by
            ' clsCommon.funcCnvDateToDBDate and appended without surrounding quotes, so the
            ' helper's output goes into the SQL exactly as returned.
            sql_txt.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpReportDay.Text), "yyyy/MM/dd")))
            sql_txt.AppendLine(" , '10' ")
            ' START_YM is the month of clsCommon.funcStartDay for the processing year, formatted
            ' as yyyy/MM and then passed through the same conversion.
            sql_txt.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))
            sql_txt.AppendLine(" , '1' ")
            sql_txt.AppendLine(" , '" & g_iSchoolSerialNo.ToString() & "' ")
            ' Calling ToString turns a DBNull remark into an empty string before it reaches RpKg.
            sql_txt.AppendLine(" , '" & clsDBCommon.RpKg(drRow.Item("BIKOU").ToString) & "' ")
            sql_txt.AppendLine(" ) ")


            Return sql_txt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region 'SQL文生成処理


End Class
