#Region "インポート"
Option Explicit On

Imports System.Text
Imports KSS3.clsCommon
Imports KSS3.clsFORMCommon
Imports KSS3.clsFORMName
Imports KSS3.clsDefault
Imports KSS3.clsDBCommon
Imports KSS3.clsMSGCommon
Imports KSS3.clsMSGCommonData
Imports KSS3.clsMSGController
Imports KSS3.clsIkkatuController
Imports KSS3.clsDBController
Imports KSS3.clsDefine
Imports KSS3.clsLogWriteController
#End Region

Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region "SQL生成関数(共通)"
    '***********************************************************************************
    ' 機能      :T_GROUP_INFOグループ情報登録用SQL生成
    '
    ' 返り値    :文字列     生成したSQL
    '
    ' 機能説明  :T_GROUP_INFOのグループ情報登録用SQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_InsertGroupInfo(ByVal p_drRow As DataRow) As String

        ' Builds one INSERT for T_GROUP_INFO from a single DataRow. The column list and the VALUES
        ' list are matched only by position, so a column added to one list must be added at the
        ' same place in the other. The row must contain every column named below, because
        ' DataRow.Item throws for an unknown column name. Text columns are wrapped in single
        ' quotes after RpKg. Other values are spliced in unquoted from funcCnvToDBData or
        ' funcCnvDateToDBDate.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_GROUP_INFO ")
            strSQL.AppendLine("(")
            ' The nineteen columns here line up one-to-one with the nineteen values appended
            ' below, starting with CERTIFICATION_ID and ending with BIKOU.
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , GROUP_ID ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , GROUP_NAME ")
            strSQL.AppendLine(" , UNITS ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , REGISTER_KIKAN ")
            strSQL.AppendLine(" , CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            strSQL.AppendLine(" , FEES ")
            strSQL.AppendLine(" , REDUCE_MONTH ")
            strSQL.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            strSQL.AppendLine(" , YEAR_UNITS_KIKANEND ")
            strSQL.AppendLine(" , RUISEKI_UNITS ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("  '" & RpKg(p_drRow.Item("CERTIFICATION_ID")) & "' ")
            ' The result of funcCnvToDBData goes in without surrounding quotes, so it must already
            ' be a complete SQL literal by itself.
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("GROUP_ID")))
            ' Both CREATE_DATE and UPDATE_DATE are filled by SQLite's datetime('now','localtime')
            ' when the statement runs, not when it is built. Both user columns take the same
            ' _strUserID, so a new row starts with creator equal to last updater.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & _strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & _strUserID & "' ")
            ' DELETE_FLG is written as the literal 0 for every inserted row.
            strSQL.AppendLine(" ,0 ")
            strSQL.AppendLine(" ,'" & RpKg(p_drRow.Item("GROUP_NAME")) & "' ")
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("UNITS")))
            ' Date columns are converted with ToString first. A DBNull cell therefore reaches
            ' funcCnvDateToDBDate as an empty string rather than as DBNull.
            strSQL.AppendLine(" , " & funcCnvDateToDBDate(p_drRow.Item("START_YM").ToString))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("REGISTER_KIKAN")))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("CREDIT_REGISTER_UNITS")))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("PLAN_BASE_AMOUNT")))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("FEES")))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("REDUCE_MONTH")))
            strSQL.AppendLine(" , " & funcCnvDateToDBDate(p_drRow.Item("YEAR_UNITS_KIKANSTART").ToString))
            strSQL.AppendLine(" , " & funcCnvDateToDBDate(p_drRow.Item("YEAR_UNITS_KIKANEND").ToString))
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("RUISEKI_UNITS")))
            strSQL.AppendLine(" , '" & RpKg(p_drRow.Item("BIKOU")) & "' ")
            strSQL.AppendLine(" ) ")

            ' Assigning to the function name sets the return value, the same as Return in the
            ' other builders.
            CreateSQL_InsertGroupInfo = strSQL.ToString

        Catch ex As Exception
            ' Any failure is passed straight back to the caller; this builder neither logs nor
            ' shows a message.
            Throw ex
        End Try

    End Function

    '***********************************************************************************
    ' 機能      :T_JKSDAITYO_UNITSグループ情報登録用SQL生成
    '
    ' 返り値    :文字列     生成したSQL
    '
    ' 機能説明  :T_JKSDAITYO_UNITSのグループ情報登録用SQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_InsertJksDaityo_Tanni(ByVal p_drRow As DataRow) As String

        ' Builds one INSERT for T_JKSDAITYO_UNITS with 45 columns: 8 fixed columns, 36 monthly
        ' columns from the loop (12 months × 3), and BIKOU. As in the group insert, columns and
        ' values are paired only by position. Both loops must therefore emit their names in the
        ' same order.
        Try

            Dim strSQL As New System.Text.StringBuilder
            Dim intCnt As Integer

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , GROUP_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' Each pass adds three columns for one month. intCnt = 1 gives FEES_AMOUNT_1,
            ' REDUCE_AMOUNT_1, PAY_AMOUNT_1, then intCnt = 2 continues with FEES_AMOUNT_2, and so
            ' on. The interleaved order is what the VALUES loop below relies on.
            For intCnt = 1 To 12
                strSQL.AppendLine(" , FEES_AMOUNT_" & intCnt.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & intCnt.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & intCnt.ToString)
            Next
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & RpKg(p_drRow.Item("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("GROUP_ID")))
            ' TARGET_YEAR is quoted here, so it is stored as text even if the row holds a number.
            strSQL.AppendLine(" , '" & RpKg(p_drRow.Item("TARGET_YEAR")) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & _strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & _strUserID & "' ")
            strSQL.AppendLine(" ,0 ")
            ' Reads the same 36 names from the DataRow in the same interleaved order. The row must
            ' therefore carry all twelve months of all three amount columns, or Item throws.
            For intCnt = 1 To 12
                strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("FEES_AMOUNT_" & intCnt.ToString)))
                strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("REDUCE_AMOUNT_" & intCnt.ToString)))
                strSQL.AppendLine(" , " & funcCnvToDBData(p_drRow.Item("PAY_AMOUNT_" & intCnt.ToString)))
            Next
            ' BIKOU is converted with ToString before RpKg, so a DBNull cell becomes an empty
            ' quoted string.
            strSQL.AppendLine(" , '" & RpKg(p_drRow.Item("BIKOU").ToString) & "' ")
            strSQL.AppendLine(" ) ")

            CreateSQL_InsertJksDaityo_Tanni = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '***********************************************************************************
    ' 機能      :M_SCL_SETTISYA更新用SQL生成
    '
    ' 返り値    :文字列     生成したSQL
    '
    ' 機能説明  :M_SCL_SETTISYAデータ更新用のSQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_SclSettisyaUpdate(ByRef p_objData As Object) As String
        ' p_objData is declared As Object, so every str… member below is resolved by late binding
        ' at run time. Any object passed in must expose these exact member names, or the call
        ' fails with a missing-member exception. The object is passed ByRef but is only read.
        Try

            Dim strSQL As New System.Text.StringBuilder
            ' Updates seven descriptive columns of M_SCL_SETTISYA. Every value, including the
            ' postal number, is written as a quoted string.
            strSQL.AppendLine(" UPDATE  M_SCL_SETTISYA ")
            strSQL.AppendLine(" SET     SETTISYA_NAME   = '" & RpKg(p_objData.strSettisyaName) & "'")
            strSQL.AppendLine("  ,      DAIHYO_YAKU     = '" & RpKg(p_objData.strSettisyaDaihyoYaku) & "'")
            strSQL.AppendLine("  ,      DAIHYO_NAME     = '" & RpKg(p_objData.strSettisyaDaihyoName) & "'")
            strSQL.AppendLine("  ,      POST_NUMBER     = '" & RpKg(p_objData.strSettisyaPostNumber) & "'")
            strSQL.AppendLine("  ,      ADDRESS1        = '" & RpKg(p_objData.strSettisyaAddress1) & "'")
            strSQL.AppendLine("  ,      ADDRESS2        = '" & RpKg(p_objData.strSettisyaAddress2) & "'")
            strSQL.AppendLine("  ,      ADDRESS3        = '" & RpKg(p_objData.strSettisyaAddress3) & "'")
            ' The row is chosen by the three-part key TDFK_ID, SETTISYA_KBN and SETTISYA_ID. If no
            ' row matches, the statement changes nothing and raises no error here.
            strSQL.AppendLine(" WHERE   TDFK_ID         = '" & RpKg(p_objData.strSettisyaTdkfId) & "'")
            strSQL.AppendLine(" AND     SETTISYA_KBN    = '" & RpKg(p_objData.strSettisyaKbn) & "'")
            strSQL.AppendLine(" AND     SETTISYA_ID     = '" & RpKg(p_objData.strSettisyaId) & "'")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '***********************************************************************************
    ' 機能      :M_SCHOOL更新用SQL生成
    '
    ' 返り値    : 生成したSQL
    '
    ' 機能説明  :M_SCHOOLデータ更新用のSQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_SchoolUpdate(ByRef p_objData As Object) As String

        ' Same late-bound pattern as the M_SCL_SETTISYA builder. The object must expose the
        ' strSchool… members used below, and the key here has four parts ending with COURSE.
        Try
            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("UPDATE M_SCHOOL ")

            strSQL.AppendLine("SET     SCHOOL_NAME  = '" & RpKg(p_objData.strSchoolName) & "'")
            strSQL.AppendLine(" ,      SETTISYA_KBN = '" & RpKg(p_objData.strSchoolSettisyaKbn) & "'")
            strSQL.AppendLine(" ,      SETTISYA_ID  = '" & RpKg(p_objData.strSchoolSettisyaId) & "'")
            strSQL.AppendLine(" ,      YAKUSYOKU    = '" & RpKg(p_objData.strSchoolDaihyoYaku) & "'")
            strSQL.AppendLine(" ,      DAIHYOSYA    = '" & RpKg(p_objData.strSchoolDaihyoName) & "'")
            strSQL.AppendLine(" ,      ADDRESS1     = '" & RpKg(p_objData.strSchoolAddress1) & "'")
            strSQL.AppendLine(" ,      ADDRESS2     = '" & RpKg(p_objData.strSchoolAddress2) & "'")
            strSQL.AppendLine(" ,      ADDRESS3     = '" & RpKg(p_objData.strSchoolAddress3) & "'")
            ' MONTH_FEES and UNIT_FEES are the only unquoted values in this statement. They rely
            ' on funcCnvToDBData to produce a complete literal, unlike the text columns around
            ' them.
            strSQL.AppendLine(" ,      MONTH_FEES   = " & funcCnvToDBData(p_objData.strSchoolMonthFees))
            strSQL.AppendLine(" ,      UNIT_FEES    = " & funcCnvToDBData(p_objData.strSchoolUnitFees))
            strSQL.AppendLine(" ,      SCHOOL_INJI  = '" & RpKg(p_objData.strSchoolInji) & "'")
            ' All four key parts are compared as quoted text, so the object's values must match
            ' the stored text exactly.
            strSQL.AppendLine(" WHERE  TDFK_ID      = '" & RpKg(p_objData.strSchoolTdkfId) & "'")
            strSQL.AppendLine(" AND    SCHOOL_SYU   = '" & RpKg(p_objData.strSchoolSyu) & "'")
            strSQL.AppendLine(" AND    SCHOOL_ID    = '" & RpKg(p_objData.strSchoolId) & "'")
            strSQL.AppendLine(" AND    COURSE       = '" & RpKg(p_objData.strSchoolCourse) & "'")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '***********************************************************************************
    ' 機能      :T_SHINSEIINFO更新用SQL生成
    '
    ' 返り値    :文字列     生成したSQL
    '
    ' 機能説明  :T_SHINSEIINFOデータ更新用のSQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_UpdateShinseiInfo_FileOut(ByVal p_drRow As DataRow) As String

        ' Only the key of the T_SHINSEIINFO row comes from p_drRow; both new values are read from
        ' the form's controls. dtpNoticeDay and txtCBunSyoNoOk must hold the intended values
        ' before this is called. The same two values are written to every row this builder is used
        ' for.
        Try
            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            strSQL.AppendLine(" SET ")
            ' CDate parses the control text, and Format rewrites it as yyyy/MM/dd with zero-padded
            ' month and day. Text that CDate cannot parse throws before any SQL is returned.
            strSQL.AppendLine("     SETVALUE9           = '" + Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd") + "' ") '通知
            strSQL.AppendLine("   , SETVALUE10          = '" + RpKg(txtCBunSyoNoOk.Text) + "' ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(" WHERE ")
            ' The row is identified by CERTIFICATION_ID together with SERIAL_NUMBER, so one
            ' certification can have several T_SHINSEIINFO rows.
            strSQL.AppendLine("     CERTIFICATION_ID    = '" & RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" AND SERIAL_NUMBER       = '" & p_drRow("SERIAL_NUMBER") & "' ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '***********************************************************************************
    ' 機能      :SQL生成(共通)
    '
    ' 返り値    : 生成したSQL
    '
    ' 機能説明  :在校生指導情報ベースデータ取得用のSQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal p_intDispMode As Integer, _
                                                    Optional ByVal p_strCertificationIdList As String = "") As String

        ' Returns the base-data query for the screen. Its shape depends on p_intDispMode. eCsvIn
        ' filters by a caller-supplied ID list with no joins. eDecide and eDisp join the
        ' application and state tables and filter by the current school and year. Any other mode
        ' adds no WHERE at all and selects every T_JKSDAITYO_BASE row. p_strCertificationIdList is
        ' read only in eCsvIn mode.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.* ")
            ' ROWID is exposed as ROW_ID so callers can address the exact base row later. STATUS
            ' is the constant text '1' on every returned row, since the integer 1 is concatenated
            ' between quotes.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("    ,'" & 1 & "' AS STATUS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            ' The joins are added only for the two modes whose WHERE clauses reference
            ' T_SHINSEIINFO and T_STATE_MANAGE. Without them those conditions would name tables
            ' absent from the FROM clause. The second join links an application to its state
            ' record through SCHOOL_SERIAL_NUMBER.
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                strSQL.AppendLine(" ON ")
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            '一括処理
            If p_intDispMode = enDispMode.eCsvIn Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The list is placed inside IN ( ) verbatim. The caller must pass ready-made SQL
                ' literals separated by commas, already quoted where needed.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

                '完了取り消し
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' Narrows the rows to the school identified by the shared clsDefine values and to
                ' the single state record g_intStateSerialNo, and keeps only applications with
                ' APPLY_KUBUN '02' and STATUS '2'.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                ' The processing year is converted to a string and compared as quoted text, like
                ' every other key in this clause.
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

                '更新・照会
            ElseIf p_intDispMode = enDispMode.eDisp Then
                ' Same conditions as eDecide except that SERIAL_NUMBER is not filtered. The result
                ' can therefore span every state record of the school for the processing year.
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")

            End If

            ' Ordering by CERTIFICATION_ID puts results in a fixed order. The state query below
            ' sorts by the same key first, so its rows come out in the same ID order.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '***********************************************************************************
    ' 機能      :SQL生成(共通)
    '
    ' 返り値    : 生成したSQL
    '
    ' 機能説明  :在校生指導情報ステータスデータ一括用のSQLを作成する
    '***********************************************************************************
    Private Function CreateSQL_SelectJksDaityo_State(ByVal p_intDispMode As Integer, _
                                                     Optional ByVal p_strCertificationIdList As String = "") As String

        ' Returns state rows for the same base records that CreateSQL_SelectJksDaityo_Base selects
        ' in the same mode, with identical joins and filters that must be kept in step. Because
        ' T_JKSDAITYO_STATE is LEFT JOINed, a base record with no state row still yields one row
        ' with NULL state columns. A base record with several state rows yields one row per state
        ' row.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.* ")
            ' ROW_ID here is the base table's ROWID, not the state table's. Each state row can
            ' therefore be tied back to the base row returned by the base query.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                strSQL.AppendLine(" ON ")
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If

            ' The LEFT JOIN follows any inner joins and comes before the WHERE clause, as SQL
            ' clause order requires. It is added in every mode, including eCsvIn.
            strSQL.AppendLine(" ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            '一括処理
            If p_intDispMode = enDispMode.eCsvIn Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' Same verbatim ID list as the base query, so both queries cover the same
                ' certifications when given the same string.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

                '完了取り消し
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' These conditions repeat the base query's eDecide filter. A change to one should
                ' be made to both, or the two result sets will no longer cover the same records.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '02'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

                '更新・照会
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '02'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")

            End If

            ' Rows for one certification are grouped together and ordered by TARGET_YEAR within
            ' the group. Base records with no state row have a NULL TARGET_YEAR, which SQLite
            ' sorts before non-NULL values in ascending order.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
End Class
