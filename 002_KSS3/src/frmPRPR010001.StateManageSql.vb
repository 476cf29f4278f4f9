' Builds the SQL text this form runs against T_STATE_MANAGE, T_SHINSEIINFO, T_KAKUTEIRECORD,
' T_KOUFUINFO and T_KOJINKOUFUINFO; every function only returns a string and executes nothing.
' Each statement is scoped by the prefecture, school type, school code, course and processing year
' held in clsDefine. The state-row insert and delete also read the form's g_iSchoolSerialNo,
' g_iModifyNo and CSV file-name fields, so those must be set before those builders are called.
' Values are spliced into the text rather than bound as parameters. The inserts write fixed codes
' that the matching selects filter on, and each delete keys only on columns its matching insert
' fills.
Option Explicit On
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section


Partial Public Class frmPRPR010001
    Inherits Form

#Region "生来将着CSV--所持データ"

#End Region


#Region "SQL文作成関数"

    ''' <summary>
    ''' 自都道府県かつ当該学校で最も大きなシリアル番号を求めるＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectStateManage_GetMaxSerial() As String

        ' Returns one row whose SERIAL_NUMBER column holds the highest serial stored for the
        ' current prefecture, school type, school and course, across every year and processing
        ' kind, since no TARGET_YEAR or SYORI_KBN condition is added. MAX over no rows yields
        ' NULL, which IFNULL turns into 0: with stored serials 3 and 7 the result is 7, and with
        ' none it is 0.
        Const cstrProcName As String = "T_STATE_MANAGEテーブルの最大シリアル番号を求めるSQL文作成"

        Try
            Dim sbSelect As StringBuilder = New StringBuilder()

            sbSelect.AppendLine(" SELECT ")
            sbSelect.AppendLine("     IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sbSelect.AppendLine(" FROM ")
            sbSelect.AppendLine("  T_STATE_MANAGE")
            sbSelect.AppendLine(" WHERE ")
            ' Each string key value passes through clsDBCommon.RpKg before being wrapped in single
            ' quotes, as every quoted string value in this region does, while integer values are
            ' appended with ToString or CStr.
            sbSelect.AppendLine("     TDFK_ID    = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_ID  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSelect.AppendLine(" AND COURSE     = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")

            CreateSQL_SelectStateManage_GetMaxSerial = sbSelect.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 自都道府県かつ当該学校で対象のシリアル番号で最大の交付回数を求めるＳＱＬを作成します
    ''' </summary>
    ''' <param name="iDispMode">検索モード(0:デフォルト,1:最新,2:前へ,3:次へ)</param>
    ''' <param name="iSchoolSerialNo">画面に表示させたい学校処理通番</param>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String

        ' Returns one row with MAX_SERIAL_NUMBER and MAX_APPLY_TIMES. A subquery picks a single
        ' state serial for this school and year among rows whose SYORI_KBN is '08' or '09'. The
        ' joins then gather the T_KAKUTEIRECORD rows of the applications carrying that school
        ' serial, and MAX takes their highest APPLY_TIMES.
        Const cstrProcName As String = "T_SHINSEIINFOテーブルとT_STATE_MANAGEテーブルと" & _
                                       "T_KAKUTEIRECORDテーブルから最大交付回数と最大学校処理通番を求めるSQL文作成"

        Try
            Dim sbSelect As StringBuilder = New StringBuilder()

            ' MAX aggregates without GROUP BY, so the statement yields exactly one row even when
            ' nothing matches. In that case the bare SERIAL_NUMBER is NULL and becomes 0, and
            ' MAX_APPLY_TIMES becomes 1, so the caller receives (0, 1) rather than an empty
            ' result.
            sbSelect.AppendLine(" SELECT IFNULL(T_STATE_MANAGE.SERIAL_NUMBER, 0) AS MAX_SERIAL_NUMBER , IFNULL(  MAX( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) AS MAX_APPLY_TIMES")
            sbSelect.AppendLine(" FROM ")
            sbSelect.AppendLine("     T_STATE_MANAGE")
            sbSelect.AppendLine(" INNER JOIN ")
            sbSelect.AppendLine("     T_SHINSEIINFO")
            sbSelect.AppendLine(" ON ")
            sbSelect.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            ' The join compares against a scalar subquery, so every T_SHINSEIINFO row that
            ' survives belongs to that one chosen serial. Unlike
            ' CreateSQL_SelectStateManage_GetMaxSerial, this subquery also limits to the current
            ' processing year and to SYORI_KBN '08'/'09'.
            sbSelect.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER = ( ")
            sbSelect.AppendLine("         SELECT ")
            sbSelect.AppendLine("             IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sbSelect.AppendLine("         FROM ")
            sbSelect.AppendLine("             T_STATE_MANAGE")
            sbSelect.AppendLine("         WHERE  ")
            sbSelect.AppendLine("             TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSelect.AppendLine("         AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSelect.AppendLine("         AND SCHOOL_ID       = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSelect.AppendLine("         AND COURSE          = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            sbSelect.AppendLine("         AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSelect.AppendLine("         AND SYORI_KBN   IN (")
            sbSelect.AppendLine("                               '08', ")
            sbSelect.AppendLine("                               '09' ")
            sbSelect.AppendLine("         )")
            ' Only modes 2 and 3 bound the search by the serial now shown. For example, with
            ' iSchoolSerialNo = 5 and stored '08'/'09' serials 2, 4 and 6, modes 2 and 3 pick 4,
            ' while modes 0 and 1 pick 6. When no lower serial exists the subquery returns 0;
            ' unless a state row with serial 0 exists, the join then matches nothing and the outer
            ' query gives (0, 1).
            If (iDispMode = 2 OrElse iDispMode = 3) Then
                sbSelect.AppendLine("     AND SERIAL_NUMBER   <  " & CStr(iSchoolSerialNo))
            End If
            sbSelect.AppendLine(" ) ")
            sbSelect.AppendLine(" INNER JOIN ")
            sbSelect.AppendLine("     T_KAKUTEIRECORD")
            sbSelect.AppendLine(" ON ")
            ' T_KAKUTEIRECORD is tied to each application by both CERTIFICATION_ID and
            ' SERIAL_NUMBER. It is further restricted to this school, course, year and apply kinds
            ' '08'/'09', so MAX_APPLY_TIMES only reflects records of the same scope as the chosen
            ' serial.
            sbSelect.AppendLine("     T_SHINSEIINFO.SERIAL_NUMBER     = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSelect.AppendLine(" AND T_SHINSEIINFO.CERTIFICATION_ID  = T_KAKUTEIRECORD.CERTIFICATION_ID  ")
            sbSelect.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSelect.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSelect.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            sbSelect.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSelect.AppendLine(" AND T_KAKUTEIRECORD.APPLY_KUBUN   IN (")
            sbSelect.AppendLine("                                         '08', ")
            sbSelect.AppendLine("                                         '09' ")
            sbSelect.AppendLine(" )")

            CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes = sbSelect.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' 自都道府県かつ当該学校で最も大きな訂正回数を求めるＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectStateManage_GetMaxModify() As String

        ' Returns MDFY_MAX, the highest MODIFY_TIMES among this school's current-year rows whose
        ' SYORI_KBN is '10' and STATUS is '2'. These are exactly the codes
        ' CreateSQL_InsertStateManage writes, so after inserts with g_iModifyNo 1 and 2 the result
        ' is 2. With no such row, IFNULL returns 0.
        Const cstrProcName As String = "T_STATE_MANAGEテーブルの最大訂正回数を求めるSQL文作成"

        Try
            Dim sbSelect As StringBuilder = New StringBuilder()

            sbSelect.AppendLine("SELECT ")
            sbSelect.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            sbSelect.AppendLine("FROM ")
            sbSelect.AppendLine("  T_STATE_MANAGE")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_ID  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSelect.AppendLine(" AND COURSE  = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            sbSelect.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSelect.AppendLine(" AND SYORI_KBN = '10' ")
            sbSelect.AppendLine(" AND STATUS = '2' ")

            CreateSQL_SelectStateManage_GetMaxModify = sbSelect.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_STATE_MANAGEテーブルにＩＮＳＥＲＴします
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertStateManage() As String

        ' Writes one state row for the current school and year, using g_iSchoolSerialNo as
        ' SERIAL_NUMBER and g_iModifyNo as MODIFY_TIMES, plus the two CSV file names held by the
        ' form. The column list and the VALUES list are positional and must keep the same
        ' sixteen-entry order.
        Const cstrProcName As String = "T_STATE_MANAGEテーブルINSERTSQL文作成"

        Try

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")            ' 都道府県コード
            sbSQL.AppendLine(" , SCHOOL_SYU ")         ' 学校種
            sbSQL.AppendLine(" , SCHOOL_ID ")          ' 学校コード
            sbSQL.AppendLine(" , COURSE ")             ' 課程
            sbSQL.AppendLine(" , TARGET_YEAR ")        ' 対象年度
            sbSQL.AppendLine(" , SERIAL_NUMBER ")      ' 学校処理通番
            sbSQL.AppendLine(" , CREATE_DATE ")        ' 作成年月日
            sbSQL.AppendLine(" , CREATE_USER_ID ")     ' 作成者
            sbSQL.AppendLine(" , UPDATE_DATE ")        ' 更新年月日
            sbSQL.AppendLine(" , UPDATE_USER_ID ")     ' 更新者
            sbSQL.AppendLine(" , DELETE_FLG ")         ' 削除フラグ
            sbSQL.AppendLine(" , SYORI_KBN ")          ' 処理区分
            sbSQL.AppendLine(" , MODIFY_TIMES ")       ' 更正回数
            sbSQL.AppendLine(" , STATUS ")             ' ステータス
            sbSQL.AppendLine(" , SHINSEI_CSV_FILE_NAME ")     ' 申請CSVファイル名称
            sbSQL.AppendLine(" , SHINSA_CSV_FILE_NAME ")      ' 審査CSVファイル名称
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")   ' 都道府県コード
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")   ' 学校種
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")   ' 学校コード
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")   ' 課程
            sbSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")        ' 対象年度
            sbSQL.AppendLine(" , " & g_iSchoolSerialNo.ToString())
            ' datetime('now', 'localtime') is evaluated by the database when the statement runs,
            ' so the creation and update stamps reflect execution time rather than the moment this
            ' string was built.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")              ' 作成年月日
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")             ' 作成者
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")              ' 更新年月日
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")             ' 更新者
            sbSQL.AppendLine(" ,0 ")                                            ' 削除フラグ
            ' '10' as SYORI_KBN and '2' as STATUS are the values
            ' CreateSQL_SelectStateManage_GetMaxModify filters on, so changing either here also
            ' changes which rows that query counts.
            sbSQL.AppendLine(" ,'10' ")                                         ' 処理区分
            sbSQL.AppendLine(" ,'" & g_iModifyNo.ToString() & "' ")             ' 修正回数
            sbSQL.AppendLine(" ,'2' ")                                          ' ステータス
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvFileName) & "' ")  ' 申請CSVファイル名称
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strOutCsvFileName) & "' ") ' 審査CSVファイル名称
            sbSQL.AppendLine(" ) ")

            CreateSQL_InsertStateManage = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_STATE_MANAGEテーブルから該当レコードをDELETEするＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_DeleteStateManage() As String

        ' Removes the state rows of the current school and year whose SERIAL_NUMBER equals
        ' g_iSchoolSerialNo, the same key values CreateSQL_InsertStateManage writes. SYORI_KBN and
        ' STATUS are not checked, so any row with that key is deleted, whatever its processing
        ' kind.
        Const cstrProcName As String = "T_STATE_MANAGEテーブルのDELETESQL文作成"

        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("DELETE FROM")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("WHERE")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            sbSQL.AppendLine("  AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            sbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSQL.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString())
            sbSQL.AppendLine(") ")

            CreateSQL_DeleteStateManage = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_SHINSEIINFOテーブルからレコードを取得するＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectShinseiInfo_BySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String

        ' Lists the application rows of kind '10' with DELETE_FLG = 0 that carry the given school
        ' serial, ordered by CERTIFICATION_ID. SCHOOL_SERIAL_NUMBER is compared with a quoted
        ' value, matching how CreateSQL_InsertShinseiInfo writes that column.
        Const cstrProcName As String = "T_SHINSEIINFOテーブルレコード取得するSQL文作成"

        Try
            Dim sbSQL As StringBuilder = New StringBuilder()

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_SHINSEIINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '10') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            CreateSQL_SelectShinseiInfo_BySchoolSerialNo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_SHINSEIINFOテーブルにレコードをINSERTするSQL文を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As Integer) As String

        ' Builds one application row from drRow. iSerialNo fills SERIAL_NUMBER, while the form
        ' field g_iSchoolSerialNo fills SCHOOL_SERIAL_NUMBER, the link the selects in this region
        ' use to group applications under one state serial. APPLY_KUBUN '10' and STATUS '2' are
        ' fixed, so the row is found by CreateSQL_SelectShinseiInfo_BySchoolSerialNo for that
        ' serial.
        Const cstrProcName As String = "T_SHINSEIINFOテーブルレコードINSERTSQL文作成"

        Try

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")       ' 文書番号
            sbSQL.AppendLine(" , SERIAL_NUMBER ")          ' 通番
            sbSQL.AppendLine(" , CREATE_DATE ")            ' 作成年月日
            sbSQL.AppendLine(" , CREATE_USER_ID ")         ' 作成者
            sbSQL.AppendLine(" , UPDATE_DATE ")            ' 更新年月日
            sbSQL.AppendLine(" , UPDATE_USER_ID ")         ' 更新者
            sbSQL.AppendLine(" , DELETE_FLG ")             ' 削除フラグ
            sbSQL.AppendLine(" , APPLY_DAY ")              ' 申請年月日
            sbSQL.AppendLine(" , APPLY_KUBUN ")            ' 申請区分
            sbSQL.AppendLine(" , START_YM ")               ' 開始年月
            sbSQL.AppendLine(" , STATUS ")                 ' ステータス
            sbSQL.AppendLine(" , DECIDE_DAY ")             ' 認定年月日
            sbSQL.AppendLine(" , SETVALUE9 ")              ' 追加項目９
            sbSQL.AppendLine(" , SETVALUE10 ")             ' 追加項目１０
            sbSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")   ' 学校毎通番
            sbSQL.AppendLine(" , BIKOU ")                  ' 備考１
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' drRow must contain CERTIFICATION_ID, APPLY_DAY, START_YM, DECIDE_DAY, SETVALUE9,
            ' SETVALUE10 and BIKOU, because the DataRow indexer throws when a named column is
            ' missing.
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ")  ' 文書番号
            sbSQL.AppendLine(" ,  " & CStr(iSerialNo))                                      ' 通番
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                      ' 作成年月日
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                          ' 作成者
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                      ' 更新年月日
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                          ' 更新者
            sbSQL.AppendLine(" ,0 ")                                                        ' 削除フラグ
            ' The date is first turned into text with Format and then handed to
            ' clsCommon.funcCnvDateToDBDate. That result is appended without surrounding quotes,
            ' so it has to form a complete SQL value by itself.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("APPLY_DAY"), "yyyy/MM/dd")))      ' 申請年月日
            sbSQL.AppendLine(" , '10' ")                                                    ' 申請区分
            ' START_YM is formatted with the pattern yyyy/MM, so only year and month reach the
            ' conversion helper, unlike the full-day pattern used for APPLY_DAY and DECIDE_DAY.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("START_YM"), "yyyy/MM")))          ' 開始年月
            sbSQL.AppendLine(" , '2' ")                                                     ' ステータス
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("DECIDE_DAY"), "yyyy/MM/dd")))      ' 認定年月日
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE9").ToString()) & "' ")               ' 追加項目９
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE10").ToString()) & "' ")              ' 追加項目１０
            sbSQL.AppendLine(" , '" & g_iSchoolSerialNo.ToString() & "' ")          ' 学校毎通番
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString()) & "' ")                 ' 備考１
            sbSQL.AppendLine(" ) ")

            CreateSQL_InsertShinseiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_SHINSEIINFOテーブルから該当レコードをDELETEするＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String

        ' Deletes by the pair CERTIFICATION_ID and SERIAL_NUMBER, the two values
        ' CreateSQL_InsertShinseiInfo takes from drRow and iSerialNo. Passing the same pair
        ' removes the row that insert wrote; the school serial is not part of the condition.
        Const cstrProcName As String = "T_SHINSEIINFOテーブルのDELETESQL文作成"

        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sbSQL.AppendLine("     AND (SERIAL_NUMBER = " & CStr(iSerialNo) & ") ")
            sbSQL.AppendLine("  ) ")

            CreateSQL_DeleteShinseiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルからレコードを取得するＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String

        ' Returns this school's current-year individual rows that belong to the given school
        ' serial. The link runs through T_SHINSEIINFO: an individual row matches when its
        ' CERTIFICATION_ID equals the application's and its APPLY_TIMES equals the application's
        ' SERIAL_NUMBER. A row inserted by CreateSQL_InsertKojinKoufuInfo is therefore only found
        ' here if its iApplyTimes equals the iSerialNo used for the application of the same
        ' certificate.
        Const cstrProcName As String = "T_KOJINKOUFUINFOテーブルレコード取得するSQL文作成"

        Try
            Dim sbSQL As StringBuilder = New StringBuilder()

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sbSQL.AppendLine("    INNER JOIN ")
            sbSQL.AppendLine("      T_SHINSEIINFO")
            sbSQL.AppendLine("      ON ")
            sbSQL.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' The school serial filter sits on T_SHINSEIINFO, not on T_KOJINKOUFUINFO, and is
            ' compared as a quoted value like the other queries on that column. The application's
            ' own DELETE_FLG and APPLY_KUBUN are not checked in this query.
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sbSQL.AppendLine("  ) ")

            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            CreateSQL_SelectKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルからレコードを取得するＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectKojinKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        ' Returns individual rows reached in two hops. Each T_KOJINKOUFUINFO row joins the
        ' T_KAKUTEIRECORD row with the same certificate and year, matching its APPLY_TIMES to
        ' SERIAL_NUMBER. That record then joins the T_KOUFUINFO row with the same school, course,
        ' year and APPLY_TIMES. Only rows of this prefecture and school with STATUS '1' and
        ' APPLY_TIMES equal to p_intApplyTimes pass, sorted by certificate.
        Const cstrProcName As String = "T_KOJINKOUFUINFOテーブルレコード取得するSQL文作成"

        Try
            Dim sbSQL As StringBuilder = New StringBuilder()

            sbSQL.AppendLine(" SELECT ")
            sbSQL.AppendLine("     T_KOJINKOUFUINFO.* ")
            sbSQL.AppendLine(" FROM ")
            sbSQL.AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sbSQL.AppendLine(" INNER JOIN ")
            sbSQL.AppendLine("     T_KAKUTEIRECORD")
            sbSQL.AppendLine(" ON ")
            sbSQL.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sbSQL.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
            sbSQL.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSQL.AppendLine(" ")
            sbSQL.AppendLine(" INNER JOIN ")
            sbSQL.AppendLine("     T_KOUFUINFO")
            sbSQL.AppendLine(" ON ")
            sbSQL.AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
            sbSQL.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
            sbSQL.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
            sbSQL.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
            sbSQL.AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")
            sbSQL.AppendLine(" ")
            sbSQL.AppendLine(" WHERE ")
            sbSQL.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            sbSQL.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
            sbSQL.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
            sbSQL.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            sbSQL.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            ' p_intApplyTimes is appended unquoted and is matched, through the T_KOUFUINFO join,
            ' against T_KAKUTEIRECORD.APPLY_TIMES. That is the column
            ' CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes aggregates as
            ' MAX_APPLY_TIMES.
            sbSQL.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)
            sbSQL.AppendLine(" ORDER BY ")
            sbSQL.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            CreateSQL_SelectKojinKoufuInfo_Decide = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルにレコードをINSERTするSQL文を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Builds one individual row from dtRow, tagged with the current year, the given
        ' iApplyTimes and this school's type, code and course. Column names and values are emitted
        ' by two separate passes that must stay in the same order: 14 leading columns, 48 numbered
        ' amount columns, 5 DECIDE_ totals and BIKOU, 68 in all.
        Const cstrProcName As String = "T_KOJINKOUFUINFOテーブルレコードINSERTSQL文作成"

        Try

            Dim icnt As Integer

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")            ' 認定ID
            sbSQL.AppendLine(" , TARGET_YEAR ")                 ' 対象年度
            sbSQL.AppendLine(" , APPLY_TIMES ")                 ' 申請回数
            sbSQL.AppendLine(" , CREATE_DATE ")                 ' 作成日付
            sbSQL.AppendLine(" , CREATE_USER_ID ")              ' 作成者ID
            sbSQL.AppendLine(" , UPDATE_DATE ")                 ' 更新日付
            sbSQL.AppendLine(" , UPDATE_USER_ID ")              ' 更新者ID
            sbSQL.AppendLine(" , DELETE_FLG ")                  ' 削除フラグ
            sbSQL.AppendLine(" , SCHOOL_SYU ")                  ' 学校種
            sbSQL.AppendLine(" , SCHOOL_ID ")                   ' 学校ID
            sbSQL.AppendLine(" , COURSE ")                      ' 課程
            sbSQL.AppendLine(" , APPLY_BUNSYO_NO ")             ' 申請時文書番号
            sbSQL.AppendLine(" , DECIDE_BUNSYO_NO ")            ' 認定時文書番号
            sbSQL.AppendLine(" , APPLY_KINGAKU ")               ' 申請時総額

            ' Each pass adds four columns for one of twelve slots, so icnt = 1 gives BASE_1,
            ' ADDA_1, ADDB_1 and ADDC_1, and icnt = 12 ends with ADDC_12. The value loop below
            ' walks the same order.
            For icnt = 1 To 12
                sbSQL.AppendLine(" , BASE_" & icnt.ToString())
                sbSQL.AppendLine(" , ADDA_" & icnt.ToString())
                sbSQL.AppendLine(" , ADDB_" & icnt.ToString())
                sbSQL.AppendLine(" , ADDC_" & icnt.ToString())
            Next icnt
            sbSQL.AppendLine(" , DECIDE_BASE_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDA_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDB_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDC_SUM ")
            sbSQL.AppendLine(" , DECIDE_SUM ")

            sbSQL.AppendLine(" , BIKOU ")                       ' 備考
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' dtRow must supply CERTIFICATION_ID, APPLY_BUNSYO_NO, DECIDE_BUNSYO_NO,
            ' APPLY_KINGAKU, all forty-eight numbered amount columns, the five DECIDE_ totals and
            ' BIKOU. Text fields are converted with ToString before RpKg.
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")      ' 認定ID
            sbSQL.AppendLine(" , '" & CStr(clsDefine._intShoriNendo) & "' ")            ' 対象年度
            sbSQL.AppendLine(" ,  " & CStr(iApplyTimes))                                ' 申請回数
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                  ' 作成年月日
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                      ' 作成者
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                  ' 更新年月日
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                      ' 更新者
            sbSQL.AppendLine(" , '0' ")                                                 ' 削除フラグ
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                   ' 学校種区分
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                  ' 学校コード
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")                ' 課程
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString()) & "' ")     ' APPLY_BUNSYO_NO
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString()) & "' ")    ' DECIDE_BUNSYO_NO
            ' APPLY_KINGAKU is written as a quoted string. The numbered amounts and totals below
            ' are appended without quotes, so clsCommon.funcCnvToDBData has to return a complete
            ' SQL value for each of them.
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString()) & "' ")         ' APPLY_KINGAKU　申請時総額

            For icnt = 1 To 12
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & icnt.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & icnt.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & icnt.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & icnt.ToString())))
            Next icnt
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))

            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString()) & "' ")                   ' 備考
            sbSQL.AppendLine(" ) ")

            CreateSQL_InsertKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルから該当レコードをDELETEするＳＱＬ文字列を作成します
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        ' Deletes by CERTIFICATION_ID, the current TARGET_YEAR and APPLY_TIMES, the same three
        ' values CreateSQL_InsertKojinKoufuInfo writes from dtRow, clsDefine._intShoriNendo and
        ' iApplyTimes. The school columns are not part of the condition.
        Const cstrProcName As String = "T_KOJINKOUFUINFOテーブルのDELETESQL文作成"

        Try

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & CStr(clsDefine._intShoriNendo) & "') ")
            sbSQL.AppendLine("     AND (APPLY_TIMES = " & CStr(iApplyTimes) & ") ")
            sbSQL.AppendLine("  ) ")

            CreateSQL_DeleteKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region


End Class
