' Builds SQL statement text for ledger records, one statement per call, from the columns of a
' single DataRow. It builds one UPDATE for the base ledger row and INSERTs for the monthly state,
' monthly amount, stop-flag and prior-amount tables. Values are concatenated straight into the
' text. Text values are wrapped in single quotes after escaping, either by doubling embedded
' quotes with Replace or through clsDBCommon.RpKg. Other values are passed through
' clsCommon.funcCnvToDBData unquoted. The user ID, school type and school code come from the
' shared clsDefine fields, and timestamps come from the SQLite-style datetime('now','localtime')
' function. The functions only return the text; running it is left to the caller.
Option Explicit On

Imports System.Text

Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

#Region "メンバー定数宣言"
#End Region

#Region "メンバー変数宣言"
#End Region

#Region "メソッド"
    '[概要]共済台帳基本データ（tbl:T_JKSDAITYO_BASE）用更新SQL文作成
    '[説明]SQL文を作成する
    Private Function CreateSQL_UpdateJksDaityo_Base( _
    ByVal p_drRow As DataRow) As String

        Dim strSQL As String
        Dim sbSQL As System.Text.StringBuilder
        ' The status and ID are captured as strings up front because they are passed on to
        ' getKasanKubun and ConvAllowDBData, not only written into the SQL.
        Dim strCertificateStatus As String = ""
        Dim strCertificationID As String = ""
        Dim strKasanKubun As String = ""

        Try

            ' ToString on a DBNull column gives an empty string here, so a missing ID is passed to
            ' getKasanKubun as "" rather than failing.
            strCertificationID = p_drRow("CERTIFICATION_ID").ToString
            strCertificateStatus = p_drRow("CERTIFICATE_STATUS").ToString
            '加算対象区分を取得
            strKasanKubun = getKasanKubun(strCertificationID)

            sbSQL = New System.Text.StringBuilder

            '共済台帳基本データ（T_JKSDAITYO_BASE）

            sbSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            sbSQL.AppendLine(" SET ")

            ' The SET list starts without a leading comma, so every later optional column can
            ' safely begin with " , " whether or not the conditional blocks run.
            sbSQL.AppendLine("   CERTIFICATE_STATUS        = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATE_STATUS")) & "'")

            ' DATE2 goes through the date converter in string form and is appended without quotes,
            ' so the converter's output stands as the whole SQL literal.
            sbSQL.AppendLine(" , DATE2                     =  " & clsCommon.funcCnvDateToDBDate(p_drRow("DATE2").ToString()))
            sbSQL.AppendLine(" , FEES                      =  " & clsCommon.funcCnvToDBData(p_drRow("FEES")))
            sbSQL.AppendLine(" , REDUCE_AMOUNT             =  " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT")))

            '需要額
            If Not strKasanKubun = "" Then
                ' The three plan amounts are written only when getKasanKubun returns a non-empty
                ' value; otherwise these columns keep their stored values. ConvAllowDBData gets 0
                ' for the base and pay amounts and 1 for the add amount, together with the
                ' certificate status, before the usual DB conversion.
                sbSQL.AppendLine(" , PLAN_BASE_AMOUNT      =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_BASE_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus)))      '需要額
                sbSQL.AppendLine(" , PLAN_ADD_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_ADD_AMOUNT").ToString, strKasanKubun, 1, strCertificateStatus)))      '加算額（調整額）
                sbSQL.AppendLine(" , PLAN_PAY_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_PAY_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus)))      '支払額
            End If

            ' 単位制対象の学校の場合ON
            If g_strCreditFlag = "1" Then
                ' The three credit columns are written only when g_strCreditFlag is exactly "1";
                ' any other value, including empty, leaves them untouched.
                sbSQL.AppendLine(" , RUISEKI_UNITS         =  " & clsCommon.funcCnvToDBData(p_drRow("RUISEKI_UNITS")))            ' 累積単位数
                sbSQL.AppendLine(" , CREDIT_REGISTER_KIKAN =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_KIKAN")))    ' 単位登録期間
                sbSQL.AppendLine(" , CREDIT_REGISTER_UNITS =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS")))    ' 登録時単位数
            End If

            ' The update time comes from the database engine's local clock rather than the
            ' client's.
            sbSQL.AppendLine(" , UPDATE_DATE               = datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , UPDATE_USER_ID            = '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            ' The row is matched by certificate ID plus the current school type and school code,
            ' so the same ID under another school is not updated. For example, an ID of AB'1 is
            ' written as 'AB''1'.
            sbSQL.AppendLine(" WHERE CERTIFICATION_ID      = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" AND SCHOOL_SYU              = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine(" AND SCHOOL_ID               = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")

            strSQL = sbSQL.ToString()

            CreateSQL_UpdateJksDaityo_Base = strSQL

        Catch ex As Exception
            ' Any failure, such as a column missing from the row, propagates to the caller; no SQL
            ' text is returned in that case.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT for the twelve monthly state columns. The column loop and the value loop
    ''' must keep the same 1 to 12 order, or values land in the wrong months.
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_State( _
    ByVal p_drRow As DataRow) As String

        Dim strSQL As String
        Dim sbSQL As System.Text.StringBuilder

        Try

            '共済台帳月状態データ
            sbSQL = New System.Text.StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")

            ' This produces JUKYU_STATE_1 through JUKYU_STATE_12 after the seven fixed columns,
            ' giving 19 columns in total.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , JUKYU_STATE_" & i.ToString())
            Next

            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' The key values are quoted text with embedded quotes doubled, matching the order of
            ' the first two columns.
            sbSQL.AppendLine("   '" & Replace(p_drRow("CERTIFICATION_ID").ToString(), "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(p_drRow("TARGET_YEAR").ToString(), "'", "''") & "' ")
            ' Both the create and update audit pairs get the same local time and the same user on
            ' a new row.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            ' DELETE_FLG is always 0 for a newly inserted row.
            sbSQL.AppendLine(" , 0 ")

            ' Each state is inserted as quoted text, so an empty or DBNull state is stored as an
            ' empty string, not NULL.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , '" & Replace(p_drRow("JUKYU_STATE_" & i.ToString()).ToString(), "'", "''") & "' ")
            Next

            sbSQL.AppendLine(" ) ")

            strSQL = sbSQL.ToString()

            CreateSQL_InsertJksDaityo_State = strSQL

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT for monthly amounts: 7 fixed columns, 12 months of 5 amounts (60 columns)
    ''' and 5 totals, 72 columns in all.
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_Detail( _
    ByVal p_drRow As DataRow) As String

        Dim strSQL As String
        Dim sbSQL As System.Text.StringBuilder

        Try
            '共済台帳月払込金額データ

            sbSQL = New System.Text.StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")

            ' Each month adds fees, reduce, pay, add and total in that order; the value loop below
            ' repeats exactly this order.
            For cnt As Integer = 1 To 12
                sbSQL.AppendLine(" , FEES_AMOUNT_" & cnt.ToString())
                sbSQL.AppendLine(" , REDUCE_AMOUNT_" & cnt.ToString())
                sbSQL.AppendLine(" , PAY_AMOUNT_" & cnt.ToString())
                sbSQL.AppendLine(" , ADD_AMOUNT_" & cnt.ToString())
                sbSQL.AppendLine(" , TOTAL_AMOUNT_" & cnt.ToString())
            Next

            sbSQL.AppendLine(" , FEES_TOTAL ")
            sbSQL.AppendLine(" , REDUCE_TOTAL ")
            sbSQL.AppendLine(" , PAY_TOTAL ")
            sbSQL.AppendLine(" , ADD_TOTAL ")
            sbSQL.AppendLine(" , ALL_TOTAL ")

            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & Replace(p_drRow("CERTIFICATION_ID").ToString(), "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(p_drRow("TARGET_YEAR").ToString(), "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,0 ")

            For cnt As Integer = 1 To 12
                ' Amounts are appended unquoted after conversion, so each converted value must
                ' already be a valid SQL numeric literal or NULL form.
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & cnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & cnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & cnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_" & cnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_" & cnt.ToString())))
            Next

            ' The totals are copied from the row as given; they are not recomputed from the
            ' monthly amounts here.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))

            sbSQL.AppendLine(" ) ")

            strSQL = sbSQL.ToString()

            CreateSQL_InsertJksDaityo_Detail = strSQL

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT for the twelve monthly stop flags, using the same fixed leading columns as
    ''' the state and detail inserts.
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_Teishi( _
    ByVal p_drRow As DataRow) As String

        Dim strSQL As String
        Dim sbSQL As System.Text.StringBuilder

        Try

            sbSQL = New System.Text.StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_TEISHI ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")

            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , TEISHI_FLG_" & i.ToString())
            Next

            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & Replace(p_drRow("CERTIFICATION_ID").ToString(), "'", "''") & "' ")
            sbSQL.AppendLine(" , '" & Replace(p_drRow("TARGET_YEAR").ToString(), "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,0 ")

            For i As Integer = 1 To 12
                ' The flag is read as text, so a DBNull column becomes an empty string before the
                ' check below.
                Dim strTEISHI_FLG As String = p_drRow("TEISHI_FLG_" & i.ToString()).ToString
                ' A flag of "0" is turned into an empty string, so "0", empty and DBNull all reach
                ' funcCnvToDBData as the same value. Any other text, such as "1", is passed on
                ' unchanged.
                If strTEISHI_FLG = "0" Then
                    strTEISHI_FLG = ""
                End If
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(strTEISHI_FLG))
            Next

            sbSQL.AppendLine(" ) ")

            strSQL = sbSQL.ToString()

            CreateSQL_InsertJksDaityo_Teishi = strSQL

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Builds the INSERT for the prior-amount record. It carries only the month 1 amounts plus the
    ''' five totals, adds SERIAL_NUMBER, and places the audit columns last instead of after
    ''' DELETE_FLG.
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfo_BefKingaku( _
    ByVal p_drRow As DataRow) As String

        Dim strSQL As String
        Dim sbSQL As System.Text.StringBuilder
        Try

            sbSQL = New System.Text.StringBuilder

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")        '組合員証番号
            sbSQL.AppendLine(" , SERIAL_NUMBER ")           '通し番号
            sbSQL.AppendLine(" , TARGET_YEAR ")             '加入年月
            sbSQL.AppendLine(" , DELETE_FLG ")

            sbSQL.AppendLine(" , FEES_AMOUNT_1 ")
            sbSQL.AppendLine(" , REDUCE_AMOUNT_1 ")
            sbSQL.AppendLine(" , PAY_AMOUNT_1 ")
            sbSQL.AppendLine(" , ADD_AMOUNT_1 ")
            sbSQL.AppendLine(" , TOTAL_AMOUNT_1 ")
            sbSQL.AppendLine(" , FEES_TOTAL ")              '共済掛金累計
            sbSQL.AppendLine(" , REDUCE_TOTAL ")            '減額累計
            sbSQL.AppendLine(" , PAY_TOTAL ")               '納付額累計
            sbSQL.AppendLine(" , ADD_TOTAL ")               '加算額累計
            sbSQL.AppendLine(" , ALL_TOTAL ")               '総合計額

            sbSQL.AppendLine(" , CREATE_DATE ")           '作成日　
            sbSQL.AppendLine(" , CREATE_USER_ID ")        '作成者　
            sbSQL.AppendLine(" , UPDATE_DATE ")           '更新日　
            sbSQL.AppendLine(" , UPDATE_USER_ID ")        '更新者　
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' Here RpKg receives the string form of the ID, whereas the base update passes the raw
            ' column value.
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            ' SERIAL_NUMBER is written as an unquoted integer using the invariant culture. CLng
            ' throws on DBNull or non-numeric text and rounds fractions to the nearest even
            ' number, for example 2.5 to 2.
            sbSQL.AppendLine(" , " & CLng(p_drRow("SERIAL_NUMBER")).ToString(System.Globalization.CultureInfo.InvariantCulture))
            sbSQL.AppendLine(" ,'" & Replace(p_drRow("TARGET_YEAR").ToString(), "'", "''") & "' ")
            ' DELETE_FLG is set to 0, matching its fourth place in the column list.
            sbSQL.AppendLine(" ,0 ")

            ' The five month 1 values follow the same fees, reduce, pay, add, total order as their
            ' columns.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_1")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_1")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_1")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_1")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_1")))

            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))

            ' The audit values come last to match the column list, where CREATE_DATE through
            ' UPDATE_USER_ID follow ALL_TOTAL.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ) ")

            strSQL = sbSQL.ToString()

            CreateSQL_InsertSinseiInfo_BefKingaku = strSQL

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region


End Class
