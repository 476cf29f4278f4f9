' Builds SQL statement text for the form's data saves by concatenating values into fixed SQL
' templates, and returns the text without running it. One function produces an INSERT of a yearly
' row into the table named by T_JKSDAITYO_UNITS from a DataRow. The other two produce UPDATEs for
' the M_SCL_SETTISYA and M_SCHOOL masters from a late-bound data object. Text values are passed
' through clsDBCommon.RpKg and wrapped in quotes, while numeric values go through
' clsCommon.funcCnvToDBData and are inserted unquoted. The functions share no state, so they can
' be called in any order.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel


Imports System.Text

Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

#Region "★20140618 追加 存在していないが処理の中で使用している文字列のため残す "

#End Region

#Region "********** SQL文関連 **********"


#Region "[T_JKSDAITYO_UNITS] ▽ Insert SQL文作成 ・ 単位制 ▽"
    '******************************************************************************
    '機能：[T_JKSDAITYO_UNITS] ▽ Insert SQL文作成 ・ 単位制 ▽
    '引数：dtRow　登録するデータ行
    '戻値：SQL文
    '******************************************************************************
    Private Function CreateSQL_IncJyuTanni(ByVal dtRow As DataRow) As String

        ' Builds the column list first, then a VALUES list that must follow exactly the same
        ' order: 8 fixed columns, 36 monthly columns and BIKOU, for 45 in all. Any DataRow column
        ' that is missing makes Item throw, and the exception is rethrown to the caller.
        Try

            Dim iLoop As Integer                   ' ループカウンタ
            Dim sb As New StringBuilder

            sb.AppendLine("")
            sb.AppendLine("INSERT INTO " & T_JKSDAITYO_UNITS & " ")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , GROUP_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")

            ' Each month contributes three columns in the order fee, reduction, payment. For
            ' example, month 1 fills positions 9 to 11 and month 3 fills positions 15 to 17, so
            ' the loop below must keep the same order.
            For iLoop = 1 To 12
                sb.AppendLine(" , FEES_AMOUNT_" & iLoop.ToString())
                sb.AppendLine(" , REDUCE_AMOUNT_" & iLoop.ToString())
                sb.AppendLine(" , PAY_AMOUNT_" & iLoop.ToString())
            Next

            sb.AppendLine(" , BIKOU ")

            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' CERTIFICATION_ID and TARGET_YEAR are quoted as text, but GROUP_ID is passed unquoted
            ' as whatever funcCnvToDBData returns.
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("GROUP_ID")))
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")
            ' SQLite evaluates datetime('now','localtime') on the server side, so the create and
            ' update stamps take the local time at execution rather than a value from the row.
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            ' A new row always starts with DELETE_FLG set to 0.
            sb.AppendLine(" ,0 ")

            ' Reads FEES_AMOUNT_n, REDUCE_AMOUNT_n and PAY_AMOUNT_n for n = 1 to 12 in the same
            ' triple order as the column loop above, so each value lands in its matching column.
            For iLoop = 1 To 12

                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_" & iLoop.ToString())))
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_" & iLoop.ToString())))
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_" & iLoop.ToString())))
            Next

            ' Only BIKOU is converted with ToString before RpKg, so a DBNull value is turned into
            ' text here instead of being passed on as an object.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("BIKOU").ToString) & "' ")
            sb.AppendLine(" ) ")

            Return sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "[M_SCL_SETTISYA] ▽ Update SQL文作成 ・ 設置者マスタ情報 ▽"
    '******************************************************************************
    '機能：[M_SCL_SETTISYA] ▽ Update SQL文作成 ・ 設置者マスタ情報 ▽
    '引数：objData　設置者情報
    '戻値：SQL文
    '******************************************************************************
    Private Function CreateSQL_SclSettisyaUpdate(ByRef objData As Object) As String

        ' objData is read through late binding, because Option Strict is not on. If a member name
        ' is absent, the failure only appears at run time as an exception. ByRef has no effect
        ' here, because the object is never reassigned.
        Dim strSql As New System.Text.StringBuilder()

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_SclSettisyaUpdate：開始", Nothing)

            strSql.AppendLine(" UPDATE  M_SCL_SETTISYA ")
            strSql.AppendLine(" SET     SETTISYA_NAME   = '" & clsDBCommon.RpKg(objData.strSettisyaName) & "'")
            strSql.AppendLine("  ,      DAIHYO_YAKU     = '" & clsDBCommon.RpKg(objData.strSettisyaDaihyoYaku) & "'")
            strSql.AppendLine("  ,      DAIHYO_NAME     = '" & clsDBCommon.RpKg(objData.strSettisyaDaihyoName) & "'")
            strSql.AppendLine("  ,      POST_NUMBER     = '" & clsDBCommon.RpKg(objData.strSettisyaPostNumber) & "'")
            strSql.AppendLine("  ,      ADDRESS1        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress1) & "'")
            strSql.AppendLine("  ,      ADDRESS2        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress2) & "'")
            strSql.AppendLine("  ,      ADDRESS3        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress3) & "'")
            ' The row is matched on three keys: TDFK_ID, SETTISYA_KBN and SETTISYA_ID. If nothing
            ' matches, the UPDATE simply changes no rows.
            strSql.AppendLine(" WHERE   TDFK_ID         = '" & clsDBCommon.RpKg(objData.strSettisyaTdkfId) & "'")
            strSql.AppendLine(" AND     SETTISYA_KBN    = '" & clsDBCommon.RpKg(objData.strSettisyaKbn) & "'")
            strSql.AppendLine(" AND     SETTISYA_ID     = '" & clsDBCommon.RpKg(objData.strSettisyaId) & "'")

            Return strSql.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            ' The end trace is in Finally, so it is written both after a normal return and when an
            ' exception is rethrown.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_SclSettisyaUpdate：終了", Nothing)
        End Try

    End Function
#End Region

#Region "[M_SCHOOL] ▽ Update SQL文作成 ▽"
    '******************************************************************************
    '機能：[M_SCHOOL] ▽ Update SQL文作成 ▽
    '引数：objData　学校情報
    '戻値：SQL文
    '******************************************************************************
    Private Function CreateSQL_SchoolUpdate(ByRef objData As Object) As String

        ' Like the settlor update, this reads its values from a late-bound object, and every
        ' member it touches must exist on that object at run time.
        Dim strSql As New System.Text.StringBuilder()

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_SchoolUpdate：開始", Nothing)

            strSql.AppendLine("UPDATE M_SCHOOL ")
            strSql.AppendLine("SET     SCHOOL_NAME  = '" & clsDBCommon.RpKg(objData.strSchoolName) & "'")
            strSql.AppendLine(" ,      SETTISYA_KBN = '" & clsDBCommon.RpKg(objData.strSchoolSettisyaKbn) & "'")
            strSql.AppendLine(" ,      SETTISYA_ID  = '" & clsDBCommon.RpKg(objData.strSchoolSettisyaId) & "'")
            strSql.AppendLine(" ,      YAKUSYOKU    = '" & clsDBCommon.RpKg(objData.strSchoolDaihyoYaku) & "'")
            strSql.AppendLine(" ,      DAIHYOSYA    = '" & clsDBCommon.RpKg(objData.strSchoolDaihyoName) & "'")
            strSql.AppendLine(" ,      ADDRESS1     = '" & clsDBCommon.RpKg(objData.strSchoolAddress1) & "'")
            strSql.AppendLine(" ,      ADDRESS2     = '" & clsDBCommon.RpKg(objData.strSchoolAddress2) & "'")
            strSql.AppendLine(" ,      ADDRESS3     = '" & clsDBCommon.RpKg(objData.strSchoolAddress3) & "'")
            ' The monthly fee and unit fee are placed unquoted through funcCnvToDBData, unlike the
            ' text columns around them.
            strSql.AppendLine(" ,      MONTH_FEES   = " & clsCommon.funcCnvToDBData(objData.strSchoolMonthFees))
            strSql.AppendLine(" ,      UNIT_FEES    = " & clsCommon.funcCnvToDBData(objData.strSchoolUnitFees))
            strSql.AppendLine(" ,      SCHOOL_INJI  = '" & clsDBCommon.RpKg(objData.strSchoolInji) & "'")
            ' The match uses four keys, including COURSE, so the same school can have a separate
            ' row for each course.
            strSql.AppendLine(" WHERE  TDFK_ID      = '" & clsDBCommon.RpKg(objData.strSchoolTdkfId) & "'")
            strSql.AppendLine(" AND    SCHOOL_SYU   = '" & clsDBCommon.RpKg(objData.strSchoolSyu) & "'")
            strSql.AppendLine(" AND    SCHOOL_ID    = '" & clsDBCommon.RpKg(objData.strSchoolId) & "'")
            strSql.AppendLine(" AND    COURSE       = '" & clsDBCommon.RpKg(objData.strSchoolCourse) & "'")

            Return strSql.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_SchoolUpdate：終了", Nothing)
        End Try

    End Function
#End Region

#End Region

End Class
