Option Explicit On

Imports System.Text

Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

#Region "★メソッド"
#Region "データ取得SQL"
    ''' <summary>
    ''' データ取得SQL作成(On Memory用グループ情報)
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertGroupInfo(ByVal p_drRow As DataRow) As String

        ' The function-name variable is the return value. It gets the built text only after every
        ' append succeeds, and the Catch rethrows, so a caller receives either the whole statement
        ' or an exception, never part of one.
        CreateSQL_InsertGroupInfo = ""
        Dim strSQL As New StringBuilder

        Try

            strSQL.AppendLine("")
            ' The 19 column names listed here pair one for one, in order, with the 19 value
            ' expressions after VALUES. Adding or moving a column means changing both lists at the
            ' same position.
            strSQL.AppendLine("INSERT INTO T_GROUP_INFO ")
            strSQL.AppendLine("(")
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
            ' Text columns are passed through clsDBCommon.RpKg and wrapped in single quotes here.
            ' The results of clsCommon.funcCnvToDBData and funcCnvDateToDBDate are appended
            ' without quotes, so those helpers must supply the literal exactly as it has to appear
            ' in the SQL.
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("GROUP_ID")))
            ' datetime('now','localtime') is an SQLite function evaluated inside the database when
            ' the statement runs, so CREATE_DATE and UPDATE_DATE are not built on the .NET side.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' Creator and updater both take clsDefine._strUserID, because this statement only ever
            ' inserts a new row.
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            ' New rows are written with DELETE_FLG 0.
            strSQL.AppendLine(" ,0 ")
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(p_drRow("GROUP_NAME")) & "' ")
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("UNITS")))
            ' Date columns are turned into text with ToString before funcCnvDateToDBDate converts
            ' them; a DBNull value reaches the helper as an empty string.
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("START_YM").ToString))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REGISTER_KIKAN")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PLAN_BASE_AMOUNT")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_MONTH")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANSTART").ToString))
            strSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANEND").ToString))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("RUISEKI_UNITS")))
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU")) & "' ")
            strSQL.AppendLine(" ) ")

            CreateSQL_InsertGroupInfo = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    '''  データ取得SQL作成(On Memory用共済代行ユニット情報)
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksDaityo_Tanni(ByVal p_drRow As DataRow) As String

        CreateSQL_InsertJksDaityo_Tanni = ""
        Dim strSQL As New StringBuilder
        Dim i As Integer

        Try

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

            ' Emits 36 column names as triples per month index. i = 1 gives FEES_AMOUNT_1,
            ' REDUCE_AMOUNT_1 and PAY_AMOUNT_1, then i = 2, and so on up to 12. With the 8 fixed
            ' columns and BIKOU, the statement has 45 columns.
            For i = 1 To 12
                strSQL.AppendLine(" , FEES_AMOUNT_" & i.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & i.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & i.ToString)
            Next i

            strSQL.AppendLine(" , BIKOU ")

            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("GROUP_ID")))
            ' TARGET_YEAR is written as a quoted text literal, unlike GROUP_ID, which goes through
            ' funcCnvToDBData unquoted.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR")) & "' ")

            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" ,0 ")

            ' This loop must walk months and amount kinds in the same order as the column loop
            ' above. The row is indexed by the same built names, so the source DataTable needs all
            ' 36 columns or the DataRow indexer throws ArgumentException.
            For i = 1 To 12
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & i.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & i.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & i.ToString)))
            Next i

            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")
            strSQL.AppendLine(" ) ")

            CreateSQL_InsertJksDaityo_Tanni = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SQL文作成(学校設置者マスタ更新)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SclSettisyaUpdate(ByRef p_objData As Object) As String

        CreateSQL_SclSettisyaUpdate = ""
        Dim strSQL As New StringBuilder

        Try
            ' p_objData is typed Object, so every strSettisya member below is resolved by late
            ' binding at run time. An object lacking one of them fails with MissingMemberException
            ' while the statement is being built.
            strSQL.AppendLine(" UPDATE  M_SCL_SETTISYA ")
            ' Only the name, representative, postal number and address columns change; the three
            ' key columns in the WHERE clause are left as they are.
            strSQL.AppendLine(" SET     SETTISYA_NAME   = '" & clsDBCommon.RpKg(p_objData.strSettisyaName) & "'")
            strSQL.AppendLine("  ,      DAIHYO_YAKU     = '" & clsDBCommon.RpKg(p_objData.strSettisyaDaihyoYaku) & "'")
            strSQL.AppendLine("  ,      DAIHYO_NAME     = '" & clsDBCommon.RpKg(p_objData.strSettisyaDaihyoName) & "'")
            strSQL.AppendLine("  ,      POST_NUMBER     = '" & clsDBCommon.RpKg(p_objData.strSettisyaPostNumber) & "'")
            strSQL.AppendLine("  ,      ADDRESS1        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress1) & "'")
            strSQL.AppendLine("  ,      ADDRESS2        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress2) & "'")
            strSQL.AppendLine("  ,      ADDRESS3        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress3) & "'")
            ' TDFK_ID, SETTISYA_KBN and SETTISYA_ID together select the row. If no row matches,
            ' the UPDATE changes nothing and raises no error.
            strSQL.AppendLine(" WHERE   TDFK_ID         = '" & clsDBCommon.RpKg(p_objData.strSettisyaTdkfId) & "'")
            strSQL.AppendLine(" AND     SETTISYA_KBN    = '" & clsDBCommon.RpKg(p_objData.strSettisyaKbn) & "'")
            strSQL.AppendLine(" AND     SETTISYA_ID     = '" & clsDBCommon.RpKg(p_objData.strSettisyaId) & "'")

            CreateSQL_SclSettisyaUpdate = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SQL文作成(学校マスタ更新)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolUpdate(ByRef p_objData As Object) As String

        CreateSQL_SchoolUpdate = ""
        Dim strSQL As New StringBuilder

        Try
            ' Uses the same late-bound pattern as the settisya update, keyed on four columns:
            ' TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE.
            strSQL.AppendLine("UPDATE M_SCHOOL ")
            strSQL.AppendLine("SET     SCHOOL_NAME  = '" & clsDBCommon.RpKg(p_objData.strSchoolName) & "'")
            strSQL.AppendLine(" ,      SETTISYA_KBN = '" & clsDBCommon.RpKg(p_objData.strSchoolSettisyaKbn) & "'")
            strSQL.AppendLine(" ,      SETTISYA_ID  = '" & clsDBCommon.RpKg(p_objData.strSchoolSettisyaId) & "'")
            strSQL.AppendLine(" ,      YAKUSYOKU    = '" & clsDBCommon.RpKg(p_objData.strSchoolDaihyoYaku) & "'")
            strSQL.AppendLine(" ,      DAIHYOSYA    = '" & clsDBCommon.RpKg(p_objData.strSchoolDaihyoName) & "'")
            strSQL.AppendLine(" ,      ADDRESS1     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress1) & "'")
            strSQL.AppendLine(" ,      ADDRESS2     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress2) & "'")
            strSQL.AppendLine(" ,      ADDRESS3     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress3) & "'")
            ' The two fee values go through funcCnvToDBData and are appended unquoted, unlike the
            ' text columns around them.
            strSQL.AppendLine(" ,      MONTH_FEES   = " & clsCommon.funcCnvToDBData(p_objData.strSchoolMonthFees))
            strSQL.AppendLine(" ,      UNIT_FEES    = " & clsCommon.funcCnvToDBData(p_objData.strSchoolUnitFees))
            strSQL.AppendLine(" ,      SCHOOL_INJI  = '" & clsDBCommon.RpKg(p_objData.strSchoolInji) & "'")
            strSQL.AppendLine(" WHERE  TDFK_ID      = '" & clsDBCommon.RpKg(p_objData.strSchoolTdkfId) & "'")
            strSQL.AppendLine(" AND    SCHOOL_SYU   = '" & clsDBCommon.RpKg(p_objData.strSchoolSyu) & "'")
            strSQL.AppendLine(" AND    SCHOOL_ID    = '" & clsDBCommon.RpKg(p_objData.strSchoolId) & "'")
            strSQL.AppendLine(" AND    COURSE       = '" & clsDBCommon.RpKg(p_objData.strSchoolCourse) & "'")


            CreateSQL_SchoolUpdate = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SQL文作成(共済加入者情報テーブル更新[ファイル出力日])
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateShinseiInfo_FileOut(ByVal p_drRow As DataRow) As String

        CreateSQL_UpdateShinseiInfo_FileOut = ""
        Dim strSQL As New StringBuilder

        Try
            ' The notice date and document number are read straight from the form controls, so
            ' every row updated in one pass gets the same SETVALUE9 and SETVALUE10. The DataRow
            ' supplies only the key.
            strSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            strSQL.AppendLine(" SET ")
            ' CDate parses the picker's displayed text; text it cannot parse throws
            ' InvalidCastException, which the Catch rethrows. CreateSQL_InsertSinseiInfo formats
            ' SETVALUE9 the same way, as yyyy/MM/dd.
            strSQL.AppendLine("     SETVALUE9           = '" & Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd") & "' ")
            strSQL.AppendLine("   , SETVALUE10          = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(" WHERE ")
            ' The key pair CERTIFICATION_ID and SERIAL_NUMBER is compared as quoted text.
            strSQL.AppendLine("     CERTIFICATION_ID    = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" AND SERIAL_NUMBER       = '" & clsDBCommon.RpKg(p_drRow("SERIAL_NUMBER")) & "' ")

            CreateSQL_UpdateShinseiInfo_FileOut = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' データ取得SQL作成(本人情報_本人情報)
    ''' </summary>
    ''' <param name="p_intDispMode">0 : ファイル選択より、 1 : メニューより処理実行</param>
    ''' <param name="p_strCertificationIdList">認定ID一覧</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal p_intDispMode As Integer _
                                                   , Optional ByVal p_strCertificationIdList As String = "") As String

        CreateSQL_SelectJksDaityo_Base = ""
        Dim strSQL As New StringBuilder

        Try
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.* ")
            ' ROWID is SQLite's built-in row identifier, exposed here as ROW_ID. CsvFileInput
            ' copies this value into the new T_GROUP_INFO rows it adds.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' Every returned row carries an extra text column STATUS with the value '1'.
            strSQL.AppendLine("    ,'" & CStr(1) & "' AS STATUS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            ' The two inner joins are added only for eDecide and eDisp, whose WHERE clauses filter
            ' on T_SHINSEIINFO and T_STATE_MANAGE. A base row with no matching application row or
            ' state row drops out. For eCsvIn, the base table is queried alone.
            If (p_intDispMode = enDispMode.eDecide) OrElse (p_intDispMode = enDispMode.eDisp) Then
                '画面上の条件を元に対象者を絞込む為、共済加入者情報・処理対象テーブルで対象者を絞り込む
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

            ' p_strCertificationIdList is inserted as-is into IN (...), so the caller must pass it
            ' already quoted and comma separated. CsvFileInput passes batches such as 'A', 'B'
            ' built with RpKg.
            If (p_intDispMode = enDispMode.eCsvIn) Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf (p_intDispMode = enDispMode.eDecide) Then '学校番号表示時
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                ' APPLY_KUBUN '03' and STATUS '2' are the values CreateSQL_InsertSinseiInfo
                ' writes, so rows saved by UpdateDB are the ones this filter finds on reload.
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

            ElseIf (p_intDispMode = enDispMode.eDisp) Then '学校番号非表示
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If

            ' Any mode other than eCsvIn, eDecide or eDisp adds neither joins nor a WHERE clause,
            ' so the query returns every base row. ORDER BY is appended in every case.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            CreateSQL_SelectJksDaityo_Base = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' データ取得SQL作成(本人情報_状態管理)
    ''' </summary>
    ''' <param name="p_intDispMode">0 : ファイル選択より、 1 : メニューより処理実行</param>
    ''' <param name="p_strCertificationIdList">認定ID一覧</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State(ByVal p_intDispMode As Integer _
                                                    , Optional ByVal p_strCertificationIdList As String = "") As String

        CreateSQL_SelectJksDaityo_State = ""
        Dim strSQL As New StringBuilder

        Try
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.* ")
            ' ROW_ID comes from the base table rather than from T_JKSDAITYO_STATE, so it is filled
            ' even when the state side of the join is empty.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            If (p_intDispMode = enDispMode.eDecide) OrElse (p_intDispMode = enDispMode.eDisp) Then
                '画面上の条件を元に対象者を絞込む為、共済加入者情報・処理対象テーブルで対象者を絞り込む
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

            strSQL.AppendLine(" ")
            ' The LEFT JOIN keeps base rows that have no state record. Such a row comes back once
            ' with all T_JKSDAITYO_STATE columns NULL, while a certification ID with three state
            ' rows comes back three times.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            ' These WHERE branches repeat CreateSQL_SelectJksDaityo_Base exactly, so both queries
            ' pick the same certification IDs for the same mode and globals. Keeping them
            ' identical keeps the loaded base and state tables in step.
            If (p_intDispMode = enDispMode.eCsvIn) Then
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

            ElseIf (p_intDispMode = enDispMode.eDecide) Then '学校番号表示時
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

            ElseIf (p_intDispMode = enDispMode.eDisp) Then '学校番号非表示
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")
            End If
            strSQL.AppendLine("ORDER BY ")
            ' Sorting by ID and then TARGET_YEAR groups each person's state rows together in year
            ' order.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_State = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#End Region

End Class
