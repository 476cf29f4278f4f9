' Builds the SQL text that the form runs against the T_KAKUTEIRECORD, T_KOUFUINFO and
' T_KANENDO_SIKYU_INFO tables. Each builder returns its statement as a string and executes
' nothing. Every builder scopes its rows by session values held in clsDefine: prefecture code,
' school type, school code, course, processing year and user ID. Those values must be set before
' any builder is called. The decide-record insert takes its SEQ from the max-sequence query plus
' one. The grant and prior-year tables are keyed by that same scope plus an apply-times count
' passed in by the caller. Two enums at the end give the screen's display modes and end codes.
Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    'SQL文定義---------------------------------------------------------------------------------------

    ''' <summary>
    ''' 確定レコードテーブル　該当データの最大シーケンス№取得用
    ''' </summary>
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String

        ' The catch only rethrows, so any exception raised while building the string reaches the
        ' caller unchanged in type, here and in every builder below.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            ' Reads the highest SEQ over the whole table, with no school or year filter. On an
            ' empty table MAX yields NULL and IFNULL turns it into 0, so a caller adding one gets
            ' a valid first sequence. For example, an empty table gives 0 and so SEQ 1, and an
            ' existing maximum of 41 gives SEQ 42.
            strSQL.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_KAKUTEIRECORD")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 特定の学校の直近の申請時の交付申請回数検索用
    ''' </summary>
    Private Function createSQL_KakuteiRecordKoufuGet(ByVal pIntSchoolSerialNo As Integer) As String

        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT DISTINCT ")
            ' MAX picks the latest apply-times count among the matching records. When nothing
            ' matches, MAX is NULL and IFNULL falls back to 1, so the caller always receives a
            ' value. For example, a school with no decided records gets 1, and one with records at
            ' counts 1 and 2 gets 2.
            strSQL.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) as APPLY_TIMES ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_KAKUTEIRECORD ")
            ' The decide record is matched to its application row on both certificate ID and
            ' serial number, so a record counts only when both keys agree.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("  T_SHINSEIINFO ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            strSQL.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            ' A second join reaches the state-management row through the application's
            ' SCHOOL_SERIAL_NUMBER. This is how the school-level filters below reach individual
            ' decide records.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("  T_STATE_MANAGE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine("WHERE")
            ' The session's school scope is taken from clsDefine. The processing-year integer is
            ' placed inside quotes, the same way the insert and delete builders write it.
            strSQL.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' The school serial number is quoted as well. It must identify the state-management
            ' row for the same school, course and year, or no row matches and the fallback of 1 is
            ' returned.
            strSQL.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")
            ' Excluding counts below 1 means a school whose only records carry 0 still gets the
            ' fallback of 1 rather than 0.
            strSQL.AppendLine("  AND T_KAKUTEIRECORD.APPLY_TIMES >= 1 ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' 確定レコードテーブルへのデータ挿入用
    ''' </summary>
    ''' <param name="iSeq">最大シーケンス番号をプラス１した値をセット</param>
    ''' <param name="strCerId">対象本人の証明書ID</param>
    ''' <param name="iSerialNo">対象校の校情報マスタシリアル番号</param>
    ''' <param name="iApplyTimes">対象データの申請時の交付申請回数</param>
    Private Function createSQL_InsertKakuteiRecord(ByVal iSeq As Integer, ByVal strCerId As String, ByVal iSerialNo As Integer, ByVal iApplyTimes As Integer) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Builds one INSERT whose values appear in the same order as the column list. Adding a
            ' column therefore means adding its value at the matching position.
            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  T_KAKUTEIRECORD")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   SEQ ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , DECIDE_KUBUN ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , DECIDE_FLAG ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' iSeq is written as a bare number, so SEQ gets whatever value the caller derived.
            strSQL.AppendLine("    " & iSeq)
            ' datetime('now','localtime') is evaluated by SQLite when the statement runs, so the
            ' create and update times are both the database's local time at execution.
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            ' A new row always starts with DELETE_FLG 0.
            strSQL.AppendLine(" , 0 ")
            ' DECIDE_KUBUN here and APPLY_KUBUN below are both fixed to '08' for every row this
            ' form writes.
            strSQL.AppendLine(" , '08' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            ' The certificate ID is the only caller-supplied string and passes through
            ' clsDBCommon.RpKg before being quoted. The clsDefine strings are inserted as they
            ' are.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")
            strSQL.AppendLine(" ,  " & iSerialNo)
            strSQL.AppendLine(" , '08' ")
            ' The year is stored as a quoted value, matching the quoted TARGET_YEAR comparisons in
            ' the select and delete builders.
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine(" ,  " & iApplyTimes)
            ' DECIDE_FLAG is always written as '1' by this builder.
            strSQL.AppendLine(" , '1' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 確定レコードテーブルにデータ削除
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerial">対象校のシリアル番号</param>
    Private Function createSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String

        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Removes the rows for one certificate and school serial within the session's school
            ' type, school code, course and year. Neither SEQ nor APPLY_TIMES is part of the
            ' condition, so every matching row goes, whatever its sequence or count.
            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  T_KAKUTEIRECORD")
            strSQL.AppendLine("WHERE ")

            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "')")
            strSQL.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ")")
            strSQL.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
            strSQL.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
            strSQL.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")
            ' The year is converted with ToString explicitly here. This gives the same text as the
            ' implicit concatenation used in the other builders.
            strSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "') ")
            strSQL.AppendLine(" ) ")


            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 公布情報テーブル　該当データ確認用
    ''' </summary>
    ''' <param name="iApplyTimes">交付申請回数</param>
    Private Function createSQL_SelectKoufuInfo( _
                                                 ByVal iApplyTimes As Integer _
                                               ) As String

        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Returns every column of the grant-info rows for the session scope and one
            ' apply-times count. An empty result means no row exists yet for that count.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  T_KOUFUINFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_KOUFUINFO")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    (T_KOUFUINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            strSQL.AppendLine("    AND (T_KOUFUINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            strSQL.AppendLine("    AND (T_KOUFUINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            strSQL.AppendLine("    AND (T_KOUFUINFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            strSQL.AppendLine("    AND (T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            ' Unlike the year, APPLY_TIMES is compared as a bare number.
            strSQL.AppendLine("    AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            strSQL.AppendLine("  ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 公布情報テーブル　作成用
    ''' </summary>
    ''' <param name="drData">対象ワークマターレコード</param>
    Private Function createSQL_InsertKoufuInfo( _
                                                  ByVal drData As DataRow, _
                                                  ByVal iApplyTimes As Integer _
                                              ) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' drData must contain APPLY_BUNSYO_NO, DECIDE_BUNSYO_NO, APPLY_DAY, DECIDE_DAY,
            ' TARGET_STUDENT_CNT, APPLY_KINGAKU and DECIDE_KINGAKU. Indexing a missing column
            ' throws, and the exception reaches the caller.
            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  T_KOUFUINFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            strSQL.AppendLine(" , DECIDE_BUNSYO_NO ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , DECIDE_DAY ")
            strSQL.AppendLine(" , KIKAN_START ")
            strSQL.AppendLine(" , KIKAN_END ")
            strSQL.AppendLine(" , TARGET_STUDENT_CNT ")
            strSQL.AppendLine(" , APPLY_KINGAKU ")
            strSQL.AppendLine(" , DECIDE_KINGAKU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine(" ,  " & iApplyTimes)
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" , 0 ")
            ' The document numbers go through ToString, so a DBNull value becomes an empty string
            ' inside the quotes.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("APPLY_BUNSYO_NO").ToString()) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("DECIDE_BUNSYO_NO").ToString()) & "' ")
            ' STATUS is fixed to '1' for every grant row this form creates.
            strSQL.AppendLine(" , '1' ")
            ' Each day goes through CDate, then Format to yyyy/MM/dd, then
            ' clsCommon.funcCnvDateToDBDate, and the result is appended with no quotes added here.
            ' CDate throws on DBNull or on non-date text, so both day columns must hold valid
            ' dates.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(drData("APPLY_DAY")), "yyyy/MM/dd")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(drData("DECIDE_DAY")), "yyyy/MM/dd")))
            ' The period start and end do not come from drData. They are computed from the
            ' processing year by clsCommon.funcStartDay and funcEndDay.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)))
            ' The student count and both amounts pass through clsCommon.funcCnvToDBData and are
            ' appended without quotes.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 公布情報テーブル　削除用
    ''' </summary>
    ''' <param name="iApplyTimes">交付申請回数</param>
    Private Function createSQL_DeleteKoufuInfo( _
                                                  ByVal iApplyTimes As Integer _
                                              ) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Deletes by the same scope and apply-times count that createSQL_SelectKoufuInfo
            ' checks, so the two builders address the same rows.
            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  T_KOUFUINFO")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            strSQL.AppendLine("  ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 関年度支給対象情報テーブル　該当データ確認用
    ''' </summary>
    ''' <param name="iApplyTimes">交付申請回数</param>
    Private Function createSQL_SelectKanendoSikyuInfo( _
                                                         ByVal iApplyTimes As Integer _
                                                     ) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Mirrors the grant-info select for the prior-year table. It uses the same session
            ' scope and a numeric apply-times match, and an empty result means no row exists for
            ' that count.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            strSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            strSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            strSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            strSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            strSQL.AppendLine("    AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            strSQL.AppendLine("  ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 関年度支給対象情報テーブル　作成用
    ''' </summary>
    ''' <param name="drData">対象ワークマターレコード</param>
    Private Function createSQL_InsertKanendoSikyuInfo( _
                                                         ByVal drData As DataRow, _
                                                         ByVal iApplyTimes As Integer _
                                                     ) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' drData must contain APPLY_KINGAKU, DECIDE_KINGAKU and BIKOU. Unlike the grant
            ' insert, no document numbers, days, period or status are written.
            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_KINGAKU ")
            strSQL.AppendLine(" , DECIDE_KINGAKU ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine(" ,  " & iApplyTimes)
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strSQL.AppendLine(" , 0 ")
            ' The amounts pass through clsCommon.funcCnvToDBData unquoted, the same way as in the
            ' grant insert.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            ' BIKOU goes through ToString, so a DBNull note becomes an empty string. It then
            ' passes through clsDBCommon.RpKg before being quoted.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString()) & "' ")
            strSQL.AppendLine(" ) ")


            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 関年度支給対象情報テーブル　削除用
    ''' </summary>
    ''' <param name="iApplyTimes">交付申請回数</param>
    Private Function createSQL_DeleteKanendoSikyuInfo( _
                                                         ByVal iApplyTimes As Integer _
                                                     ) As String
        Try

            Dim strSQL As New System.Text.StringBuilder

            ' Uses the same scope and count as createSQL_SelectKanendoSikyuInfo, so it removes
            ' exactly the rows that select finds.
            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            strSQL.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            strSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            strSQL.AppendLine("  ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#Region "Enumの定義"


    ''' <summary>
    ''' 画面の表示モードを設定する
    ''' </summary>
    Private Enum enDispMode As Integer
        ''' <summary>
        ''' Values run from 0 to 3. eDefault is 0, so an unassigned enDispMode variable reads as the
        ''' default mode.
        ''' </summary>
        eDefault = 0    'デフォルト
        eCsvIn = 1      'CSV取込モード
        eDecide = 2     '確定モード
        eDisp = 3       '参照モード
    End Enum

    ''' <summary>
    ''' Result codes run from 0 to 7. eNormal is 0, so an unassigned variable of this type reads as
    ''' a normal end.
    ''' </summary>
    Private Enum enEndCode As Integer
        eNormal = 0         '正常終了
        eAbnormal = 1       '異常終了
        eCancel = 2         'ユーザーキャンセル
        eHenkouKoufu = 3    '申請後の交付申請回数変更前レコード
        eOtherApply = 4     '他区分申請
        eAfterApply = 5     '申請後
        eJisseki = 6        'データ大きすぎ
        eCsvDataError = 7   'CSVフォーマット不正
    End Enum

#End Region

End Class
