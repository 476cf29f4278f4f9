' Builds the text of SQLite statements that write certification data into T_STATE_MANAGE,
' T_SHINSEIINFO, T_JKSDAITYO_SYUNYU and T_JKSDAITYO_BASE, plus one query for the highest
' application serial number per ID. Each builder appends a column list and then a VALUES list
' whose entries must sit in the same positions. Values come from a DataRow, from form controls
' such as dtpNoticeDay and the document-number text boxes, and from shared settings in clsDefine.
' The form-level iSinseiNo ties the rows together: it is the SERIAL_NUMBER of the state row and
' the SCHOOL_SERIAL_NUMBER of each application row. None of the builders executes anything; each
' returns its statement as a string. The base-ledger builder reads the income table held in
' dstData, so that table must already hold the matching rows.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports

Imports System.Text


Partial Public Class frmSCRA040001

    Inherits System.Windows.Forms.Form

#Region "定数"

    '2019/03/01 保留解除テーブル変更（test.mdb T_SHINSEIINFO→ver1.4 T_SHINSEIINFO）---------- START
    '2019/03/01 保留解除テーブル変更（test.mdb T_SHINSEIINFO→ver1.4 T_SHINSEIINFO）---------- END


#End Region

#Region "変数"

#End Region

    ''' <summary>
    ''' 新規ステータス登録SQL(T_STATE_MANAGE)
    ''' </summary>
    ''' <returns>新規登録のSQL</returns>
    Private Function CreateSQL_InsertSt() As String

        ' Builds the T_STATE_MANAGE row for the current school, course and
        ' clsDefine._intShoriNendo; any exception raised while building is rethrown to the caller.
        Try


            Dim sbSql As New System.Text.StringBuilder

            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO T_STATE_MANAGE ")
            sbSql.AppendLine("(")
            sbSql.AppendLine("  TDFK_ID ")
            sbSql.AppendLine(" ,SCHOOL_SYU ")
            sbSql.AppendLine(" ,SCHOOL_ID ")
            sbSql.AppendLine(" ,COURSE ")
            sbSql.AppendLine(" ,TARGET_YEAR ")
            sbSql.AppendLine(" ,SERIAL_NUMBER ")
            sbSql.AppendLine(" ,DELETE_FLG ")
            sbSql.AppendLine(" ,SYORI_KBN ")
            sbSql.AppendLine(" ,MODIFY_TIMES ")
            sbSql.AppendLine(" ,STATUS ")
            sbSql.AppendLine(" ,SHINSA_CSV_FILE_NAME ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            ' Prefecture and school type go through clsDBCommon.RpKg before being wrapped in
            ' single quotes; the other clsDefine values are quoted as they stand.
            sbSql.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            ' The integer clsDefine._intShoriNendo is written through ToString inside quotes, so a
            ' value of 5 becomes the text '5'.
            sbSql.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is the form-level iSinseiNo, written unquoted; the application rows
            ' built below store the same value in SCHOOL_SERIAL_NUMBER, which is what links them
            ' to this state row.
            sbSql.AppendLine(" ," & iSinseiNo.ToString())
            ' New rows start with DELETE_FLG 0, SYORI_KBN '01' and STATUS '3', the same STATUS
            ' value both T_SHINSEIINFO builders write.
            sbSql.AppendLine(" ,0 ")
            sbSql.AppendLine(" ,'01' ")
            ' MODIFY_TIMES comes from the form-level iModifyNo as quoted text, and
            ' SHINSA_CSV_FILE_NAME from strInCsvName through RpKg.
            sbSql.AppendLine(" ,'" & iModifyNo.ToString & "' ")
            sbSql.AppendLine(" ,'3' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(strInCsvName) & "'")
            ' Creation and update stamps both use SQLite's datetime('now','localtime'), so they
            ' take the database clock in local time when the statement runs, not when the string
            ' is built; both user columns take clsDefine._strUserID.
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ) ")

            Return sbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 新規登録SQL(T_SHINSEIINFO)SK
    ''' </summary>
    ''' <param name="dtRow">更新するデータ</param>
    ''' <returns>新規登録のSQL SK</returns>
    Private Function CreateSQL_InsertSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        ' Builds one T_SHINSEIINFO row for a DataRow with APPLY_KUBUN '01'; iSerialNo is written
        ' exactly as the caller passes it, so this method does not pick the number itself.
        Try

            Dim sbSql As New System.Text.StringBuilder

            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO T_SHINSEIINFO ")
            sbSql.AppendLine("(")
            sbSql.AppendLine("  CERTIFICATION_ID ")
            sbSql.AppendLine(" ,SERIAL_NUMBER ")
            sbSql.AppendLine(" ,DELETE_FLG ")
            sbSql.AppendLine(" ,APPLY_KUBUN ")
            sbSql.AppendLine(" ,START_YM ")
            sbSql.AppendLine(" ,DECIDE_DAY ")
            sbSql.AppendLine(" ,STATUS ")
            sbSql.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            sbSql.AppendLine(" , SETVALUE ")
            sbSql.AppendLine(" , REASON ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" , " & iSerialNo)
            sbSql.AppendLine(" ,0 ")
            sbSql.AppendLine(" ,'01' ")
            ' START_YM is built by reading APPLY_DAY as text, converting it with CDate, passing it
            ' through clsCommon.funcStMonthFirst and then funcCnvDateToDBDate; an empty or
            ' unparseable APPLY_DAY makes CDate throw InvalidCastException.
            sbSql.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString()))))
            ' DECIDE_DAY comes from the notice date picker's text, parsed to a Date and
            ' reformatted as yyyy/MM/dd before conversion, so rows built while the picker is
            ' unchanged share one decision day.
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd")))
            sbSql.AppendLine(" ,'3' ")
            ' SCHOOL_SERIAL_NUMBER repeats iSinseiNo, the value used for
            ' T_STATE_MANAGE.SERIAL_NUMBER.
            sbSql.AppendLine(" , " & iSinseiNo)
            ' SETVALUE holds the row's CERTIFICATE_STATUS; REASON follows it, matching the column
            ' list.
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ) ")

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 新規登録SQL(T_SHINSEIINFO)SY
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        ' Same data as the SK builder except APPLY_KUBUN is '04' and an extra SETVALUE5 column is
        ' set to '1'; its column list is in a different order, so each value below sits at its own
        ' column's position, not in the SK order.
        Try

            Dim sbSql As New System.Text.StringBuilder

            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO T_SHINSEIINFO ")
            sbSql.AppendLine("(")
            sbSql.AppendLine("  CERTIFICATION_ID ")
            sbSql.AppendLine(" ,SERIAL_NUMBER ")
            sbSql.AppendLine(" ,DELETE_FLG ")
            sbSql.AppendLine(" ,APPLY_KUBUN ")
            sbSql.AppendLine(" ,START_YM ")
            sbSql.AppendLine(" ,STATUS ")
            sbSql.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            sbSql.AppendLine(" ,DECIDE_DAY ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" , SETVALUE ")
            sbSql.AppendLine(" , SETVALUE5 ")
            sbSql.AppendLine(" , REASON ")
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            ' Values follow this method's column order: after the four audit values come SETVALUE
            ' (CERTIFICATE_STATUS), SETVALUE5 and REASON, so adding a column means adding its
            ' value at the same position in both lists.
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" , " & iSerialNo)
            sbSql.AppendLine(" ,0 ")
            sbSql.AppendLine(" ,'04' ")
            sbSql.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString()))))
            sbSql.AppendLine(" ,'3' ")
            sbSql.AppendLine(" , " & iSinseiNo)
            ' DECIDE_DAY sits after SCHOOL_SERIAL_NUMBER here to match its place in this column
            ' list.
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd")))
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            sbSql.AppendLine(" , '1' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            sbSql.AppendLine(" ) ")

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 新規登録SQL(T_JKSDAITYO_SYUNYU)
    ''' </summary>
    Private Function CreateSQL_InsertSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String

        ' Copies one income row into T_JKSDAITYO_SYUNYU; apart from DELETE_FLG 0 and the audit
        ' stamps, every value is taken from dtRow or iSerialNo, passed through RpKg and quoted as
        ' text.
        Try

            Dim sbSql As New System.Text.StringBuilder
            sbSql.AppendLine("")
            sbSql.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            sbSql.AppendLine("(")
            sbSql.AppendLine("  CERTIFICATION_ID ")
            sbSql.AppendLine(" ,SERIAL_NUMBER ")
            sbSql.AppendLine(" ,DELETE_FLG ")
            sbSql.AppendLine(" ,KIKAN_KBN ")
            sbSql.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            sbSql.AppendLine(" ,GUARDIAN_1_INCOME ")
            sbSql.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            sbSql.AppendLine(" ,GUARDIAN_2_INCOME ")
            sbSql.AppendLine(" ,KASAN_KBN ")
            sbSql.AppendLine(" ,TARGET_YEAR ")
            sbSql.AppendLine(" ,INCOME_KIKAN ")
            sbSql.AppendLine(" ,CREATE_DATE ")
            sbSql.AppendLine(" ,CREATE_USER_ID ")
            sbSql.AppendLine(" ,UPDATE_DATE ")
            sbSql.AppendLine(" ,UPDATE_USER_ID ")
            sbSql.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            sbSql.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            sbSql.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' Unlike the other builders, iSerialNo is passed through RpKg and quoted here, so 3 is
            ' written as '3'.
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            sbSql.AppendLine(" , 0 ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' SHINSEI_SHINAI_FLG and the two _2 income columns come after the audit values,
            ' matching their place at the end of the column list.
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")
            sbSql.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")
            sbSql.AppendLine(" ) ")

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 新規登録SQL(T_JKSDAITYO_BASE)
    ''' </summary>
    ''' <param name="dtRow">新規で更新するデータ</param>
    Private Function CreateSQL_InsertDaityouBase(ByVal dtRow As DataRow) As String

        ' Builds the T_JKSDAITYO_BASE row; both the column list and the value list branch on
        ' CERTIFICATE_STATUS, and the two branches must agree so the column count matches the
        ' value count.
        Try
            ' Looks up the income rows for the same CERTIFICATION_ID in dstData, doubling single
            ' quotes so an ID such as A'1 is matched as 'A''1'; if none is found, arrRowClmS(0)
            ' throws IndexOutOfRangeException, so the income table must already hold this ID.
            Dim arrRowClmS As DataRow() = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & Replace(dtRow("CERTIFICATION_ID").ToString(), "'", "''") & "'")
            Dim sCourseLevel As String      'コースレベルを取得する


            ' KASAN_KBN of the first matching income row becomes sCourseLevel, which is handed to
            ' ConvAllowDBData for all three plan amounts.
            sCourseLevel = arrRowClmS(0)("KASAN_KBN").ToString()


            Dim sbSql As New System.Text.StringBuilder
            sbSql.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            sbSql.AppendLine("(")
            sbSql.AppendLine(" CERTIFICATION_ID ")
            sbSql.AppendLine(" ,NAME ")
            sbSql.AppendLine(" ,NAME_KANA ")
            sbSql.AppendLine(" ,BIRTHDAY ")
            sbSql.AppendLine(" ,ADDRESS ")
            sbSql.AppendLine(" ,COURSE ")
            sbSql.AppendLine(" ,APPLY_DAY ")
            sbSql.AppendLine(" ,CREDIT_UNIT_FEES ")
            sbSql.AppendLine(" ,CREDIT_REDUCE_FEES ")
            sbSql.AppendLine(" ,CREDIT_REGISTER_KIKAN ")
            sbSql.AppendLine(" ,CREDIT_REGISTER_UNITS ")
            sbSql.AppendLine(" ,FEES ")
            sbSql.AppendLine(" ,REDUCE_AMOUNT ")
            sbSql.AppendLine(" ,PLAN_PAY_AMOUNT ")
            sbSql.AppendLine(" ,ZANKIKAN ")
            sbSql.AppendLine(" ,BIKOU ")
            sbSql.AppendLine(" ,SCHOOL_SYU ")
            sbSql.AppendLine(" ,SCHOOL_ID ")
            sbSql.AppendLine(" ,DELETE_FLG ")
            sbSql.AppendLine(" ,CREDIT_FLAG ")
            sbSql.AppendLine(" ,REGISTER_ID ")
            sbSql.AppendLine(" ,CERTIFICATE_STATUS ")
            sbSql.AppendLine(" ,REASON ")
            sbSql.AppendLine(" , CREATE_DATE ")
            sbSql.AppendLine(" , CREATE_USER_ID ")
            sbSql.AppendLine(" , UPDATE_DATE ")
            sbSql.AppendLine(" , UPDATE_USER_ID ")
            sbSql.AppendLine(" , PLAN_BASE_AMOUNT ")
            sbSql.AppendLine(" , PLAN_ADD_AMOUNT ")
            sbSql.AppendLine(" , START_DT ")
            sbSql.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            sbSql.AppendLine(" , YEAR_UNITS_KIKANEND ")
            sbSql.AppendLine(" , RUISEKI_UNITS ")
            sbSql.AppendLine(" , ALL_UNITS ")
            sbSql.AppendLine(" , CERTIFICATION_ID_FLG ")
            sbSql.AppendLine(" ,CERTIFICATE_DAY ")
            ' With Option Strict Off the field is compared late-bound against "2"; a status of "2"
            ' puts the document number in CBUNSYO_NO_OK, any other status uses CBUNSYO_NO_NG, and
            ' the same test near the end picks the matching values.
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                sbSql.AppendLine(" ,CBUNSYO_NO_OK ")
            Else
                sbSql.AppendLine(" ,CBUNSYO_NO_NG ")
            End If
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")


            ' BIRTHDAY and APPLY_DAY go to funcCnvDateToDBDate as text and are appended without
            ' quotes added here, so whatever that function returns is placed in the statement as
            ' is.
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString()))
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")

            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString()))

            ' Numeric fees, periods, units and amounts go through clsCommon.funcCnvToDBData and
            ' are likewise appended without quotes added here.
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_UNIT_FEES")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REDUCE_FEES")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_KIKAN")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("FEES")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")))
            ' PLAN_PAY_AMOUNT and PLAN_BASE_AMOUNT pass 0 as the third ConvAllowDBData argument
            ' while PLAN_ADD_AMOUNT passes 1; all three also receive sCourseLevel and the row's
            ' CERTIFICATE_STATUS.
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString, sCourseLevel, 0, dtRow("CERTIFICATE_STATUS").ToString)))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")))
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            ' SCHOOL_SYU and SCHOOL_ID come from clsDefine rather than dtRow, DELETE_FLG is 0 and
            ' CREDIT_FLAG is always 1.
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine(" ,0 ")
            sbSql.AppendLine(" ,1 ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID").ToString) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString, sCourseLevel, 0, dtRow("CERTIFICATE_STATUS").ToString)))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString, sCourseLevel, 1, dtRow("CERTIFICATE_STATUS").ToString)))
            ' START_DT gets the same CDate plus funcStMonthFirst treatment as START_YM in the
            ' application builders, so an unparseable value throws here too.
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("START_DT").ToString))))
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString()))
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString()))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")))
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ALL_UNITS")))
            ' Status "2" writes CERTIFICATION_ID_FLG 0 and the text of txtCBunSyoNoOk; any other
            ' status writes 1 and txtCBunSyoNoNg. CERTIFICATE_DAY takes the notice date in both
            ' branches.
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                sbSql.AppendLine(" ," & 0)
                sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd")))
                sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                sbSql.AppendLine(" ," & 1)
                sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd")))
                sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If

            sbSql.AppendLine(" ) ")

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 新規追加時の相手先の最新申請Noを取得するSQL
    ''' </summary>
    ''' <param name="dCertificationID">相手先の申請NO</param>
    ''' <remarks>申請NOは配列データとSQLデータで共通</remarks>
    Private Function CreateSQL_ShinseiInfoMaxGet(ByVal dCertificationID As String) As String

        ' Returns a query for the highest SERIAL_NUMBER stored for one CERTIFICATION_ID; trace log
        ' lines mark entry and, through Finally, exit even when an exception is rethrown.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_CorrectMaxGet：開始", Nothing)

            Dim sbSql As New System.Text.StringBuilder

            ' ifnull turns the NULL that max returns over zero matching rows into 0, so an ID with
            ' no rows in T_SHINSEIINFO yields SERIAL_MAX 0.
            sbSql.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sbSql.AppendLine("FROM   T_SHINSEIINFO  ")
            ' Single quotes in the ID are doubled so it stays one string literal, e.g. AB'C is
            ' sent as 'AB''C'.
            sbSql.AppendLine("WHERE  CERTIFICATION_ID = '" + Replace(dCertificationID, "'", "''") + "' ")

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001][資格認定通知確認(単位制)]CreateSQL_CorrectMaxGet：終了", Nothing)
        End Try


    End Function

End Class
