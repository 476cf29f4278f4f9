' Builds the SQL text this form runs against an SQLite database for individual grant totals,
' confirmation records, results records and prior-year payment records; each method only returns a
' string and never executes it. Every method except the max-SEQ query reads the shared clsDefine
' values (prefecture, school type, school code, course, processing year, user ID), so those must
' be set before any statement is built. Most methods splice values straight into the text as
' literals. The two prior-year insert and delete builders instead emit named placeholders and fill
' a caller-owned dictionary that must be bound when the statement runs. Timestamps come from
' SQLite's datetime('now','localtime'), so they are taken on the database side when the statement
' executes.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

#Region " SQL発行処理用クラス「frmPRPR010001」"

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    個人交付合計情報を検索する為のSQL発行処理。
    '''    
    ''' </remarks>
    '''********************************************************************************

    Private Function CreateSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String

        ' The Catch in this and the other builders only rethrows, so any exception raised while
        ' building reaches the caller; nothing is logged or replaced here.
        Try
            Dim sb As New System.Text.StringBuilder

            ''**************************************************
            '' SELECT
            ''**************************************************
            sb.AppendLine("SELECT ")
            ' Only the grant-total columns are returned; T_SHINSEIINFO is joined purely to
            ' restrict rows to one school.
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")

            ''**************************************************
            '' FROM
            ''**************************************************
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            ' A grant-total row meets its application when the certification IDs are equal and its
            ' APPLY_TIMES equals the application's SERIAL_NUMBER.
            sb.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

            ''**************************************************
            '' WHERE
            ''**************************************************
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The processing year is placed inside quotes, so TARGET_YEAR is compared with a text
            ' literal rather than a number.
            sb.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            ' Logically deleted grant-total rows are dropped here; the other SELECT builders in
            ' this file do not test DELETE_FLG.
            sb.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            ' The school serial number is also quoted, e.g. iSchoolSerialNo = 37 yields
            ' SCHOOL_SERIAL_NUMBER = '37'.
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sb.AppendLine("  ) ")

            ''**************************************************
            '' ORDER BY
            ''**************************************************
            sb.AppendLine("ORDER BY ")
            ' Sorting by certification ID gives callers one predictable row order per student.
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            Return sb.ToString
        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    '''********************************************************************************
    Private Function CreateSQL_SelectKojinKoufuGokeiInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' Finds the grant-total rows for the current school scope whose issuance for the given
            ' round is in STATUS '1', reached through the individual grant and confirmation record
            ' tables.
            sb.AppendLine(" SELECT ")
            sb.AppendLine("     T_KOJINKOUFUGOKEIINFO.* ")
            sb.AppendLine(" FROM ")
            ' T_KOJINKOUFUINFO drives the joins, but only T_KOJINKOUFUGOKEIINFO columns are
            ' selected.
            sb.AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sb.AppendLine(" INNER JOIN ")
            sb.AppendLine("     T_KAKUTEIRECORD")
            sb.AppendLine(" ON ")
            ' The confirmation record is matched by certification ID and year, with its
            ' SERIAL_NUMBER equal to the grant's APPLY_TIMES.
            sb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sb.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
            sb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sb.AppendLine(" ")
            sb.AppendLine(" INNER JOIN ")
            sb.AppendLine("     T_KOUFUINFO")
            sb.AppendLine(" ON ")
            ' From the confirmation record, the issuance row is reached by school type, school ID,
            ' course, year and the record's own APPLY_TIMES. Records written by
            ' CreateSQL_InsertKakuteiRecord carry APPLY_TIMES 0, so they meet only issuance rows
            ' whose APPLY_TIMES is 0.
            sb.AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
            sb.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
            sb.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
            sb.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
            sb.AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")
            sb.AppendLine(" ")
            sb.AppendLine(" INNER JOIN ")
            sb.AppendLine("     T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine(" ON ")
            ' The grant-total row must share certification ID, year and APPLY_TIMES with the grant
            ' row, so each grant row contributes its own total.
            sb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID   = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")
            sb.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR        = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR ")
            sb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES        = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES ")
            sb.AppendLine(" ")
            sb.AppendLine(" WHERE ")
            ' The issuance table is narrowed to the current prefecture, school, course and
            ' processing year, each compared as a quoted text literal.
            sb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            sb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            sb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            sb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            sb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            ' p_intApplyTimes is appended unquoted, so APPLY_TIMES is compared as a number; a
            ' value of 2 yields "APPLY_TIMES =  2".
            sb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)
            sb.AppendLine(" ORDER BY ")
            ' Rows come back in certification ID order, matching
            ' CreateSQL_SelectKojinKoufuGokeiInfo.
            sb.AppendLine("     T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function


    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    個人交付合計情報を登録するSQL発行処理。
    '''    
    ''' </remarks>
    '''********************************************************************************

    Private Function CreateSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ''**************************************************
            '' INSERT
            ''**************************************************
            sb.AppendLine("INSERT INTO ")
            ' The column list and the VALUES list below are positional, so any column added or
            ' removed here needs a matching value at the same position.
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")                              ' 認定ID（文字列）
            sb.AppendLine(" , TARGET_YEAR ")                                   '	対象年度（文字列）
            sb.AppendLine(" , APPLY_TIMES ")                                   '	申請回数（数値）
            sb.AppendLine(" , CREATE_DATE ")                                   '	作成日付（文字列）
            sb.AppendLine(" , CREATE_USER_ID ")                                '	作成者ＩＤ（文字列）
            sb.AppendLine(" , UPDATE_DATE ")                                   '	更新日付（文字列）
            sb.AppendLine(" , UPDATE_USER_ID ")                                '	更新者ＩＤ（文字列）
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SUM_1 ")
            sb.AppendLine(" , SUM_2 ")
            sb.AppendLine(" , SUM_3 ")
            sb.AppendLine(" , SUM_4 ")
            sb.AppendLine(" , SUM_5 ")
            sb.AppendLine(" , SUM_6 ")
            sb.AppendLine(" , SUM_7 ")
            sb.AppendLine(" , SUM_8 ")
            sb.AppendLine(" , SUM_9 ")
            sb.AppendLine(" , SUM_10 ")
            sb.AppendLine(" , SUM_11 ")
            sb.AppendLine(" , SUM_12 ")
            sb.AppendLine(" , DECIDE_SUM ")
            sb.AppendLine(" ) ")


            ''**************************************************
            '' VALUES
            ''**************************************************
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' Certification ID and year come from the supplied row, passed through
            ' clsDBCommon.RpKg and wrapped in quotes; a missing column name in the DataRow makes
            ' the indexer throw before any SQL is returned.
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")  ' 認定ID（文字列）
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")   '	対象年度（文字列）
            ' APPLY_TIMES comes from the iApplyTimes argument and is written unquoted; no
            ' APPLY_TIMES value is read from the row.
            sb.AppendLine(" ,  " & iApplyTimes)
            ' Created and updated times are both evaluated by SQLite when the INSERT runs, so one
            ' insert stores the same local time in both columns.
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                               ' 作成日付（文字列）
            ' The creator and updater are both the current clsDefine user ID.
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")            '	作成者ＩＤ（文字列）
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                               ' 更新日付（文字列）
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")            '	更新者ＩＤ（文字列）
            sb.AppendLine(" , '0' ")                                       '	削除フラグ（数値）
            ' SUM_1 to SUM_12 and DECIDE_SUM are each converted by clsCommon.funcCnvToDBData and
            ' appended without quotes, so that converter's output has to be a complete SQL
            ' literal.
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            sb.AppendLine(" ) ")

            Return sb.ToString
        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    個人交付合計情報を削除するSQL発行処理
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' DELETE
            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The row is identified by certification ID, processing year and APPLY_TIMES, the
            ' three keys the insert above writes. The year here comes from clsDefine, while the
            ' insert takes it from the row, so the two line up only when the row's TARGET_YEAR
            ' equals the processing year.
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function


    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    確定レコードに使用するシリアルナンバーの取得に関するSQL発行処理。
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_SelectKakuteiRecord_GetMaxSeq() As String

        Try
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("SELECT ")
            ' MAX over all of T_KAKUTEIRECORD, with no school or year filter; IFNULL turns the
            ' NULL of an empty table into 0, so SEQ_MAX is always a number, e.g. 0 when empty or 5
            ' when the highest SEQ is 5.
            sb.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KAKUTEIRECORD")
            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    確定レコードの登録に関するSQL発行処理。
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_InsertKakuteiRecord(ByVal iSeq As Integer,
                                                ByVal strCerId As String, _
                                                ByVal iSerialNo As Integer) As String
        Try
            Dim sb As New System.Text.StringBuilder

            ''**************************************************
            '' INSERT
            ''**************************************************
            sb.AppendLine("INSERT INTO ")
            ' Writes one confirmation record for a certification ID under the current school,
            ' course and year; SEQ is whatever the caller supplies and is not checked for
            ' uniqueness here.
            sb.AppendLine("  T_KAKUTEIRECORD")
            sb.AppendLine("(")
            sb.AppendLine("   SEQ ")                         ' SEQ（数値）
            sb.AppendLine(" , CREATE_DATE ")                 '	作成日付（文字列）
            sb.AppendLine(" , CREATE_USER_ID ")              '	作成者ＩＤ（文字列）
            sb.AppendLine(" , UPDATE_DATE ")                 '	更新日付（文字列）
            sb.AppendLine(" , UPDATE_USER_ID ")              '	更新者ＩＤ（文字列）
            sb.AppendLine(" , DELETE_FLG ")                  '	削除フラグ（数値）
            sb.AppendLine(" , DECIDE_KUBUN ")                '	確定区分（文字列）
            sb.AppendLine(" , SCHOOL_SYU ")                  '	学校種（文字列）
            sb.AppendLine(" , SCHOOL_ID ")                   '	学校ＩＤ（文字列）
            sb.AppendLine(" , COURSE ")                      '	課程（文字列）
            sb.AppendLine(" , CERTIFICATION_ID ")            ' 認定ID（文字列）
            sb.AppendLine(" , SERIAL_NUMBER ")               '	通し番号（数値）
            sb.AppendLine(" , APPLY_KUBUN ")                 '	申請区分（文字列）
            sb.AppendLine(" , TARGET_YEAR ")                 ' 対象年度（文字列）
            sb.AppendLine(" , APPLY_TIMES ")                 '	申請回数（数値）
            sb.AppendLine(" , DECIDE_FLAG ")                 '	確定フラグ（数値）
            sb.AppendLine(" ) ")

            ''**************************************************
            '' VALUES
            ''**************************************************
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' iSeq is appended unquoted as the numeric SEQ.
            sb.AppendLine("    " & iSeq)                                   ' SEQ（数値）
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                                   ' 作成日付（文字列）
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")            '	作成者ＩＤ（文字列）
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                                   ' 更新日付（文字列）
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")            '	更新者ＩＤ（文字列）
            sb.AppendLine(" , 0 ")                                         '	削除フラグ（数値）
            ' Decision category and application category are both the fixed text '10'.
            sb.AppendLine(" , '10' ")                                      ' 確定区分（文字列）
            sb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")         '	学校種（文字列）
            sb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")        '	学校ＩＤ（文字列）
            ' The school type, school ID and course come from clsDefine, the same three values
            ' CreateSQL_DeleteKakuteiRecord filters on.
            sb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")      ' 課程ＩＤ（文字列）
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")      ' 認定ＩＤ（文字列）
            ' iSerialNo becomes SERIAL_NUMBER, which CreateSQL_SelectKojinKoufuGokeiInfo_Decide
            ' compares with the individual grant's APPLY_TIMES.
            sb.AppendLine(" ,  " & iSerialNo)                              ' 通し番号（数値）
            sb.AppendLine(" , '10' ")                                      '	申請区分（文字列）
            sb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")        ' 対象年度（文字列）
            ' APPLY_TIMES is always written as 0, whatever round the serial number refers to.
            sb.AppendLine(" , 0 ")                                         '	申請回数（数値）
            ' The decision flag is written as the quoted '1'.
            sb.AppendLine(" , '1' ")                                       '	確定フラグ（数値）
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try
    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    確定レコードを削除するSQL発行処理を行います。
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' DELETE
            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KAKUTEIRECORD")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' Removes the confirmation records matching certification ID and serial number within
            ' the current school, course and year. SEQ is not part of the key, so every matching
            ' record is deleted, whatever its SEQ.
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "')")
            sb.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ")")
            sb.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
            sb.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
            sb.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")
            ' The year is converted with ToString before quoting, which yields the same text as
            ' the implicit conversion used elsewhere in this file.
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "') ")
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try
    End Function


    '確定時最大申請回数取得用
    Private Function CreateSQL_SelectKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        Dim cMySql As String

        Try

            ' Built by plain string concatenation with vbCrLf rather than a StringBuilder, but the
            ' result is the same kind of multi-line SQL text.
            cMySql = " SELECT * " & vbCrLf
            cMySql += " FROM " & vbCrLf
            cMySql += "  T_KOUFUINFO" & vbCrLf
            cMySql += " WHERE " & vbCrLf
            cMySql += "     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'" & vbCrLf
            cMySql += " AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'" & vbCrLf
            cMySql += " AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'" & vbCrLf
            cMySql += " AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'" & vbCrLf
            cMySql += " AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'" & vbCrLf
            ' Only issuance rows in STATUS '1' for the given round and the current school scope
            ' are returned; there is no ORDER BY, so row order is whatever SQLite produces.
            cMySql += " AND T_KOUFUINFO.STATUS      = '1'" & vbCrLf
            cMySql += " AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes & vbCrLf

            Return cMySql

        Catch Exp As Exception
            '例外をスロー
            Throw

        Finally

        End Try
    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    実績情報を検索する為のSQL発行処理
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_SelectJissekiInfo() As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' Returns every results row for the current prefecture, school, course and processing
            ' year, with no DELETE_FLG filter and no ordering.
            sb.AppendLine("SELECT ")
            sb.AppendLine(" T_JISSEIKIINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JISSEIKIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("     T_JISSEIKIINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND T_JISSEIKIINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "'")
            sb.AppendLine(" AND T_JISSEIKIINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "'")
            sb.AppendLine(" AND T_JISSEIKIINFO.COURSE = '" & clsDefine._strSchoolCource & "'")
            sb.AppendLine(" AND T_JISSEIKIINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    '''********************************************************************************
    Private Function CreateSQL_InsertJissekiInfo(ByVal drData As DataRow) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ''**************************************************
            '' INSERT
            ''**************************************************
            sb.AppendLine("INSERT INTO ")
            ' Inserts one results row whose five identifying keys come entirely from clsDefine, so
            ' the DataRow supplies only document number, decision day, student count and amount.
            sb.AppendLine("  T_JISSEIKIINFO")
            sb.AppendLine("(")
            ' 確定識別キー
            sb.AppendLine("   TDFK_ID ")                                              ' 都道府県コード（文字列）
            sb.AppendLine(" , SCHOOL_SYU ")                                           '	学校種（文字列）
            sb.AppendLine(" , SCHOOL_ID ")                                            '	学校ＩＤ（文字列）
            sb.AppendLine(" , COURSE ")                                               '	課程（文字列）
            sb.AppendLine(" , TARGET_YEAR ")                                          ' 対象年度（文字列）
            ' 一般事項
            sb.AppendLine(" , CREATE_DATE ")                                          ' 作成日時（日時）
            sb.AppendLine(" , CREATE_USER_ID ")                                       '	作成者ＩＤ（文字列）
            sb.AppendLine(" , UPDATE_DATE ")                                          ' 更新日時（日時）
            sb.AppendLine(" , UPDATE_USER_ID ")                                       '	更新者ＩＤ（文字列）
            sb.AppendLine(" , DELETE_FLG ")                                           '	削除フラグ（数値）
            sb.AppendLine(" , BUNSYO_NO ")                                            '	文書番号（文字列）
            sb.AppendLine(" , DECIDE_DAY ")                                           ' 確定日時（日時）
            sb.AppendLine(" , STATUS ")                                               '	状態（文字列（１、１０））
            sb.AppendLine(" , STUDENT_CNT ")                                          ' 生徒数（数値）
            sb.AppendLine(" , JISSEIKI_AMOUNT ")                                      '	実績期交付金額（数値）
            sb.AppendLine(" ) ")

            ''**************************************************
            '' VALUES
            ''**************************************************
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' 確定識別キー
            sb.AppendLine("   '" & clsDefine._strTDFKCode & "' ")                                         ' 都道府県コード（文字列）
            sb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")                                      '	学校種（文字列）
            sb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")                                     '	学校ＩＤ（文字列）
            sb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")                                   '	課程（文字列）
            sb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")                                     ' 対象年度（文字列）
            ' 一般事項
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                                     ' 作成日時（日時）
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")                                         ' 作成者ＩＤ（文字列）
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")                                     ' 更新日時（日時）
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")                                         ' 更新者ＩＤ（文字列）
            ' DELETE_FLG is written as the number 0.
            sb.AppendLine(" , 0 ")                                                                      '	削除フラグ（数値）
            ' The document number is read from the row, passed through clsDBCommon.RpKg and
            ' quoted; this line joins strings with + rather than &.
            sb.AppendLine(" , '" + clsDBCommon.RpKg(drData("BUNSYO_NO").ToString) + "' ")               '	文書番号（文字列）
            ' DECIDE_DAY is converted with CDate, reduced to yyyy/MM/dd so any time of day is
            ' dropped, then handed to clsCommon.funcCnvDateToDBDate; a value CDate cannot convert
            ' throws here.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(drData("DECIDE_DAY")), "yyyy/MM/dd")))  ' 確定日時（日時）
            ' STATUS is always written as '1', even though the column comment lists other codes.
            sb.AppendLine(" , '1' ")                                                                                 '	状態（文字列（１、２、１０））
            ' Student count and amount are converted by clsCommon.funcCnvToDBData and appended
            ' unquoted.
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("STUDENT_CNT")))                   ' 生徒数（数値）
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("JISSEIKI_AMOUNT")))               '	実績期交付金額（数値）
            sb.AppendLine(" ) ")

            Return sb.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    '''********************************************************************************
    Private Function CreateSQL_DeleteJissekiInfo() As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' DELETE
            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_JISSEIKIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' Deletes every results row for the current prefecture, school, course and year, i.e.
            ' all rows that CreateSQL_SelectJissekiInfo would return.
            sb.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine("  ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''   SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <remarks>
    '''    
    '''    その年度の過年度支給情報を取得する為のＳＱＬを生成します。
    '''    
    ''' </remarks>
    '''********************************************************************************
    Private Function CreateSQL_SelectKanendoSikyuInfo() As String

        Try
            Dim sb As New System.Text.StringBuilder

            ''**************************************************
            '' SELECT
            ''**************************************************
            sb.AppendLine("SELECT ")
            sb.AppendLine(" T_KANENDO_SIKYU_INFO.* ")


            ''**************************************************
            '' FROM
            ''**************************************************
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KANENDO_SIKYU_INFO")

            ''**************************************************
            '' WHERE
            ''**************************************************
            sb.AppendLine("WHERE ")
            sb.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "'")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "'")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE = '" & clsDefine._strSchoolCource & "'")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            ' Only rows with APPLY_TIMES 0 are read, which is the only APPLY_TIMES value
            ' CreateSQL_InsertKanendoSikyuInfo writes.
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES = 0")

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function

    '''********************************************************************************
    ''' <summary>
    '''  SQL発行処理用クラス「frmPRPR010001」
    ''' </summary>
    ''' <param name="p_intApplyTimes">申請回数</param>
    '''********************************************************************************
    Private Function CreateSQL_SelectKanendoSikyuInfo_Decide(ByVal p_intApplyTimes As Integer) As String

        Try
            Dim sb As New System.Text.StringBuilder

            ' Returns prior-year payment rows that have a STATUS '1' issuance row for the given
            ' round in the current school scope.
            sb.AppendLine(" SELECT ")
            sb.AppendLine("     T_KANENDO_SIKYU_INFO.* ")
            sb.AppendLine(" FROM ")
            sb.AppendLine("     T_KANENDO_SIKYU_INFO")
            sb.AppendLine(" INNER JOIN ")
            sb.AppendLine("     T_KOUFUINFO")
            sb.AppendLine(" ON ")
            ' The payment and issuance rows must match on all six keys, including APPLY_TIMES, so
            ' only payment rows of the requested round can appear.
            sb.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID        = T_KOUFUINFO.TDFK_ID ")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU     = T_KOUFUINFO.SCHOOL_SYU ")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID      = T_KOUFUINFO.SCHOOL_ID ")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE         = T_KOUFUINFO.COURSE ")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR    = T_KOUFUINFO.TARGET_YEAR ")
            sb.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES    = T_KOUFUINFO.APPLY_TIMES ")
            sb.AppendLine(" ")
            sb.AppendLine(" WHERE ")
            sb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            sb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            sb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            sb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            sb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            sb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            ' p_intApplyTimes is appended unquoted as a number; 0 selects the same rows as
            ' CreateSQL_SelectKanendoSikyuInfo, provided a matching STATUS '1' issuance row
            ' exists.
            sb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)

            Return sb.ToString

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' 年度給与情報を登録するSQL文を生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow, ByRef dicParam As Dictionary(Of String, Object)) As String

        Try

            Dim _sbSQL As New System.Text.StringBuilder

            ' Unlike most builders here, this one leaves values as named placeholders; the
            ' returned text is only usable when executed with the entries written into dicParam.
            _sbSQL.AppendLine("INSERT INTO ")
            _sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine("(")
            _sbSQL.AppendLine("   TDFK_ID ")
            _sbSQL.AppendLine(" , SCHOOL_SYU ")
            _sbSQL.AppendLine(" , SCHOOL_ID ")
            _sbSQL.AppendLine(" , COURSE ")
            _sbSQL.AppendLine(" , TARGET_YEAR ")
            _sbSQL.AppendLine(" , APPLY_TIMES ")
            _sbSQL.AppendLine(" , CREATE_DATE ")
            _sbSQL.AppendLine(" , CREATE_USER_ID ")
            _sbSQL.AppendLine(" , UPDATE_DATE ")
            _sbSQL.AppendLine(" , UPDATE_USER_ID ")
            _sbSQL.AppendLine(" , DELETE_FLG ")
            _sbSQL.AppendLine(" , APPLY_KINGAKU ")
            _sbSQL.AppendLine(" , DECIDE_KINGAKU ")
            _sbSQL.AppendLine(" , BIKOU ")

            _sbSQL.AppendLine(" ) ")
            _sbSQL.AppendLine("VALUES ")
            _sbSQL.AppendLine(" ( ")
            ' The placeholders' order must follow the column list above; APPLY_TIMES and both
            ' timestamps are literals, so they have no dictionary entry.
            _sbSQL.AppendLine("   @TDFK_ID ")
            _sbSQL.AppendLine(" , @SCHOOL_SYU ")

            _sbSQL.AppendLine(" , @SCHOOL_ID ")

            _sbSQL.AppendLine(" , @COURSE ")

            _sbSQL.AppendLine(" , @TARGET_YEAR ")
            ' APPLY_TIMES is fixed at 0, which is the value the select and delete builders for
            ' this table filter on.
            _sbSQL.AppendLine(" , 0")
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            ' @USER_ID appears twice in the statement but needs only one dictionary entry.
            _sbSQL.AppendLine(" , @USER_ID ")
            _sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            _sbSQL.AppendLine(" , @USER_ID ")
            '削除フラグは常に0でインポート
            _sbSQL.AppendLine(" , 0")
            _sbSQL.AppendLine(" , @APPLY_KINGAKU ")
            _sbSQL.AppendLine(" , @DECIDE_KINGAKU ")
            _sbSQL.AppendLine(" , @BIKOU ")

            _sbSQL.AppendLine(" ) ")

            ' Assigning through the Dictionary indexer adds each key or replaces an existing
            ' value, so the same dictionary can be reused across calls without a duplicate-key
            ' error.
            dicParam("@TDFK_ID") = clsDefine._strTDFKCode
            dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
            dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode
            dicParam("@COURSE") = clsDefine._strSchoolCource
            ' The year is stored as its string form, matching how TARGET_YEAR is compared as text
            ' elsewhere in this file.
            dicParam("@TARGET_YEAR") = clsDefine._intShoriNendo.ToString
            dicParam("@USER_ID") = clsDefine._strUserID
            ' The two amounts are passed on as the row's raw column objects, so whatever type and
            ' null value the row holds goes to the parameter binder unchanged.
            dicParam("@APPLY_KINGAKU") = drData("APPLY_KINGAKU")
            dicParam("@DECIDE_KINGAKU") = drData("DECIDE_KINGAKU")
            ' BIKOU is converted with ToString, so it is always bound as a string.
            dicParam("@BIKOU") = drData("BIKOU").ToString()

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

    ''' <summary>
    ''' 年度給与情報テーブルを削除するSQL生成
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKanendoSikyuInfo(ByRef dicParam As Dictionary(Of String, Object)) As String

        Try
            Dim _sbSQL As New System.Text.StringBuilder

            _sbSQL.AppendLine("DELETE FROM ")
            _sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            _sbSQL.AppendLine("WHERE ")
            ' Uses the same placeholder names as CreateSQL_InsertKanendoSikyuInfo, so running this
            ' delete and then that insert with one dictionary rewrites the same keys; APPLY_TIMES
            ' is fixed at 0, so rows for other rounds are never deleted.
            _sbSQL.AppendLine("     TDFK_ID = @TDFK_ID ")
            _sbSQL.AppendLine("     AND SCHOOL_SYU = @SCHOOL_SYU ")
            _sbSQL.AppendLine("     AND SCHOOL_ID = @SCHOOL_ID ")
            _sbSQL.AppendLine("     AND COURSE = @COURSE ")
            _sbSQL.AppendLine("     AND TARGET_YEAR = @TARGET_YEAR ")
            _sbSQL.AppendLine("     AND APPLY_TIMES = 0")

            ' Only the five key entries are set here; any other entries already in dicParam, such
            ' as @USER_ID from an earlier insert, are left as they are.
            dicParam("@TDFK_ID") = clsDefine._strTDFKCode
            dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
            dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode
            dicParam("@COURSE") = clsDefine._strSchoolCource
            dicParam("@TARGET_YEAR") = clsDefine._intShoriNendo.ToString

            Return _sbSQL.ToString()

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Function

#End Region

End Class
