Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 提携先越境学生の申請情報登録のSQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_InsertSinseiInfo(ByVal p_drRow As DataRow) As String

        Try

            ' Builds one INSERT for T_SHINSEIINFO from the row plus several form values, and only
            ' returns the text; nothing runs against the database here. The column list has 20
            ' names and the VALUES list must keep the same 20 entries in the same order, so adding
            ' or moving a column means editing both lists together.
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SETVALUE ")
            strSQL.AppendLine(" , SETVALUE2 ")
            strSQL.AppendLine(" , SETVALUE3 ")
            strSQL.AppendLine(" , SETVALUE4 ")
            strSQL.AppendLine(" , SETVALUE5 ")
            strSQL.AppendLine(" , SETVALUE9 ")
            strSQL.AppendLine(" , SETVALUE10 ")
            strSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            ' Text columns wrap the RpKg result in single quotes. SERIAL_NUMBER and the date
            ' conversions are written unquoted, so a new value must follow the pattern that
            ' matches its column's SQL type.
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            strSQL.AppendLine(" ,  " & p_drRow("SERIAL_NUMBER"))
            ' Every record built here starts with DELETE_FLG 0, whatever the source row holds.
            strSQL.AppendLine(" ,   0 ")  '削除フラグ
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(p_drRow("APPLY_DAY").ToString)) '申請日
            ' APPLY_KUBUN and STATUS are fixed literals, not read from p_drRow, so every row
            ' inserted by this method gets '06' and '2'.
            strSQL.AppendLine(" , '" & "06" & "' ") '申請区分
            ' START_YM is parsed with CDate before funcStMonthFirst and funcCnvDateToDBDate are
            ' applied. An empty or unparseable value throws here and is passed on by the Catch
            ' below.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(p_drRow("START_YM").ToString)))) '開始年月
            strSQL.AppendLine(" , '2' ")  '修了生ステータス
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE").ToString) & "' ") '設定値
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE2").ToString) & "' ") '設定値2
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE3").ToString) & "' ") '設定値3
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE4").ToString) & "' ") '設定値4
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("SETVALUE5").ToString) & "' ") '設定値5
            '大臣承認時の通知内容
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd"))) '通知日
            ' By position, the notice date on the line above fills SETVALUE9, this document number
            ' from txtCBunSyoNoOk fills SETVALUE10, and g_intStateSerialNo fills
            ' SCHOOL_SERIAL_NUMBER. These three come from the form, not the row. The notice date
            ' picker must therefore hold text that CDate accepts, and the controls and field must
            ' be set before the call.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ") '文書番号
            strSQL.AppendLine(" ,  " & g_intStateSerialNo) '状況通番
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ") '備考
            ' SQLite's datetime('now','localtime') gives the current local time. The creation and
            ' update stamps both get it, together with the logged-in user from
            ' clsDefine._strUserID.
            strSQL.AppendLine(" , datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" , datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ) ")

            ' Only returns the SQL text; the caller runs it.
            Return strSQL.ToString

        Catch ex As Exception
            ' Any error goes back to the caller and no SQL is produced. Examples are a column
            ' missing from p_drRow (DataRow raises ArgumentException) or a failed date conversion.
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' 授業料等の納入状況管理（大臣）テーブル 基本情報更新SQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_UpdateJksDaityo_Base(ByVal p_drRow As DataRow) As String

        Try

            ' Builds an UPDATE of the T_JKSDAITYO_BASE records that match the row's certification
            ' ID and the current school.
            Dim strSQL As New System.Text.StringBuilder
            Dim strCertificationID As String = ""
            Dim strCertificateStatus As String = ""
            Dim strKasanKubun As String = ""

            strCertificationID = p_drRow("CERTIFICATION_ID").ToString
            ' The row's CERTIFICATE_STATUS is read only to feed ConvAllowDBData below; the column
            ' itself is overwritten with '81'.
            strCertificateStatus = p_drRow("CERTIFICATE_STATUS").ToString

            '加算区分を取得
            strKasanKubun = getKasanKubun(strCertificationID)

            strSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            strSQL.AppendLine(" SET ")

            ' The update always sets the status to '81', regardless of the row.
            strSQL.AppendLine("   CERTIFICATE_STATUS        = '81'")

            strSQL.AppendLine(" , DATE1                     =  " & clsCommon.funcCnvDateToDBDate(p_drRow("DATE1").ToString)) '認定年月日（大臣）
            ' FEES and REDUCE_AMOUNT hand the raw field object to funcCnvToDBData, unlike DATE1,
            ' which goes through ToString first.
            strSQL.AppendLine(" , FEES                      =  " & clsCommon.funcCnvToDBData(p_drRow("FEES")))
            strSQL.AppendLine(" , REDUCE_AMOUNT             =  " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT"))) '大臣承認時　減額

            ' When getKasanKubun returns an empty string, the three PLAN_ columns are left out of
            ' the SET list and keep their stored values. Only a non-empty code causes them to be
            ' rewritten.
            If strKasanKubun <> "" Then
                'DBにAllowの値を入れる。取得額については、返還状況のコードをもとに変換
                strSQL.AppendLine(" , PLAN_BASE_AMOUNT      =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_BASE_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus)))
                ' All three plan amounts go through ConvAllowDBData with the same code and status.
                ' The third argument is 1 only for the additional amount and 0 for the base and
                ' payment amounts.
                strSQL.AppendLine(" , PLAN_ADD_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_ADD_AMOUNT").ToString, strKasanKubun, 1, strCertificateStatus)))
                strSQL.AppendLine(" , PLAN_PAY_AMOUNT       =  " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(p_drRow("PLAN_PAY_AMOUNT").ToString, strKasanKubun, 0, strCertificateStatus))) '在学計画-給付額
            End If

            '単位取得かどうか
            If g_strCreditFlag = "1" Then
                ' These three credit columns are written only when the form-level g_strCreditFlag
                ' is exactly "1". With any other value, including empty, they are left untouched.
                strSQL.AppendLine(" , RUISEKI_UNITS         =  " & clsCommon.funcCnvToDBData(p_drRow("RUISEKI_UNITS")))
                strSQL.AppendLine(" , CREDIT_REGISTER_KIKAN =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_KIKAN"))) '単位取得状況確認書提出期限
                strSQL.AppendLine(" , CREDIT_REGISTER_UNITS =  " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS"))) '修得単位数（計）※単位取得状況確認書記載の数字
            End If

            ' UPDATE_DATE and UPDATE_USER_ID are refreshed on every call; the CREATE_ columns are
            ' not touched.
            strSQL.AppendLine(" , UPDATE_DATE               = datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , UPDATE_USER_ID            = '" & clsDefine._strUserID & "' ")

            ' The WHERE clause matches certification ID, school kind and school code together. If
            ' nothing matches, the UPDATE changes zero rows without raising an error.
            strSQL.AppendLine(" WHERE CERTIFICATION_ID      = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strSQL.AppendLine(" AND SCHOOL_SYU              = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine(" AND SCHOOL_ID               = '" & clsDefine._strSchoolCode & "' ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' 授業料等の納入状況管理（大臣）テーブル 状況テーブルSQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_InsertJksDaityo_State(ByVal p_drRow As DataRow) As String

        Try

            ' Builds the INSERT for T_JKSDAITYO_STATE: seven fixed columns, then JUKYU_STATE_1 to
            ' JUKYU_STATE_12, 19 in all.
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")

            ' This loop and the one in VALUES both run 1 to 12 in the same order, so JUKYU_STATE_n
            ' always lines up with its value. Changing one range without the other breaks the
            ' column count.
            For index = 1 To 12

                strSQL.AppendLine(" , JUKYU_STATE_" & index.ToString)

            Next

            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' TARGET_YEAR is written as quoted text in this insert and in the ones that follow.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" , 0 ")

            For index = 1 To 12

                ' The row must have all twelve JUKYU_STATE_ columns. Each value is converted with
                ' ToString, passed through RpKg and quoted as text.
                strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("JUKYU_STATE_" & index.ToString).ToString) & "' ")

            Next

            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' 授業料等の納入状況管理（大臣）テーブル 金額テーブルSQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_InsertJksDaityo_Detail(ByVal p_drRow As DataRow) As String

        Try

            ' Builds the INSERT for T_JKSDAITYO_DETAIL with 72 columns: 7 fixed, 5 per month for
            ' 12 months (60) and 5 totals.
            Dim strSQL As New System.Text.StringBuilder
            Dim index As Integer

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")

            ' Columns are interleaved by month, e.g. FEES_AMOUNT_1, REDUCE_AMOUNT_1, PAY_AMOUNT_1,
            ' ADD_AMOUNT_1, TOTAL_AMOUNT_1, then FEES_AMOUNT_2. The VALUES loop below walks the
            ' same order.
            For index = 1 To 12

                strSQL.AppendLine(" , FEES_AMOUNT_" & index.ToString)
                strSQL.AppendLine(" , REDUCE_AMOUNT_" & index.ToString)
                strSQL.AppendLine(" , PAY_AMOUNT_" & index.ToString)
                strSQL.AppendLine(" , ADD_AMOUNT_" & index.ToString)
                strSQL.AppendLine(" , TOTAL_AMOUNT_" & index.ToString)

            Next

            ' The five totals are copied from the row as given. This method does not add up the
            ' monthly columns, so it never checks that totals and months agree.
            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")

            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,0 ")

            For index = 1 To 12

                ' Amounts are unquoted and pass through funcCnvToDBData, the same helper used for
                ' the base table's amounts.
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & index.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & index.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & index.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_" & index.ToString)))
                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_" & index.ToString)))

            Next

            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))

            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 授業料等の納入状況管理（大臣）テーブル 停止状況フラグSQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_InsertJksDaityo_Teishi(ByVal p_drRow As DataRow) As String

        Try

            ' Builds the INSERT for T_JKSDAITYO_TEISHI: seven fixed columns plus TEISHI_FLG_1 to
            ' TEISHI_FLG_12, with values in the same order.
            Dim strSQL As New System.Text.StringBuilder
            Dim index As Integer

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_JKSDAITYO_TEISHI ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")

            For index = 1 To 12

                strSQL.AppendLine(" , TEISHI_FLG_" & index.ToString)

            Next

            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            strSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,0 ")

            For index = 1 To 12

                ' The flag is read as text so it can be compared with "0".
                Dim strTeishi As String = p_drRow("TEISHI_FLG_" & index.ToString).ToString

                ' A flag of "0" is turned into an empty string before conversion, so
                ' funcCnvToDBData receives "" for it; any other value, e.g. "1", passes through
                ' unchanged. A month holding "0" and a month holding an empty field are therefore
                ' written the same way.
                If strTeishi = "0" Then
                    strTeishi = ""
                End If

                strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(strTeishi))

            Next

            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' 認定申請情報/金額 更新SQL
    ''' </summary>
    ''' <param name="p_drRow">申請データのデータロー</param>
    Private Function CreateSQL_InsertSinseiInfo_BefKingaku(ByVal p_drRow As DataRow) As String

        Try

            ' Builds the INSERT for T_SHINSEIINFO_BEF_KINGAKU with 18 columns. Unlike the detail
            ' table, it keeps SERIAL_NUMBER and carries only the month-1 amounts plus the five
            ' totals.
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , FEES_AMOUNT_1 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_1 ")
            strSQL.AppendLine(" , PAY_AMOUNT_1 ")
            strSQL.AppendLine(" , ADD_AMOUNT_1 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_1 ")
            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")

            strSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' SERIAL_NUMBER is concatenated without quotes or conversion, the same way as in the
            ' T_SHINSEIINFO insert.
            strSQL.AppendLine(" , " & p_drRow("SERIAL_NUMBER"))
            strSQL.AppendLine(" ,'" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strSQL.AppendLine(" ,0 ")
            ' Only the _1 columns are read; any month 2 to 12 values in the row are ignored here.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))
            ' In this table the audit stamps come last, whereas the three daityo inserts put them
            ' right after TARGET_YEAR. Keep them at the end of both lists here.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            ' Errors are rethrown to the caller, as in the other builders.
            Throw ex

        End Try

    End Function

End Class
