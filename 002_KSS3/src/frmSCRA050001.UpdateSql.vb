Imports System.Text

Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

#Region "画面系共通処理"

#Region "インサートSQL設定"
    ''' <summary>
    ''' Builds SQL statement text for this form's save processing, and none of it touches the
    ''' database. It covers inserting and physically deleting income rows, updating the base row,
    ''' inserting and counting allowance rows, and rewriting a range of monthly columns in the
    ''' state, allowance, detail and units tables. Every builder concatenates values from a DataRow
    ''' or from its parameters into literal SQL. Each insert and update stamps its date columns with
    ''' SQLite's datetime('now','localtime') and its user columns with the shared
    ''' clsDefine._strUserID. The four monthly updaters pick their column range the same way, from
    ''' pDtStartYm and the row's TARGET_YEAR, so they stay consistent only while that block is
    ''' identical in all four. Any failure, such as a missing column or an unparsable year, is
    ''' rethrown to the caller.
    ''' </summary>
    Private Function CreateSQL_InsertSyunyu(ByVal dtRow As DataRow,
                                            ByVal iSerialNo As Integer) As String

        Dim pStringBuilder As New System.Text.StringBuilder
        Try

            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            pStringBuilder.AppendLine("(")
            pStringBuilder.AppendLine("  CERTIFICATION_ID ")
            pStringBuilder.AppendLine(" ,SERIAL_NUMBER ")
            pStringBuilder.AppendLine(" ,DELETE_FLG ")
            pStringBuilder.AppendLine(" ,KIKAN_KBN ")
            pStringBuilder.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            pStringBuilder.AppendLine(" ,GUARDIAN_1_INCOME ")
            pStringBuilder.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            pStringBuilder.AppendLine(" ,GUARDIAN_2_INCOME ")
            pStringBuilder.AppendLine(" ,KASAN_KBN ")
            pStringBuilder.AppendLine(" ,TARGET_YEAR ")
            pStringBuilder.AppendLine(" ,INCOME_KIKAN ")
            pStringBuilder.AppendLine(" ,CREATE_DATE ")
            pStringBuilder.AppendLine(" ,CREATE_USER_ID ")
            pStringBuilder.AppendLine(" ,UPDATE_DATE ")
            pStringBuilder.AppendLine(" ,UPDATE_USER_ID ")
            pStringBuilder.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            pStringBuilder.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            pStringBuilder.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            pStringBuilder.AppendLine(" ) ")
            pStringBuilder.AppendLine("VALUES ")
            pStringBuilder.AppendLine(" ( ")
            ' Every value, including the numeric serial number, is wrapped by clsDBCommon.RpKg and
            ' embedded as a quoted literal, so the column definitions decide how the text is
            ' stored.
            pStringBuilder.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' The serial number comes from the caller, not from dtRow, so the caller decides which
            ' number the new row gets.
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            ' New income rows are always written with DELETE_FLG 0.
            pStringBuilder.AppendLine(" , 0 ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")
            ' The create and update stamps use the same SQLite expression and the same user id, so
            ' a freshly inserted row has matching create and update values.
            pStringBuilder.AppendLine(" ,  datetime('now' , 'localtime') ")
            pStringBuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pStringBuilder.AppendLine(" ,  datetime('now' , 'localtime') ")
            pStringBuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")
            pStringBuilder.AppendLine(" ) ")

            CreateSQL_InsertSyunyu = pStringBuilder.ToString

        Catch ex As Exception
            ' Exceptions, such as an ArgumentException when dtRow lacks one of the named columns,
            ' are passed to the caller unchanged in type.
            Throw ex
        End Try

    End Function
#End Region

#Region "JKS収入テーブルの物理削除用SQL設定"
    ''' <summary>
    ''' Physically deletes the income row identified by the pair of certification id and serial
    ''' number, the same key pair that CreateSQL_InsertSyunyu writes.
    ''' </summary>
    Private Function CreateSQL_DeleteJksSyunyu(ByVal strCretificationID As String, _
                                               ByVal intSerialNo As Integer) As String

        Dim pStringBuilder As New System.Text.StringBuilder
        Try

            pStringBuilder.AppendLine("DELETE ")
            pStringBuilder.AppendLine("FROM   T_JKSDAITYO_SYUNYU ")
            pStringBuilder.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCretificationID) & "' ")
            ' Unlike the insert, the serial number is appended unquoted; being an Integer, it
            ' always renders as plain digits.
            pStringBuilder.AppendLine("AND    SERIAL_NUMBER = " & intSerialNo & " ")

            CreateSQL_DeleteJksSyunyu = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "アップデートSQL設定"
    ''' <summary>
    ''' Builds one UPDATE of the base table for the row's certification id. It always resets the
    ''' audit columns and the three plan amounts, and it adds the suspension dates only when
    ''' pBFutureJksSyunyuExist is False.
    ''' </summary>
    Private Function CreateSQL_UpdateJksBase(ByVal dtRow As DataRow,
                                             ByVal pBFutureJksSyunyuExist As Boolean,
                                             ByVal pStrNewCertificateStatus As String,
                                             ByVal pBJukyuSinsei As Boolean,
                                             ByVal pStrKasanKbn As String) As String
        Dim pStringBuilder As New System.Text.StringBuilder
        Try

            pStringBuilder.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            pStringBuilder.AppendLine("SET ")

            pStringBuilder.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            ' Each plan amount goes through clsCommon.ConvAllowDBData with the row's text,
            ' pStrKasanKbn, a numeric selector and the new certificate status, and then through
            ' funcCnvToDBData to form the SQL literal; base and pay pass selector 0 while add
            ' passes 1.
            pStringBuilder.AppendLine(" , PLAN_BASE_AMOUNT = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString(), pStrKasanKbn, 0, pStrNewCertificateStatus)))
            pStringBuilder.AppendLine(" , PLAN_ADD_AMOUNT  = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString(), pStrKasanKbn, 1, pStrNewCertificateStatus)))

            '処遇改善支給額(PLAN_PAY_AMOUNT) には 2:区分外減算報酬 の計算結果を含みません。
            pStringBuilder.AppendLine(" , PLAN_PAY_AMOUNT  = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString(), pStrKasanKbn, 0, pStrNewCertificateStatus)))

            '将来分の収入額が存在するさしとめ期間は更新処理を行わない
            If Not pBFutureJksSyunyuExist _
                Then

                ' Each suspension date is appended only when the row holds a value, so a DBNull
                ' leaves the stored date as it was instead of clearing it.
                If dtRow("SASHITOME_START_DT") IsNot DBNull.Value Then _
                    pStringBuilder.AppendLine(" , SASHITOME_START_DT = " & clsCommon.funcCnvDateToDBDate(dtRow("SASHITOME_START_DT")))

                If dtRow("SASHITOME_END_DT") IsNot DBNull.Value Then _
                    pStringBuilder.AppendLine(" , SASHITOME_END_DT = " & clsCommon.funcCnvDateToDBDate(dtRow("SASHITOME_END_DT")))

            End If


            ' The filter is on certification id alone, so every base row carrying that id receives
            ' the same SET list.
            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "'")

            CreateSQL_UpdateJksBase = pStringBuilder.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region


#Region "I3-②課算に伴う実績表示の変更対応"
#Region "アップデートSQL(状態テーブルの手動計算対象状態のみ更新用)設定"
    ''' <summary>
    ''' Builds an UPDATE for one state row, keyed by certification id and target year, that rewrites
    ''' only the JUKYU_STATE_n columns in the range derived from the start month.
    ''' </summary>
    Private Function CreateSQL_UpdateJksState(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String

        Dim pStringBuilder As New StringBuilder
        Dim pIYear, pIStart, pIStartMh, pIEndMh As Integer

        Try


            ' This fresh builder replaces the one created in the declaration, so the statement
            ' starts empty.
            pStringBuilder = New System.Text.StringBuilder
            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("UPDATE T_JKSDAITYO_STATE ")
            pStringBuilder.AppendLine("SET ")
            pStringBuilder.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            ' pIYear is the year that clsCalcCommon.funcDate2year assigns to the start month;
            ' comparing it with the row's TARGET_YEAR selects which month columns to write.
            pIYear = clsCalcCommon.funcDate2year(pDtStartYm)

            ' Zero in either bound means no month columns; when no branch below matches, the
            ' statement sets only the update date and user.
            pIStart = 0
            pIEndMh = 0

            ' For start months 1 to 3 and 7 to 12, a row whose year equals pIYear gets
            ' funcMh2MhNo(month) through funcMh2MhNo(3), and a row for pIYear + 1 gets
            ' funcMh2MhNo(4) through funcMh2MhNo(6). For months 4 to 6, only the same-year case
            ' sets a range, ending at funcMh2MhNo(6). For example, a start of February with
            ' TARGET_YEAR equal to pIYear yields funcMh2MhNo(2) through funcMh2MhNo(3).
            If pDtStartYm.Month <= 3 Then
                ' Integer.Parse on CStr of TARGET_YEAR throws for a DBNull or non-numeric year,
                ' and the Catch passes that on.
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            ' A For loop whose start exceeds its end runs zero times, so a reversed range produces
            ' no month assignments rather than an error.
            If pIStart <> 0 AndAlso pIEndMh <> 0 Then
                For pIStartMh = pIStart To pIEndMh
                    ' The column name is built as JUKYU_STATE_ plus the number, so dtRow must
                    ' contain a column with that name for every number in the range.
                    pStringBuilder.AppendLine(" , JUKYU_STATE_" & pIStartMh.ToString & " = '" & clsDBCommon.RpKg(dtRow("JUKYU_STATE_" & pIStartMh.ToString).ToString) & "' ")
                Next
            End If

            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "'")
            ' The WHERE clause repeats the row's certification id and target year, so only that
            ' year's state row changes.
            pStringBuilder.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "'")

            CreateSQL_UpdateJksState = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#End Region

#Region "加算SQL設定"
    ''' <summary>
    ''' Counts the allowance rows for a certification id and target year and returns the count under
    ''' the column alias COUNT; this is the same key that the allowance insert and update use.
    ''' </summary>
    Private Function CreateSQL_CountJksKasan(ByVal pStrCertificationId As String, ByVal pStrTargetYear As String) As String
        Dim pStringBuilder As New StringBuilder
        Try
            pStringBuilder.AppendLine("SELECT COUNT(*) AS COUNT")
            pStringBuilder.AppendLine("FROM T_JKSDAITYO_KASAN ")
            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine("  CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            pStringBuilder.AppendLine("   AND TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            CreateSQL_CountJksKasan = pStringBuilder.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserts a complete allowance row for one certification id and target year, copying all
    ''' twelve KASAN_KBN_n values from dtRow regardless of any start month.
    ''' </summary>
    Private Function CreateSQL_InsertJksKasan(ByVal dtRow As DataRow) As String
        Dim pStringBuilder As New StringBuilder
        Try

            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            pStringBuilder.AppendLine("(")
            pStringBuilder.AppendLine("   CERTIFICATION_ID ")
            pStringBuilder.AppendLine(" , TARGET_YEAR ")
            pStringBuilder.AppendLine(" , CREATE_DATE ")
            pStringBuilder.AppendLine(" , CREATE_USER_ID ")
            pStringBuilder.AppendLine(" , UPDATE_DATE ")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID ")
            pStringBuilder.AppendLine(" , DELETE_FLG ")

            ' The column list here and the value loop below both run from 1 to 12 in the same
            ' order; changing one without the other would misalign columns and values.
            For i As Integer = 1 To 12
                pStringBuilder.AppendLine(" , " & "KASAN_KBN_" & i.ToString())
            Next

            pStringBuilder.AppendLine(" ) ")
            pStringBuilder.AppendLine("VALUES ")
            pStringBuilder.AppendLine(" ( ")
            pStringBuilder.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            pStringBuilder.AppendLine(" ,  datetime('now' , 'localtime') ")
            pStringBuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pStringBuilder.AppendLine(" ,  datetime('now' , 'localtime') ")
            pStringBuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            ' New allowance rows, like new income rows, start with DELETE_FLG 0.
            pStringBuilder.AppendLine(" ,0 ")

            For i As Integer = 1 To 12
                ' ToString turns a DBNull into empty text before RpKg, so a missing month is sent
                ' as a quoted empty value rather than as SQL Null.
                pStringBuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & i.ToString()).ToString()) & "' ")
            Next

            pStringBuilder.AppendLine(" ) ")

            CreateSQL_InsertJksKasan = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds an UPDATE of the allowance row for the certification id and target year, writing only
    ''' the KASAN_KBN_n columns in the range chosen from pDtStartYm, the same way
    ''' CreateSQL_UpdateJksState chooses it.
    ''' </summary>
    Private Function CreateSQL_UpdateJksKasan(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String

        Dim pStringBuilder As StringBuilder
        Dim pIYear, pIStart, pIStartMh, pIEndMh As Integer

        Try


            pStringBuilder = New System.Text.StringBuilder
            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("UPDATE T_JKSDAITYO_KASAN ")
            pStringBuilder.AppendLine("SET ")
            pStringBuilder.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            pIYear = clsCalcCommon.funcDate2year(pDtStartYm)

            pIStart = 0
            pIEndMh = 0

            ' This range selection must stay identical to the one in CreateSQL_UpdateJksState so
            ' that state and allowance rows cover the same months.
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            If pIStart <> 0 AndAlso pIEndMh <> 0 Then
                For pIStartMh = pIStart To pIEndMh
                    ' Each KASAN_KBN_n value is read from the matching dtRow column and quoted
                    ' after RpKg; a DBNull becomes quoted empty text.
                    pStringBuilder.AppendLine(" , KASAN_KBN_" & pIStartMh.ToString & " = '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & pIStartMh.ToString).ToString) & "' ")
                Next
            End If

            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "'")
            pStringBuilder.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "'")

            CreateSQL_UpdateJksKasan = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "現在の月の金額テーブル作成"
#Region "作成用SQL設定"
    ''' <summary>
    ''' Builds an UPDATE of the amount detail row for a certification id and target year. It always
    ''' rewrites the three totals and then sets pay, add and total amounts only for the months in
    ''' the range derived from pDtStartYm.
    ''' </summary>
    Private Function CreateSQL_UpdateJksDetail(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String

        Dim pStringBuilder As StringBuilder
        Dim pIYear, pIStart, pIStartMh, pIEndMh As Integer

        Try

            pStringBuilder = New System.Text.StringBuilder
            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("UPDATE T_JKSDAITYO_DETAIL ")
            pStringBuilder.AppendLine("SET ")
            pStringBuilder.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")

            ' The totals are set on every call, even when the month range is empty, so they are
            ' overwritten even if no monthly amount changes.
            pStringBuilder.AppendLine(" , PAY_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")))
            pStringBuilder.AppendLine(" , ADD_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")))
            pStringBuilder.AppendLine(" , ALL_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")))

            pIYear = clsCalcCommon.funcDate2year(pDtStartYm)

            pIStart = 0
            pIEndMh = 0

            ' This is the same month-range selection as in the state and allowance builders, so
            ' all three tables are rewritten for the same months.
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            If pIStart <> 0 AndAlso pIEndMh <> 0 Then
                For pIStartMh = pIStart To pIEndMh
                    ' An empty string, which is also what a DBNull gives through ToString, writes
                    ' SQL Null. Any other value is appended unquoted as a number literal, so the
                    ' column must hold numeric text or the statement will fail when executed.
                    If dtRow("PAY_AMOUNT_" & pIStartMh.ToString).ToString.Equals("") = False Then
                        pStringBuilder.AppendLine(" , PAY_AMOUNT_" & pIStartMh.ToString & " = " & dtRow("PAY_AMOUNT_" & pIStartMh.ToString).ToString)
                    Else
                        pStringBuilder.AppendLine(" , PAY_AMOUNT_" & pIStartMh.ToString & " = Null ")
                    End If
                    ' Add and total amounts follow the same rule as the pay amount: empty text
                    ' becomes Null, and anything else is inserted as an unquoted literal.
                    If dtRow("ADD_AMOUNT_" & pIStartMh.ToString).ToString.Equals("") = False Then
                        pStringBuilder.AppendLine(" , ADD_AMOUNT_" & pIStartMh.ToString & " = " & dtRow("ADD_AMOUNT_" & pIStartMh.ToString).ToString)
                    Else
                        pStringBuilder.AppendLine(" , ADD_AMOUNT_" & pIStartMh.ToString & " = Null ")
                    End If
                    If dtRow("TOTAL_AMOUNT_" & pIStartMh.ToString).ToString.Equals("") = False Then
                        pStringBuilder.AppendLine(" , TOTAL_AMOUNT_" & pIStartMh.ToString & " = " & dtRow("TOTAL_AMOUNT_" & pIStartMh.ToString).ToString)
                    Else
                        pStringBuilder.AppendLine(" , TOTAL_AMOUNT_" & pIStartMh.ToString & " = Null ")
                    End If
                Next
            End If

            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "'")
            pStringBuilder.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "'")

            CreateSQL_UpdateJksDetail = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "作成用SQL設定"
    ''' <summary>
    ''' Builds an UPDATE of a units row, keyed by certification id, group id and target year, that
    ''' rewrites only PAY_AMOUNT_n for the months in the range and touches no totals.
    ''' </summary>
    Private Function CreateSQL_UpdateJksUnits(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String

        Dim pStringBuilder As StringBuilder
        Dim pIYear, pIStart, pIStartMh, pIEndMh As Integer

        Try

            pStringBuilder = New System.Text.StringBuilder
            pStringBuilder.AppendLine("")
            pStringBuilder.AppendLine("UPDATE T_JKSDAITYO_UNITS ")
            pStringBuilder.AppendLine("SET ")
            pStringBuilder.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            pStringBuilder.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")

            pIYear = clsCalcCommon.funcDate2year(pDtStartYm)

            pIStart = 0
            pIEndMh = 0

            ' This range logic is shared with the other monthly builders; a given start month and
            ' year select the same column numbers here as in the detail table.
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear Then
                    pIStart = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(CStr(dtRow("TARGET_YEAR"))) = pIYear + 1 Then
                    pIStart = clsCalcCommon.funcMh2MhNo(4)
                    pIEndMh = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            If pIStart <> 0 AndAlso pIEndMh <> 0 Then
                For pIStartMh = pIStart To pIEndMh
                    ' An empty amount becomes SQL Null, and any other value is appended unquoted,
                    ' so a non-numeric value produces invalid SQL.
                    If dtRow("PAY_AMOUNT_" & pIStartMh.ToString).ToString.Equals("") = False Then
                        pStringBuilder.AppendLine(" , PAY_AMOUNT_" & pIStartMh.ToString & " = " & dtRow("PAY_AMOUNT_" & pIStartMh.ToString).ToString)
                    Else
                        pStringBuilder.AppendLine(" , PAY_AMOUNT_" & pIStartMh.ToString & " = Null ")
                    End If
                Next
            End If

            pStringBuilder.AppendLine("WHERE ")
            pStringBuilder.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "'")
            ' The extra GROUP_ID condition limits the update to one group's row, so dtRow must
            ' carry GROUP_ID in addition to the certification id and year.
            pStringBuilder.AppendLine(" AND GROUP_ID = '" & clsDBCommon.RpKg(dtRow("GROUP_ID")) & "'")
            pStringBuilder.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "'")

            CreateSQL_UpdateJksUnits = pStringBuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#End Region

#End Region

#Region "その他DB関数"

#End Region
End Class
