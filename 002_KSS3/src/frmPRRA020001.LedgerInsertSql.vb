' Builds SQL INSERT statements as strings for one certification's ledger records: the
' T_JKSDAITYO_BASE row, the twelve-month T_JKSDAITYO_STATE, T_JKSDAITYO_KASAN and
' T_JKSDAITYO_DETAIL rows, and a T_GROUP_INFO row. Each method takes a DataRow, copies its fields
' into a VALUES list whose order must match the column list, and returns the text without running
' it. Text values pass through clsDBCommon.RpKg and are quoted here, while numbers
' (funcCnvToDBData) and dates (funcCnvDateToDBDate) are appended unquoted. Audit columns use
' SQLite's datetime('now','localtime') and clsDefine._strUserID, and DELETE_FLG is written as 0.
' The base insert also reads the form's dstData table T_JKSDAITYO_SYUNYU and its certificate-day
' and document-number controls, so those must be filled before it is called.
Imports GrapeCity

Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form
#Region " 定数 "


#End Region

#Region " 変数 "

#End Region

#Region " 関数 "

    ''' <summary>
    ''' Builds the T_JKSDAITYO_BASE insert for one ledger row; CERTIFICATE_STATUS decides the last
    ''' three columns, and KASAN_KBN is taken from the matching T_JKSDAITYO_SYUNYU row to feed the
    ''' planned-amount conversions.
    ''' </summary>
    Private Function CreateSQL_InsertDaityouBase(ByVal dtRow As DataRow) As String
        Try

            ' Single quotes in the ID are doubled so the DataTable.Select filter stays a valid
            ' string literal; an ID of O'K becomes 'O''K' inside the filter.
            Dim drwSelect() As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString().Replace("'", "''") & "'")
            ' Only the first match is used; if no T_JKSDAITYO_SYUNYU row has this CERTIFICATION_ID
            ' the array is empty, indexing it throws, and the Catch below passes that exception to
            ' the caller.
            Dim strkasankbn As String = drwSelect(0).Item("KASAN_KBN").ToString
            Dim SQL As New System.Text.StringBuilder

            SQL.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            SQL.AppendLine("(")
            SQL.AppendLine(" CERTIFICATION_ID ")
            SQL.AppendLine(" ,NAME ")
            SQL.AppendLine(" ,NAME_KANA ")
            SQL.AppendLine(" ,BIRTHDAY ")
            SQL.AppendLine(" ,ADDRESS ")
            SQL.AppendLine(" ,COURSE ")
            SQL.AppendLine(" ,APPLY_DAY ")
            SQL.AppendLine(" ,CREDIT_UNIT_FEES ")
            SQL.AppendLine(" ,CREDIT_REDUCE_FEES ")
            SQL.AppendLine(" ,CREDIT_REGISTER_KIKAN ")
            SQL.AppendLine(" ,CREDIT_REGISTER_UNITS ")
            SQL.AppendLine(" ,FEES ")
            SQL.AppendLine(" ,REDUCE_AMOUNT ")
            SQL.AppendLine(" ,PLAN_PAY_AMOUNT ")
            SQL.AppendLine(" ,ZANKIKAN ")
            SQL.AppendLine(" ,BIKOU ")
            SQL.AppendLine(" ,SCHOOL_SYU ")
            SQL.AppendLine(" ,SCHOOL_ID ")
            SQL.AppendLine(" ,DELETE_FLG ")
            SQL.AppendLine(" ,CREDIT_FLAG ")
            SQL.AppendLine(" ,REGISTER_ID ")
            SQL.AppendLine(" ,CERTIFICATE_STATUS ")
            SQL.AppendLine(" ,REASON ")
            SQL.AppendLine(" , CREATE_DATE ")
            SQL.AppendLine(" , CREATE_USER_ID ")
            SQL.AppendLine(" , UPDATE_DATE ")
            SQL.AppendLine(" , UPDATE_USER_ID ")
            SQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            SQL.AppendLine(" , PLAN_ADD_AMOUNT ")
            SQL.AppendLine(" , START_DT ")
            SQL.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            SQL.AppendLine(" , YEAR_UNITS_KIKANEND ")
            SQL.AppendLine(" , RUISEKI_UNITS ")
            SQL.AppendLine(" , ALL_UNITS ")
            SQL.AppendLine(" , CERTIFICATION_ID_FLG ")

            ' The column list ends at 37 names, and the VALUES list below supplies 37 values in
            ' exactly this order, because the insert matches them by position only.
            SQL.AppendLine(" ,CERTIFICATE_DAY ")

            ' The same status test is repeated in the VALUES section and both must stay identical,
            ' otherwise the OK document number could land in the NG column or the reverse.
            If (dtRow("CERTIFICATE_STATUS") = "2") Then
                SQL.AppendLine(" ,CBUNSYO_NO_OK ")
            Else
                SQL.AppendLine(" ,CBUNSYO_NO_NG ")
            End If
            SQL.AppendLine(" ) ")
            SQL.AppendLine("VALUES ")
            SQL.AppendLine(" ( ")
            ' Text fields are wrapped in single quotes here after RpKg, whereas the results of
            ' funcCnvToDBData and funcCnvDateToDBDate are appended bare, so those helpers must
            ' return a complete SQL literal on their own.
            SQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")
            SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString) & "")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")
            SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_UNIT_FEES")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REDUCE_FEES")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_KIKAN")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("FEES")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")) & "")
            ' PLAN_PAY_AMOUNT is not copied directly; the stored value is ConvAllowDBData's result
            ' given the row value, the KASAN_KBN read above, 0 and the status.
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString, strkasankbn, 0, dtRow("CERTIFICATE_STATUS").ToString)) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")) & "")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            ' School type and code come from clsDefine's shared fields rather than the row, so
            ' they reflect whatever clsDefine holds when this runs.
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            ' DELETE_FLG 0 and CREDIT_FLAG 1 are fixed literals for every base row built here.
            SQL.AppendLine(" ,0 ")
            SQL.AppendLine(" ,1 ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID")) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            ' Create and update stamps both use the local time where the statement runs, and both
            ' user columns get clsDefine._strUserID, so a new row has matching create and update
            ' values.
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString, strkasankbn, 0, dtRow("CERTIFICATE_STATUS").ToString)) & "")
            ' PLAN_ADD_AMOUNT goes through the same conversion as the pay and base amounts, but
            ' with 1 as the third argument instead of 0.
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString, strkasankbn, 1, dtRow("CERTIFICATE_STATUS").ToString)) & "")
            ' START_DT alone is parsed with CDate and passed through funcStMonthFirst before
            ' conversion; an empty or non-date START_DT makes CDate throw, so the row must carry a
            ' parseable value.
            SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow("START_DT").ToString)))) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")) & "")
            SQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ALL_UNITS")) & "")

            ' Status "2" writes CERTIFICATION_ID_FLG 0, the picker's date as yyyy/MM/dd and the OK
            ' document number; any other status writes 1, NULL and the NG number. Example: status
            ' "1" appends ",1", ", NULL" and the NG text box content.
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                SQL.AppendLine(" ," & CStr(0) & "")
                ' The picker's text is parsed with CDate, so a blank or unparseable entry throws
                ' here, but only when the status is "2".
                SQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")) & "")
                SQL.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                SQL.AppendLine(" ," & CStr(1) & "")
                SQL.AppendLine(" , NULL")
                SQL.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            SQL.AppendLine(" ) ")
            Return SQL.ToString
        Catch ex As Exception
            ' Any failure while building the text is rethrown to the caller, so no partial
            ' statement is ever returned.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_STATE insert: one row per certification and TARGET_YEAR holding
    ''' twelve JUKYU_STATE values, all written as quoted text.
    ''' </summary>
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String
        Try
            Dim SQL As New System.Text.StringBuilder
            SQL.AppendLine("")
            SQL.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            SQL.AppendLine("(")
            SQL.AppendLine("   CERTIFICATION_ID ")
            SQL.AppendLine(" , TARGET_YEAR ")
            SQL.AppendLine(" , CREATE_DATE ")
            SQL.AppendLine(" , CREATE_USER_ID ")
            SQL.AppendLine(" , UPDATE_DATE ")
            SQL.AppendLine(" , UPDATE_USER_ID ")
            SQL.AppendLine(" , DELETE_FLG ")
            ' This loop and the one in VALUES both run 1 To 12 and must stay in step, since
            ' JUKYU_STATE_n is paired with the nth value only by position.
            For cnt As Integer = 1 To 12
                SQL.AppendLine(" , JUKYU_STATE_" & cnt.ToString())
            Next
            SQL.AppendLine(" ) ")
            SQL.AppendLine("VALUES ")
            SQL.AppendLine(" ( ")
            SQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" , 0 ")
            For cnt As Integer = 1 To 12
                ' dtRow must contain JUKYU_STATE_1 through JUKYU_STATE_12 or the DataRow indexer
                ' throws; ToString turns a DBNull value into an empty string before RpKg.
                SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("JUKYU_STATE_" & cnt.ToString()).ToString()) & "' ")
            Next
            SQL.AppendLine(" ) ")

            Return SQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_KASAN insert in the same shape as the state insert, with twelve
    ''' KASAN_KBN values written as quoted text.
    ''' </summary>
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String
        Try
            Dim SQL As New System.Text.StringBuilder
            SQL.AppendLine("")
            SQL.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            SQL.AppendLine("(")
            SQL.AppendLine("   CERTIFICATION_ID ")
            SQL.AppendLine(" , TARGET_YEAR ")
            SQL.AppendLine(" , CREATE_DATE ")
            SQL.AppendLine(" , CREATE_USER_ID ")
            SQL.AppendLine(" , UPDATE_DATE ")
            SQL.AppendLine(" , UPDATE_USER_ID ")
            SQL.AppendLine(" , DELETE_FLG ")
            For cnt As Integer = 1 To 12
                SQL.AppendLine(" , KASAN_KBN_" & cnt.ToString())
            Next
            SQL.AppendLine(" ) ")
            SQL.AppendLine("VALUES ")
            SQL.AppendLine(" ( ")
            SQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,0 ")
            ' Values are read from KASAN_KBN_1 to KASAN_KBN_12 in the same order as the column
            ' loop above, so the two loops must change together.
            For cnt As Integer = 1 To 12
                SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & cnt.ToString()).ToString()) & "' ")
            Next
            SQL.AppendLine(" ) ")

            Return SQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_DETAIL insert: five amounts per month for twelve months plus five
    ''' totals, all converted by funcCnvToDBData and left unquoted.
    ''' </summary>
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String
        Try
            Dim SQL As New System.Text.StringBuilder
            Dim cnt As Integer
            SQL.AppendLine("")
            SQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            SQL.AppendLine("(")
            SQL.AppendLine("   CERTIFICATION_ID ")
            SQL.AppendLine(" , TARGET_YEAR ")
            SQL.AppendLine(" , CREATE_DATE ")
            SQL.AppendLine(" , CREATE_USER_ID ")
            SQL.AppendLine(" , UPDATE_DATE ")
            SQL.AppendLine(" , UPDATE_USER_ID ")
            SQL.AppendLine(" , DELETE_FLG ")
            ' Each month adds five columns, so after the seven fixed columns month n starts at
            ' column 7 + 5(n-1) + 1; month 3 starts with FEES_AMOUNT_3 as column 18, and the
            ' totals begin at column 68 of 72.
            For cnt = 1 To 12
                SQL.AppendLine(" , FEES_AMOUNT_" & cnt.ToString())
                SQL.AppendLine(" , REDUCE_AMOUNT_" & cnt.ToString())
                SQL.AppendLine(" , PAY_AMOUNT_" & cnt.ToString())
                SQL.AppendLine(" , ADD_AMOUNT_" & cnt.ToString())
                SQL.AppendLine(" , TOTAL_AMOUNT_" & cnt.ToString())
            Next
            SQL.AppendLine(" , FEES_TOTAL ")
            SQL.AppendLine(" , REDUCE_TOTAL ")
            SQL.AppendLine(" , PAY_TOTAL ")
            SQL.AppendLine(" , ADD_TOTAL ")
            SQL.AppendLine(" , ALL_TOTAL ")
            SQL.AppendLine(" ) ")
            SQL.AppendLine("VALUES ")
            SQL.AppendLine(" ( ")
            SQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,0 ")
            ' The value loop emits the same five fields per month in the same order, so value 18
            ' is FEES_AMOUNT_3; reordering one loop alone would shift every later amount into the
            ' wrong column.
            For cnt = 1 To 12
                SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & cnt.ToString())) & "")
                SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & cnt.ToString())) & "")
                SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & cnt.ToString())) & "")
                SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_AMOUNT_" & cnt.ToString())) & "")
                SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & cnt.ToString())) & "")
            Next
            ' Totals are copied from the row as given and are not recomputed from the monthly
            ' amounts here.
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_TOTAL")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_TOTAL")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")) & "")
            SQL.AppendLine(" ) ")

            Return SQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the T_GROUP_INFO insert for one group of a certification; GROUP_ID goes through
    ''' funcCnvToDBData unquoted, while GROUP_NAME and BIKOU are quoted text.
    ''' </summary>
    Private Function CreateSQL_IncGroupInfo(ByVal dtRow As DataRow) As String
        Try
            Dim SQL As New System.Text.StringBuilder
            SQL.AppendLine("")
            SQL.AppendLine("INSERT INTO T_GROUP_INFO ")
            SQL.AppendLine("(")
            SQL.AppendLine("   CERTIFICATION_ID ")
            SQL.AppendLine(" , GROUP_ID ")
            SQL.AppendLine(" , CREATE_DATE ")
            SQL.AppendLine(" , CREATE_USER_ID ")
            SQL.AppendLine(" , UPDATE_DATE ")
            SQL.AppendLine(" , UPDATE_USER_ID ")
            SQL.AppendLine(" , DELETE_FLG ")
            SQL.AppendLine(" , GROUP_NAME ")
            SQL.AppendLine(" , UNITS ")
            SQL.AppendLine(" , START_YM ")
            SQL.AppendLine(" , REGISTER_KIKAN ")
            SQL.AppendLine(" , CREDIT_REGISTER_UNITS ")
            SQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            SQL.AppendLine(" , FEES ")
            SQL.AppendLine(" , REDUCE_MONTH ")
            SQL.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            SQL.AppendLine(" , YEAR_UNITS_KIKANEND ")
            SQL.AppendLine(" , RUISEKI_UNITS ")
            SQL.AppendLine(" , BIKOU ")
            SQL.AppendLine(" ) ")
            SQL.AppendLine("VALUES ")
            SQL.AppendLine(" ( ")
            SQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("GROUP_ID")) & "")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            SQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            SQL.AppendLine(" ,0 ")
            SQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("GROUP_NAME")) & "' ")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("UNITS")) & "")
            ' START_YM and the year-unit period dates go straight through funcCnvDateToDBDate,
            ' without the funcStMonthFirst step the base insert applies to START_DT.
            SQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("START_YM").ToString()))
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REGISTER_KIKAN")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PLAN_BASE_AMOUNT")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_MONTH")) & "")
            SQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString()))
            SQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString()))
            SQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")) & "")
            ' BIKOU is the 19th value, matching the 19 columns listed above.
            SQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            SQL.AppendLine(" ) ")

            Return SQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region


End Class
