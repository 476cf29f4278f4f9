' Builds the SQL text for the form's internal-submission work: removing application rows from
' T_SHINSEIINFO, reading, inserting and deleting per-certification grant rows in T_KOJINKOUFUINFO
' and their total rows in T_KOJINKOUFUGOKEIINFO, and adding records to T_KAKUTEIRECORD. Every
' method only assembles and returns a string with StringBuilder; none opens a connection or runs
' the statement, so the caller executes it. The school kind, school code, course, prefecture code,
' processing year and user ID are read from clsDefine when each string is built, so those values
' must be set before any builder is called. The grant and total reads come in two forms: one
' reaches rows through the application table by school serial number, and the other reaches them
' through decision records and T_KOUFUINFO for a given apply-times value.
Option Explicit On

Imports System.Text

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

#Region "内部提出"

    ''要件・更新・機能比較表No_8 START
    ''' <summary>
    ''' 【T_SHINSEIINFO】学校申請情報(内部提出用)の更新(削除)SQL生成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <param name="iSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteShinseiInfo(ByVal strCerId As String, _
                                                 ByVal iSerialNo As Integer) As String
        ' Every builder here has the same shape: any exception raised while the text is assembled,
        ' for example by a helper call, is rethrown to the caller unchanged, and no partial string
        ' is returned.
        Try
            Dim sbSqlDeleteShinseiInfo As New StringBuilder
            With sbSqlDeleteShinseiInfo
                .AppendLine("DELETE FROM ")
                .AppendLine("  T_SHINSEIINFO")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' The certification ID is passed through clsDBCommon.RpKg and placed inside
                ' quotes, while the Integer serial number is written bare. For example, strCerId
                ' "A001" and iSerialNo 2 give CERTIFICATION_ID = 'A001' AND SERIAL_NUMBER = 2.
                .AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
                .AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")
                .AppendLine("  ) ")
            End With

            ' The statement removes every row matching both keys and affects no rows when none
            ' match; AppendLine leaves a line break after each fragment, which the SQL tolerates.
            Return sbSqlDeleteShinseiInfo.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUINFO(個人交付情報)取得（内部提出用）
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校通番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim sbSqlSelect_KojinKoufuInfo As New StringBuilder

            With sbSqlSelect_KojinKoufuInfo
                .AppendLine("SELECT ")
                .AppendLine("  T_KOJINKOUFUINFO.* ")
                .AppendLine("FROM ")
                .AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")

                ' The join links each grant row to its application row, with the grant table's
                ' APPLY_TIMES matched to the application table's SERIAL_NUMBER. This is what lets
                ' the school serial number on T_SHINSEIINFO select grant rows, and grant rows with
                ' no matching application row are left out.
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_SHINSEIINFO")
                .AppendLine("      ON ")
                .AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' The processing year is concatenated inside quotes, so the comparison is against
                ' its text form; the school kind, code and course from clsDefine are written the
                ' same way without passing through RpKg.
                .AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
                .AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
                .AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
                .AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
                ' Only rows whose DELETE_FLG is 0 are read, and the insert builder below writes
                ' '0', so newly inserted grant rows are included.
                .AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
                ' The Integer school serial number is rendered as quoted text, so a value of 5
                ' becomes SCHOOL_SERIAL_NUMBER = '5'.
                .AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                .AppendLine("  ) ")
                ' Only T_KOJINKOUFUINFO columns are returned; the application table is used for
                ' filtering alone, and results are ordered by certification ID.
                .AppendLine("ORDER BY ")
                .AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")
            End With

            Return sbSqlSelect_KojinKoufuInfo.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUINFO(個人交付情報)取得（決定時）
    ''' </summary>
    ''' <param name="p_intApplyTimes">決定している申請区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        Try
            Dim sbSqlSelect_KojinKoufuInfo_Decide As New StringBuilder

            With sbSqlSelect_KojinKoufuInfo_Decide
                .AppendLine(" SELECT ")
                .AppendLine("     T_KOJINKOUFUINFO.* ")
                .AppendLine(" FROM ")
                .AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")

                ' First join: each grant row is matched to a decision record on certification ID,
                ' year, and grant APPLY_TIMES equal to the record's SERIAL_NUMBER. Second join:
                ' that record is matched to a T_KOUFUINFO row on school kind, school ID, course,
                ' year and APPLY_TIMES.
                .AppendLine(" INNER JOIN ")
                .AppendLine("     T_KAKUTEIRECORD")
                .AppendLine(" ON ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
                .AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
                .AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
                .AppendLine(" ")
                .AppendLine(" INNER JOIN ")
                .AppendLine("     T_KOUFUINFO")
                .AppendLine(" ON ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
                .AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
                .AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
                .AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
                .AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")

                .AppendLine(" ")
                .AppendLine(" WHERE ")
                ' The filter fixes prefecture, school, course and year from clsDefine, requires
                ' T_KOUFUINFO STATUS '1', and compares APPLY_TIMES with the unquoted
                ' p_intApplyTimes. Unlike the internal-submission read, it has no DELETE_FLG
                ' condition on the grant rows.
                .AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
                .AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
                .AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
                .AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
                .AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
                .AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
                ' Because the decision record's APPLY_TIMES must equal T_KOUFUINFO.APPLY_TIMES,
                ' which must equal p_intApplyTimes, a record written by
                ' CreateSQL_InsertKakuteiRecord, which stores APPLY_TIMES 0, is found only when
                ' p_intApplyTimes is 0.
                .AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)
                .AppendLine(" ORDER BY ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")
            End With

            Return sbSqlSelect_KojinKoufuInfo_Decide.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUINFO(個人交付情報)追加
    ''' </summary>
    ''' <param name="dtRow">対象となる個人単位のデータRow</param>
    ''' <param name="iApplyTimes">申請区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, _
                                                    ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSqlInsert_KojinKoufuInfo As New StringBuilder
            ' The same counter drives both the column-name loop and the value loop, so the two
            ' loops must keep the same range and order.
            Dim iLoop_Num As Integer

            With sbSqlInsert_KojinKoufuInfo
                .AppendLine("INSERT INTO ")
                .AppendLine("  T_KOJINKOUFUINFO")
                .AppendLine("(")
                .AppendLine("   CERTIFICATION_ID ")
                .AppendLine(" , TARGET_YEAR ")
                .AppendLine(" , APPLY_TIMES ")
                .AppendLine(" , CREATE_DATE ")
                .AppendLine(" , CREATE_USER_ID ")
                .AppendLine(" , UPDATE_DATE ")
                .AppendLine(" , UPDATE_USER_ID ")
                .AppendLine(" , DELETE_FLG ")
                .AppendLine(" , SCHOOL_SYU ")
                .AppendLine(" , SCHOOL_ID ")
                .AppendLine(" , COURSE ")
                .AppendLine(" , APPLY_BUNSYO_NO ")
                .AppendLine(" , DECIDE_BUNSYO_NO ")
                .AppendLine(" , APPLY_KINGAKU ")
                ' This produces 48 columns in the order BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and
                ' so on up to ADDC_12. The value loop further down must emit them in exactly this
                ' order, or amounts land in the wrong months.
                For iLoop_Num = 1 To 12
                    .AppendLine(" , BASE_" & iLoop_Num.ToString)
                    .AppendLine(" , ADDA_" & iLoop_Num.ToString)
                    .AppendLine(" , ADDB_" & iLoop_Num.ToString)
                    .AppendLine(" , ADDC_" & iLoop_Num.ToString)
                Next
                .AppendLine(" , DECIDE_BASE_SUM ")
                .AppendLine(" , DECIDE_ADDA_SUM ")
                .AppendLine(" , DECIDE_ADDB_SUM ")
                .AppendLine(" , DECIDE_ADDC_SUM ")
                .AppendLine(" , DECIDE_SUM ")
                .AppendLine(" , BIKOU ")
                .AppendLine(" ) ")
                .AppendLine("VALUES ")
                .AppendLine(" ( ")
                ' The value list must line up with the column list position by position: 14
                ' leading values, 48 monthly amounts, 5 decided sums and BIKOU, 68 in all.
                ' DataRow.Item throws if dtRow lacks any named column, so the row must carry every
                ' one of them.
                .AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ")
                ' APPLY_TIMES comes from the iApplyTimes parameter, not from dtRow, so the caller
                ' decides which apply-times value the copied row is filed under.
                .AppendLine(" , " & iApplyTimes)
                ' SQLite's datetime('now', 'localtime') is evaluated when the statement runs,
                ' giving the creation and update timestamps the same local time, and both user-ID
                ' columns get the current clsDefine user.
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" , '0' ") 'Closeする時には、Onにする処理あり。
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SCHOOL_SYU").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SCHOOL_ID").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("COURSE").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("APPLY_BUNSYO_NO").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("DECIDE_BUNSYO_NO").ToString) & "' ")
                ' Text columns are quoted after RpKg, and a DBNull field becomes an empty string
                ' through ToString. APPLY_KINGAKU is handled this way too, unlike the monthly
                ' amounts below.
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("APPLY_KINGAKU").ToString) & "' ")

                For iLoop_Num = 1 To 12
                    ' Monthly amounts are written unquoted from whatever clsCommon.funcCnvToDBData
                    ' returns, so that helper's output has to be a valid SQL literal on its own.
                    .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("BASE_" & iLoop_Num.ToString))) 'BASE_
                    .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADDA_" & iLoop_Num.ToString))) 'ADDA_
                    .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADDB_" & iLoop_Num.ToString))) 'ADDB_
                    .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADDC_" & iLoop_Num.ToString))) 'ADDC_
                Next
                ' The five decided sums are taken from dtRow as they are; nothing here checks them
                ' against the 48 monthly values.
                .AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_BASE_SUM"))) 'BASE_SUM
                .AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_ADDA_SUM"))) 'ADDA_SUM
                .AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_ADDB_SUM"))) 'ADDB_SUM
                .AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_ADDC_SUM"))) 'ADDC_SUM
                .AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_SUM"))) 'SUM

                ' BIKOU is the last column and is quoted after RpKg, like the other text values.
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("BIKOU").ToString) & "' ")
                .AppendLine(" ) ")
            End With

            Return sbSqlInsert_KojinKoufuInfo.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' 【T_KOJINKOUFUINFO】個人交付情報の更新(削除)SQL生成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <param name="iApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, _
                                                    ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSqlDeleteKojinKoufuInfo As New StringBuilder
            With sbSqlDeleteKojinKoufuInfo
                .AppendLine("DELETE FROM ")
                .AppendLine("  T_KOJINKOUFUINFO")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' The year is taken from clsDefine, not from any row, so rows inserted with a
                ' TARGET_YEAR from dtRow that differs from the current processing year are not
                ' deleted.
                .AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
                .AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                ' Together these three conditions form the key that the insert above writes:
                ' certification ID, year and apply times.
                .AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
                .AppendLine("  ) ")
            End With

            Return sbSqlDeleteKojinKoufuInfo.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFO(個人交付合計情報)取得（内部提出用）
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校通番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
        Try
            Dim sbSqlSelect_KojinKoufuGokeiInfo As New StringBuilder

            With sbSqlSelect_KojinKoufuGokeiInfo
                .AppendLine("SELECT ")
                .AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
                .AppendLine("FROM ")
                .AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")

                ' This uses the same application-table join as the grant read, with grant
                ' APPLY_TIMES matched to SERIAL_NUMBER.
                .AppendLine("    INNER JOIN ")
                .AppendLine("      T_SHINSEIINFO")
                .AppendLine("      ON ")
                .AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                .AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' Unlike the grant read, there is no school kind, code or course condition; the
                ' school is narrowed only through the application row's school serial number.
                .AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
                .AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
                .AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                .AppendLine("  ) ")
                .AppendLine("ORDER BY ")
                .AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")
            End With

            Return sbSqlSelect_KojinKoufuGokeiInfo.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFO(個人交付情報)取得（決定時）
    ''' </summary>
    ''' <param name="p_intApplyTimes">決定している申請区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuGokeiInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        Try
            Dim sbSqlSelect_KojinKoufuGokeiInfo_Decide As New StringBuilder

            With sbSqlSelect_KojinKoufuGokeiInfo_Decide
                .AppendLine(" SELECT ")
                .AppendLine("     T_KOJINKOUFUGOKEIINFO.* ")
                .AppendLine(" FROM ")
                ' The query starts from T_KOJINKOUFUINFO but returns only total-table columns, so
                ' a total row appears only when a matching grant row, decision record and
                ' T_KOUFUINFO row all exist.
                .AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")

                .AppendLine(" INNER JOIN ")
                .AppendLine("     T_KAKUTEIRECORD")
                .AppendLine(" ON ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
                .AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
                .AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
                .AppendLine(" ")
                .AppendLine(" INNER JOIN ")
                .AppendLine("     T_KOUFUINFO")
                .AppendLine(" ON ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
                .AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
                .AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
                .AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
                .AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")
                .AppendLine(" ")
                ' The third join ties each grant row to its total row on certification ID, year
                ' and APPLY_TIMES; the other joins and the filter are the same as in the decided
                ' grant read.
                .AppendLine(" INNER JOIN ")
                .AppendLine("     T_KOJINKOUFUGOKEIINFO")
                .AppendLine(" ON ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID   = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")
                .AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR        = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR ")
                .AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES        = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES ")
                .AppendLine(" ")
                .AppendLine(" WHERE ")
                .AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
                .AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
                .AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
                .AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
                .AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
                .AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
                ' The same apply-times chain applies here: decision records stored with
                ' APPLY_TIMES 0 are reached only when p_intApplyTimes is 0.
                .AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)
                .AppendLine(" ORDER BY ")
                .AppendLine("     T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")
            End With

            Return sbSqlSelect_KojinKoufuGokeiInfo_Decide.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFO(個人交付情報)追加
    ''' </summary>
    ''' <param name="dtRow">学校賦課情報Row</param>
    ''' <param name="iApplyTimes">申請区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, _
                                                         ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSqlInsert_KojinKoufuGokeiInfo As New StringBuilder

            With sbSqlInsert_KojinKoufuGokeiInfo
                .AppendLine("INSERT INTO ")
                .AppendLine("  T_KOJINKOUFUGOKEIINFO")
                .AppendLine("(")
                .AppendLine("   CERTIFICATION_ID ")
                .AppendLine(" , TARGET_YEAR ")
                .AppendLine(" , APPLY_TIMES ")
                .AppendLine(" , CREATE_DATE ")
                .AppendLine(" , CREATE_USER_ID ")
                .AppendLine(" , UPDATE_DATE ")
                .AppendLine(" , UPDATE_USER_ID ")
                .AppendLine(" , DELETE_FLG ")
                ' The total table has 12 monthly SUM columns plus DECIDE_SUM, so the statement
                ' carries 21 columns, and the value list below must follow the same order.
                .AppendLine(" , SUM_1 ")
                .AppendLine(" , SUM_2 ")
                .AppendLine(" , SUM_3 ")
                .AppendLine(" , SUM_4 ")
                .AppendLine(" , SUM_5 ")
                .AppendLine(" , SUM_6 ")
                .AppendLine(" , SUM_7 ")
                .AppendLine(" , SUM_8 ")
                .AppendLine(" , SUM_9 ")
                .AppendLine(" , SUM_10 ")
                .AppendLine(" , SUM_11 ")
                .AppendLine(" , SUM_12 ")
                .AppendLine(" , DECIDE_SUM ")
                .AppendLine(" ) ")
                .AppendLine("VALUES ")
                .AppendLine(" ( ")
                .AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ")
                ' As with the grant insert, APPLY_TIMES comes from the parameter, while
                ' certification ID and year come from dtRow.
                .AppendLine(" , " & iApplyTimes)
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" , '0' ") 'Closeする時には、Onにする処理あり。

                ' Each monthly sum is written unquoted from funcCnvToDBData, and a missing SUM_n
                ' column in dtRow makes Item throw before any SQL is returned.
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_1"))) 'SUM_1
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_2"))) 'SUM_2
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_3"))) 'SUM_3
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_4"))) 'SUM_4
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_5"))) 'SUM_5
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_6"))) 'SUM_6
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_7"))) 'SUM_7
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_8"))) 'SUM_8
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_9"))) 'SUM_9
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_10"))) 'SUM_10
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_11"))) 'SUM_11
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("SUM_12"))) 'SUM_12
                .AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("DECIDE_SUM")))
                .AppendLine(" ) ")
            End With

            Return sbSqlInsert_KojinKoufuGokeiInfo.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '保留
    ''' <summary>
    ''' 【T_KOJINKOUFUGOKEIINFO】個人交付合計情報の更新(削除) SQL生成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <param name="iApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, _
                                                         ByVal iApplyTimes As Integer) As String
        Try
            Dim sbSqlDeleteKojinKoufuGokeiInfo As New StringBuilder
            With sbSqlDeleteKojinKoufuGokeiInfo
                .AppendLine("DELETE FROM ")
                .AppendLine("  T_KOJINKOUFUGOKEIINFO")
                .AppendLine("WHERE ")
                .AppendLine("  ( ")
                ' The key matches what the total insert writes, with the year taken from clsDefine
                ' rather than from the row.
                .AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
                .AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
                .AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
                .AppendLine("  ) ")
            End With

            Return sbSqlDeleteKojinKoufuGokeiInfo.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region


#Region "内部提出　学校確定レコード"

    ''' <summary>
    ''' 学校確定レコードの最大シーケンスデータ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKakuteiRecord_GetMaxSeq() As String
        Try
            Dim sbSql As New StringBuilder
            With sbSql
                .AppendLine("SELECT ")
                ' IFNULL turns the NULL that MAX returns on an empty table into 0, so the caller
                ' always gets a number: 0 when the table is empty, otherwise the highest SEQ
                ' across every row, whatever its school or DELETE_FLG.
                .AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
                .AppendLine("FROM ")
                .AppendLine("  T_KAKUTEIRECORD")
            End With

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 学校確定レとコードの新規登録
    ''' </summary>
    ''' <param name="iSeq">シーケンス</param>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerialNo">申請区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKakuteiRecord(ByVal iSeq As Integer, _
                                                   ByVal strCerId As String, _
                                                   ByVal iSerialNo As Integer) As String
        Try
            Dim sbSql As New StringBuilder
            With sbSql
                .AppendLine("INSERT INTO ")
                .AppendLine("  T_KAKUTEIRECORD")
                .AppendLine("(")
                .AppendLine("   SEQ ")
                .AppendLine(" , CREATE_DATE ")
                .AppendLine(" , CREATE_USER_ID ")
                .AppendLine(" , UPDATE_DATE ")
                .AppendLine(" , UPDATE_USER_ID ")
                .AppendLine(" , DELETE_FLG ")
                .AppendLine(" , DECIDE_KUBUN ")
                .AppendLine(" , SCHOOL_SYU ")
                .AppendLine(" , SCHOOL_ID ")
                .AppendLine(" , COURSE ")
                .AppendLine(" , CERTIFICATION_ID ")
                .AppendLine(" , SERIAL_NUMBER ")
                .AppendLine(" , APPLY_KUBUN ")
                .AppendLine(" , TARGET_YEAR ")
                .AppendLine(" , APPLY_TIMES ")
                .AppendLine(" , DECIDE_FLAG ")
                .AppendLine(" ) ")
                .AppendLine("VALUES ")
                .AppendLine(" ( ")
                ' SEQ is written exactly as passed; this builder does not compare it with existing
                ' rows, so the caller must supply a value not already in use, such as one derived
                ' from the SEQ_MAX query.
                .AppendLine("  " & iSeq)
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" ,  datetime('now' , 'localtime') ")
                .AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
                .AppendLine(" , 0") 'DELETE_FLG
                ' DECIDE_KUBUN and APPLY_KUBUN both receive the fixed text '10', and DELETE_FLG is
                ' written as the number 0.
                .AppendLine(" , '10' ") 'DECIDE_KUBUN
                ' School kind, code and course come from clsDefine and are quoted without RpKg;
                ' only the certification ID and user ID go through it.
                .AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
                .AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
                .AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
                .AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")
                ' iSerialNo goes into SERIAL_NUMBER, the column that the decided reads match
                ' against the grant and total tables' APPLY_TIMES.
                .AppendLine(" , " & iSerialNo)
                .AppendLine(" , '10' ") 'APPLY_KUBUN
                .AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
                ' APPLY_TIMES is fixed at 0. The decided reads join it to T_KOUFUINFO.APPLY_TIMES,
                ' so these records only take part when that column, and the requested apply times,
                ' are 0.
                .AppendLine(" , 0") 'APPLY_TIMES
                ' DECIDE_FLAG starts as the text '0' on every record this builder creates.
                .AppendLine(" , '0' ") 'DECIDE_FLAG

                .AppendLine(" ) ")
            End With

            Return sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

    ''要件・更新・機能比較表No_8 END


End Class
