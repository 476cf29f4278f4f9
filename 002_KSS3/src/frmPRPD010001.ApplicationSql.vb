' Builds SQL statement text for saving this form's results: two variants of a T_SHINSEIINFO
' insert, an insert into T_JKSDAITYO_SYUNYU, updates of T_JKSDAITYO_BASE and T_JKSDAITYO_STATE,
' and a row count on T_JKSDAITYO_KASAN. Each function concatenates values into the string and
' returns it without executing it. The values come from a DataRow, from form controls
' (dtpNoticeDay, dtpCertificateDay, txtCBunSyoNoOk, txtCBunSyoNoNg) and from the fields
' g_strSinseibi, g_intSchoolSerialNo and clsDefine._strUserID. Timestamps use SQLite's
' datetime('now','localtime'). The functions share no state, except that CreateSQL_UpdateJksBase
' can write CERTIFICATION_ID_FLG back into the row it is given.
Option Strict Off
Option Explicit On

Imports System.Text
Imports KSS3.clsCalcCommon

Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

#Region "private宣言"
#End Region

#Region "Private"
#Region " SQL文作成用 "

    ''' <summary>
    ''' T_SHINSEIINFO INSERT用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer, ByVal strZanshikyuKikan As String) As String

        ' Produces one INSERT with 19 columns whose values are appended in exactly the same order,
        ' so a new column needs its value at the matching position. APPLY_KUBUN is fixed at '01',
        ' DELETE_FLG at 0 and STATUS at '2'.
        Try
            Dim cmnSqlSB As New StringBuilder

            ' The empty first line makes the returned text begin with a line break.
            cmnSqlSB.AppendLine("")
            cmnSqlSB.AppendLine("INSERT INTO T_SHINSEIINFO ")
            cmnSqlSB.AppendLine("(")
            cmnSqlSB.AppendLine("  CERTIFICATION_ID ")
            cmnSqlSB.AppendLine(" ,SERIAL_NUMBER ")
            cmnSqlSB.AppendLine(" ,DELETE_FLG ")
            cmnSqlSB.AppendLine(" ,APPLY_KUBUN ")
            cmnSqlSB.AppendLine(" ,START_YM ")
            cmnSqlSB.AppendLine(" ,APPLY_DAY ")
            cmnSqlSB.AppendLine(" ,DECIDE_DAY ")
            cmnSqlSB.AppendLine(" ,STATUS ")
            cmnSqlSB.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            cmnSqlSB.AppendLine(" , SETVALUE ")
            cmnSqlSB.AppendLine(" , SETVALUE2 ")
            cmnSqlSB.AppendLine(" , SETVALUE9 ")
            cmnSqlSB.AppendLine(" , SETVALUE10 ")
            cmnSqlSB.AppendLine(" , REASON ")
            cmnSqlSB.AppendLine(" ,BIKOU ")
            cmnSqlSB.AppendLine(" , CREATE_DATE ")
            cmnSqlSB.AppendLine(" , CREATE_USER_ID ")
            cmnSqlSB.AppendLine(" , UPDATE_DATE ")
            cmnSqlSB.AppendLine(" , UPDATE_USER_ID ")
            cmnSqlSB.AppendLine(" ) ")
            cmnSqlSB.AppendLine("VALUES ")
            cmnSqlSB.AppendLine(" ( ")
            cmnSqlSB.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' The serial number goes in unquoted, as a number, unlike the T_JKSDAITYO_SYUNYU
            ' insert, which quotes it.
            cmnSqlSB.AppendLine(" , " & iSerialNo)
            cmnSqlSB.AppendLine(" ,0 ")
            cmnSqlSB.AppendLine(" ,'01' ")
            ' START_YM is read as text, parsed with CDate and passed through funcStMonthFirst. A
            ' value CDate cannot parse raises InvalidCastException, which reaches the caller
            ' through the rethrow below.
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow.Item("START_YM").ToString))))
            ' Both dates are parsed and reformatted to yyyy/MM/dd before funcCnvDateToDBDate, so
            ' that function always receives the same layout whatever the control or field
            ' displays.
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(g_strSinseibi.ToString), "yyyy/MM/dd")))
            ' DECIDE_DAY takes the notice day, and the same notice day is used again for SETVALUE9
            ' three values further on.
            cmnSqlSB.AppendLine(" ," & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            cmnSqlSB.AppendLine(" , '2' ")
            cmnSqlSB.AppendLine(" , " & g_intSchoolSerialNo)
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SETVALUE")) & "' ")
            ' The strZanshikyuKikan argument fills SETVALUE2.
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(strZanshikyuKikan) & "' ")
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' This value fills SETVALUE10. A row SETVALUE of exactly "2" selects the OK document
            ' number. Any other value, including a DBNull (whose ToString is empty), selects the
            ' NG number.
            If dtRow.Item("SETVALUE").ToString.Equals("2") Then
                cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            cmnSqlSB.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")
            ' The create and update timestamps are identical, and both user columns get the same
            ' user ID.
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            cmnSqlSB.AppendLine(" ) ")

            Return cmnSqlSB.ToString()

        Catch ex As Exception
            ' Any failure is rethrown unchanged, so the caller must handle parse or missing-column
            ' errors.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_SHINSEIINFO INSERT用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoSy(ByVal dtRow As DataRow, _
                                                  ByVal iSerialNo As Integer, _
                                                  ByVal pStrCurrentApplyKubun As String, _
                                                  ByVal pStrKasanKbn As String, _
                                                  ByVal strZanshikyuKikan As String) As String

        ' Same table as the previous insert, but APPLY_KUBUN is '04', and both the column list and
        ' the values depend on pStrCurrentApplyKubun. With "01" the statement has 20 columns: 14
        ' fixed, plus SETVALUE, SETVALUE2, SETVALUE5, SETVALUE9, SETVALUE10 and REASON. With
        ' anything else it has 22: SETVALUE is dropped and SETVALUE6 through SETVALUE8 are added.
        ' The column-list conditions and the value-list conditions must change together.
        Try

            Dim cmnSqlSB As New StringBuilder

            cmnSqlSB.AppendLine("")
            cmnSqlSB.AppendLine("INSERT INTO T_SHINSEIINFO ")
            cmnSqlSB.AppendLine("(")
            cmnSqlSB.AppendLine("  CERTIFICATION_ID ")
            cmnSqlSB.AppendLine(" ,SERIAL_NUMBER ")
            cmnSqlSB.AppendLine(" ,DELETE_FLG ")
            cmnSqlSB.AppendLine(" ,APPLY_KUBUN ")
            cmnSqlSB.AppendLine(" ,START_YM ")
            cmnSqlSB.AppendLine(" ,STATUS ")
            cmnSqlSB.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            cmnSqlSB.AppendLine(" ,BIKOU ")
            ' DECIDE_DAY and APPLY_DAY sit later in this column list than in the previous
            ' function, and the value list follows this order.
            cmnSqlSB.AppendLine(" ,DECIDE_DAY ")
            cmnSqlSB.AppendLine(" , CREATE_DATE ")
            cmnSqlSB.AppendLine(" , CREATE_USER_ID ")
            cmnSqlSB.AppendLine(" , UPDATE_DATE ")
            cmnSqlSB.AppendLine(" , UPDATE_USER_ID ")
            cmnSqlSB.AppendLine(" , APPLY_DAY ")
            ' Only an apply kubun of "01" stores the row's SETVALUE; other kubuns leave that
            ' column out of the insert.
            If pStrCurrentApplyKubun = "01" Then
                cmnSqlSB.AppendLine(" , SETVALUE ")
            End If
            cmnSqlSB.AppendLine(" , SETVALUE2 ")
            ' SETVALUE5 always receives the constant '1' in this insert.
            cmnSqlSB.AppendLine(" , SETVALUE5 ")
            If pStrCurrentApplyKubun <> "01" Then
                ' These three columns are filled by the three subqueries in the value list, in
                ' this order.
                cmnSqlSB.AppendLine(" , SETVALUE6 ")
                cmnSqlSB.AppendLine(" , SETVALUE7 ")
                cmnSqlSB.AppendLine(" , SETVALUE8 ")
            End If
            cmnSqlSB.AppendLine(" , SETVALUE9 ")
            cmnSqlSB.AppendLine(" , SETVALUE10 ")
            cmnSqlSB.AppendLine(" , REASON ")
            cmnSqlSB.AppendLine(" ) ")
            cmnSqlSB.AppendLine("VALUES ")
            cmnSqlSB.AppendLine(" ( ")
            cmnSqlSB.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            cmnSqlSB.AppendLine(" , " & iSerialNo)
            cmnSqlSB.AppendLine(" ,0 ")
            cmnSqlSB.AppendLine(" ,'04' ")
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow.Item("START_YM").ToString))))
            cmnSqlSB.AppendLine(" ,'2' ")
            cmnSqlSB.AppendLine(" , " & g_intSchoolSerialNo)
            cmnSqlSB.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")
            ' Kubun "01" records the notice day as DECIDE_DAY; any other kubun records the
            ' certificate day.
            If pStrCurrentApplyKubun = "01" Then
                cmnSqlSB.AppendLine(" ," & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            Else
                cmnSqlSB.AppendLine(" ," & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            End If
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' APPLY_DAY comes from g_strSinseibi and is placed after the user ID to match its
            ' position in the column list.
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(g_strSinseibi.ToString), "yyyy/MM/dd")))
            If pStrCurrentApplyKubun = "01" Then
                cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SETVALUE")) & "' ")
            End If
            ' SETVALUE2 takes strZanshikyuKikan, as in the other insert.
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(strZanshikyuKikan) & "' ")
            cmnSqlSB.AppendLine(" , '1' ")
            If pStrCurrentApplyKubun <> "01" Then
                ' SETVALUE6 copies SETVALUE5 from this certification's existing T_SHINSEIINFO row
                ' whose SERIAL_NUMBER is the highest T_JKSDAITYO_SYUNYU serial for the same target
                ' year and KIKAN_KBN with KASAN_KBN 2 to 5. If no such row exists, the scalar
                ' subquery yields NULL.
                cmnSqlSB.AppendLine(" , (SELECT SETVALUE5 AS SETVALUE5_LAST ")
                cmnSqlSB.AppendLine("   FROM T_SHINSEIINFO  ")
                cmnSqlSB.AppendLine("   WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                cmnSqlSB.AppendLine("   AND SERIAL_NUMBER = ")
                cmnSqlSB.AppendLine("     (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX  ")
                cmnSqlSB.AppendLine("      FROM   T_JKSDAITYO_SYUNYU    ")
                cmnSqlSB.AppendLine("      WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                ' The target year and period class are derived from START_YM through funcDate2year
                ' and funcGetKikanKbn. START_YM is parsed again at each use.
                cmnSqlSB.AppendLine("         AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow.Item("START_YM").ToString)) & "' ")
                cmnSqlSB.AppendLine("         AND KIKAN_KBN = '" & funcGetKikanKbn(dtRow.Item("START_YM")) & "' ")
                cmnSqlSB.AppendLine("         AND (")
                cmnSqlSB.AppendLine("              KASAN_KBN = '2' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '3' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '4' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '5' ")
                cmnSqlSB.AppendLine("         ) ")
                cmnSqlSB.AppendLine("      ) ")
                cmnSqlSB.AppendLine("   ) ")
                ' SETVALUE7 stores that highest serial itself, using the same filter as the inner
                ' query above.
                cmnSqlSB.AppendLine(" , (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX  ")
                cmnSqlSB.AppendLine("      FROM   T_JKSDAITYO_SYUNYU    ")
                cmnSqlSB.AppendLine("      WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                cmnSqlSB.AppendLine("         AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow.Item("START_YM").ToString)) & "' ")
                cmnSqlSB.AppendLine("         AND KIKAN_KBN = '" & funcGetKikanKbn(dtRow.Item("START_YM")) & "' ")
                cmnSqlSB.AppendLine("         AND (")
                cmnSqlSB.AppendLine("              KASAN_KBN = '2' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '3' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '4' ")
                cmnSqlSB.AppendLine("           OR KASAN_KBN = '5' ")
                cmnSqlSB.AppendLine("         ) ")
                cmnSqlSB.AppendLine("   ) ")
                ' SETVALUE8 drops the KIKAN_KBN condition and takes the highest serial across the
                ' whole target year, so when both are non-null it is at least SETVALUE7.
                cmnSqlSB.AppendLine(" , (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX ")
                cmnSqlSB.AppendLine("    FROM   T_JKSDAITYO_SYUNYU   ")
                cmnSqlSB.AppendLine("    WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                cmnSqlSB.AppendLine("       AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow.Item("START_YM").ToString)) & "' ")
                cmnSqlSB.AppendLine("       AND (")
                cmnSqlSB.AppendLine("            KASAN_KBN = '2' ")
                cmnSqlSB.AppendLine("         OR KASAN_KBN = '3' ")
                cmnSqlSB.AppendLine("         OR KASAN_KBN = '4' ")
                cmnSqlSB.AppendLine("         OR KASAN_KBN = '5' ")
                cmnSqlSB.AppendLine("       ) ")
                cmnSqlSB.AppendLine("   )")
            End If
            ' SETVALUE9 is the notice day in both branches.
            cmnSqlSB.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' SETVALUE10 is chosen by the row's SETVALUE for kubun "01", as in the previous
            ' function. Otherwise it is chosen by pStrKasanKbn: for example "3" or "99" gives the
            ' OK document number, while "1" or an empty value gives the NG number.
            If pStrCurrentApplyKubun = "01" Then
                If dtRow.Item("SETVALUE").ToString.Equals("2") Then
                    cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                Else
                    cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                End If
            Else
                If pStrKasanKbn = "2" OrElse _
                   pStrKasanKbn = "3" OrElse _
                   pStrKasanKbn = "4" OrElse _
                   pStrKasanKbn = "5" OrElse _
                   pStrKasanKbn = "99" Then
                    cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                Else
                    cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                End If
            End If
            ' REASON closes the value list, matching the last column name above.
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            cmnSqlSB.AppendLine(" ) ")

            Return cmnSqlSB.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_JKSDAITYO_SYUNYU   INSERT用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_InsertJKsSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String


        ' Builds an 18-column insert whose values are copied from the row columns of the same
        ' names. The row must contain every one of them, or DataRow.Item throws ArgumentException.
        ' DELETE_FLG is fixed at 0.
        Try
            Dim cmnSqlSB As New StringBuilder

            cmnSqlSB.AppendLine("")
            cmnSqlSB.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            cmnSqlSB.AppendLine("(")
            cmnSqlSB.AppendLine("  CERTIFICATION_ID ")
            cmnSqlSB.AppendLine(" ,SERIAL_NUMBER ")
            cmnSqlSB.AppendLine(" ,DELETE_FLG ")
            cmnSqlSB.AppendLine(" ,KIKAN_KBN ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_1_INCOME ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_2_INCOME ")
            cmnSqlSB.AppendLine(" ,KASAN_KBN ")
            cmnSqlSB.AppendLine(" ,TARGET_YEAR ")
            cmnSqlSB.AppendLine(" ,INCOME_KIKAN ")
            cmnSqlSB.AppendLine(" ,CREATE_DATE ")
            cmnSqlSB.AppendLine(" ,CREATE_USER_ID ")
            cmnSqlSB.AppendLine(" ,UPDATE_DATE ")
            cmnSqlSB.AppendLine(" ,UPDATE_USER_ID ")

            cmnSqlSB.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            cmnSqlSB.AppendLine(" ,GUARDIAN_2_INCOME_2 ")

            cmnSqlSB.AppendLine(" ) ")
            cmnSqlSB.AppendLine("VALUES ")

            cmnSqlSB.AppendLine(" ( ")
            cmnSqlSB.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' Here the serial number is passed through RpKg and written as a quoted literal.
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            cmnSqlSB.AppendLine(" , 0 ")

            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("INCOME_KIKAN")) & "' ")
            ' Creation and update fields get the same current local time and user ID.
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            cmnSqlSB.AppendLine(" ,  datetime('now' , 'localtime') ")
            cmnSqlSB.AppendLine(" ,  '" & clsDefine._strUserID & "' ")

            ' The last three values match the three columns appended last in the column list.
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) & "' ")
            cmnSqlSB.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) & "' ")

            cmnSqlSB.AppendLine(" ) ")

            Return cmnSqlSB.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_JKSDAITYO_BASE   UPDATE用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_UpdateJksBase(ByVal dtRow As DataRow, _
                                             ByVal pStrCurrentApplyKubun As String, _
                                             ByVal pStrFutureJukyuExistsFlg As String, _
                                             ByVal pStrKasanKbn As String) As String

        ' Builds an UPDATE of every T_JKSDAITYO_BASE row with the row's CERTIFICATION_ID. It
        ' always sets the update stamp and three plan amounts; each amount goes through
        ' ConvAllowDBData with pStrKasanKbn, a 0 or 1 selector and CERTIFICATE_STATUS, then
        ' through funcCnvToDBData. The base and pay amounts use 0 and the add amount uses 1. The
        ' other assignments are conditional.
        Try
            Dim cmnSqlSB As New StringBuilder

            cmnSqlSB.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            cmnSqlSB.AppendLine("SET ")
            cmnSqlSB.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            cmnSqlSB.AppendLine(" , UPDATE_USER_ID  = '" & clsDefine._strUserID & "'")

            ' 更新時、２）３）の請求が存在しない場合、下記項目については前回加算区分（０）を用いて更新を行う

            ' 計画基本額（０）
            cmnSqlSB.AppendLine(" , PLAN_BASE_AMOUNT = " & funcCnvToDBData(ConvAllowDBData(dtRow.Item("PLAN_BASE_AMOUNT").ToString, pStrKasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))
            ' 計画加算額（１）
            cmnSqlSB.AppendLine(" , PLAN_ADD_AMOUNT  = " & funcCnvToDBData(ConvAllowDBData(dtRow.Item("PLAN_ADD_AMOUNT").ToString, pStrKasanKbn, 1, dtRow.Item("CERTIFICATE_STATUS").ToString)))
            ' 計画減額（０）
            cmnSqlSB.AppendLine(" , PLAN_PAY_AMOUNT  = " & funcCnvToDBData(ConvAllowDBData(dtRow.Item("PLAN_PAY_AMOUNT").ToString, pStrKasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))

            ' The flag is a String compared with the number 0; under Option Strict Off the text is
            ' converted to a number, so "0" matches. When it does not match, status, flag and stop
            ' dates are left untouched.
            If pStrFutureJukyuExistsFlg = 0 Then
                ' 申請ステータス（０）
                cmnSqlSB.AppendLine(" , CERTIFICATE_STATUS  = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS")) & "'")

                ' 証明書発行状況フラグ 0:新規、取消　 1:変更　　更新
                If dtRow.Item("CERTIFICATE_STATUS") = "2" OrElse _
                   dtRow.Item("CERTIFICATE_STATUS") = "11" OrElse _
                   dtRow.Item("CERTIFICATE_STATUS") = "21" OrElse _
                   dtRow.Item("CERTIFICATE_STATUS") = "22" Then
                    ' Status "2", "11", "21" or "22" gives flag 0 and every other status gives 1.
                    ' The value is written into the caller's DataRow itself, and the apply-kubun
                    ' branch below reads it back.
                    dtRow.Item("CERTIFICATION_ID_FLG") = 0
                Else
                    dtRow.Item("CERTIFICATION_ID_FLG") = 1
                End If
                cmnSqlSB.AppendLine(" , CERTIFICATION_ID_FLG = " & dtRow.Item("CERTIFICATION_ID_FLG"))

                ' A DBNull stop date adds no assignment, so the stored date is kept rather than
                ' cleared. The end date follows the same rule.
                If Not IsDBNull(dtRow.Item("SASHITOME_START_DT")) Then
                    cmnSqlSB.AppendLine(" , SASHITOME_START_DT = " & funcCnvDateToDBDate(dtRow.Item("SASHITOME_START_DT")))
                End If

                If Not IsDBNull(dtRow.Item("SASHITOME_END_DT")) Then
                    cmnSqlSB.AppendLine(" , SASHITOME_END_DT = " & funcCnvDateToDBDate(dtRow.Item("SASHITOME_END_DT")))
                End If
            End If

            ' Only kubun "01" touches the certificate columns. If the future flag was not 0, the
            ' flag tested here is whatever the row held before the call, because the assignment
            ' above did not run.
            If pStrCurrentApplyKubun = "01" Then
                If dtRow.Item("CERTIFICATION_ID_FLG") = 0 Then
                    cmnSqlSB.AppendLine(" , CERTIFICATE_DAY = " & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
                    '証文書番号（すでに入力されているが今回申請しない場合は入力しない
                    cmnSqlSB.AppendLine(" , CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                Else
                    ' Flag 1 clears CERTIFICATE_DAY and writes only the NG number; the OK number
                    ' column keeps its stored value, and the opposite holds in the other branch.
                    cmnSqlSB.AppendLine(" , CERTIFICATE_DAY = Null ")
                    cmnSqlSB.AppendLine(" , CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                End If
            End If

            ' The key is CERTIFICATION_ID alone, with no year or serial condition.
            cmnSqlSB.AppendLine("WHERE ")
            cmnSqlSB.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "'")

            Return cmnSqlSB.ToString()


        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' T_JKSDAITYO_STATE   UPDATE用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_UpdateJksState(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String

        ' Builds an UPDATE of one certification and TARGET_YEAR in T_JKSDAITYO_STATE. It copies
        ' the row's JUKYU_STATE_n values for a range of month numbers chosen from pDtStartYm and
        ' the row's TARGET_YEAR.
        Dim strSQL As String
        Dim cmnSqlSB As New StringBuilder

        Try
            cmnSqlSB = New StringBuilder

            cmnSqlSB.AppendLine("")
            cmnSqlSB.AppendLine("UPDATE T_JKSDAITYO_STATE ")
            cmnSqlSB.AppendLine("SET ")
            cmnSqlSB.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            cmnSqlSB.AppendLine(" , UPDATE_USER_ID  = '" & clsDefine._strUserID & "'")


            Dim iTreatTargetMinMh As Integer = 0
            Dim iTreatTargetMaxMh As Integer = 0

            ' Despite its prefix this holds the Integer year that funcDate2year derives from the
            ' start month. It is compared with the row's TARGET_YEAR below.
            Dim strStDateTargetYear As Integer = funcDate2year(pDtStartYm)

            Dim iMh As Integer = 0

            ' Start months 1-3 or 7-12 with a matching year cover the start month through month 3;
            ' start months 4-6 with a matching year cover the start month through month 6. A
            ' TARGET_YEAR one higher covers months 4 to 6, except for start months 4-6, which have
            ' no such case.
            Select Case pDtStartYm.Month
                Case 1, 2, 3

                    ' TARGET_YEAR must be numeric text; otherwise CStr or Integer.Parse throws,
                    ' and the exception propagates.
                    If Integer.Parse(CStr(dtRow.Item("TARGET_YEAR"))) = strStDateTargetYear Then
                        iTreatTargetMinMh = funcMh2MhNo(pDtStartYm.Month)
                        iTreatTargetMaxMh = funcMh2MhNo(3)

                    ElseIf Integer.Parse(CStr(dtRow.Item("TARGET_YEAR"))) = strStDateTargetYear + 1 Then
                        iTreatTargetMinMh = funcMh2MhNo(4)
                        iTreatTargetMaxMh = funcMh2MhNo(6)
                    End If
                Case 4, 5, 6

                    If Integer.Parse(CStr(dtRow.Item("TARGET_YEAR"))) = strStDateTargetYear Then
                        iTreatTargetMinMh = funcMh2MhNo(pDtStartYm.Month)
                        iTreatTargetMaxMh = funcMh2MhNo(6)

                    End If
                Case 7, 8, 9, 10, 11, 12

                    If Integer.Parse(CStr(dtRow.Item("TARGET_YEAR"))) = strStDateTargetYear Then
                        iTreatTargetMinMh = funcMh2MhNo(pDtStartYm.Month)
                        iTreatTargetMaxMh = funcMh2MhNo(3)
                    ElseIf Integer.Parse(CStr(dtRow.Item("TARGET_YEAR"))) = strStDateTargetYear + 1 Then
                        iTreatTargetMinMh = funcMh2MhNo(4)
                        iTreatTargetMaxMh = funcMh2MhNo(6)
                    End If
            End Select

            ' When no case matched, both bounds stay 0 and no state column is set, so the
            ' statement only refreshes the update stamp. If funcMh2MhNo returns a lower bound
            ' above the upper, the loop runs zero times with the same result.
            If Not iTreatTargetMinMh = 0 AndAlso Not iTreatTargetMaxMh = 0 Then
                For iMh = iTreatTargetMinMh To iTreatTargetMaxMh
                    ' Column names are built from the loop number, so the row needs a matching
                    ' JUKYU_STATE_n column for each number. A DBNull value becomes an empty quoted
                    ' string.
                    cmnSqlSB.AppendLine(" , JUKYU_STATE_" & iMh.ToString() & " = '" & clsDBCommon.RpKg(dtRow.Item("JUKYU_STATE_" & iMh.ToString()).ToString()) & "' ")
                Next
            End If

            ' Both the certification and the row's own TARGET_YEAR limit the update.
            cmnSqlSB.AppendLine("WHERE ")
            cmnSqlSB.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "'")
            cmnSqlSB.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "'")
            strSQL = cmnSqlSB.ToString
            Return strSQL

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' T_JKSDAITYO_KASAN   Count用のSQL文を作成する
    ''' </summary>
    Private Function CreateSQL_CountJksKasan(ByVal pStrCertificationId As String, ByVal pStrTargetYear As String) As String

        ' Returns a count query for one certification and target year. Its single result column is
        ' aliased COUNT, and a result of zero means no KASAN rows exist for that year.
        Try
            Dim cmnSqlSB As New StringBuilder

            cmnSqlSB.AppendLine("SELECT COUNT(*) AS COUNT")
            cmnSqlSB.AppendLine("FROM T_JKSDAITYO_KASAN ")
            cmnSqlSB.AppendLine("WHERE ")
            cmnSqlSB.AppendLine("  CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            cmnSqlSB.AppendLine("   AND TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")

            Return cmnSqlSB.ToString()


        Catch ex As Exception
            Throw ex
        End Try

    End Function


#End Region
#End Region
End Class
