' Builds SQL text and runs lookups for the qualification notice confirmation form. Every query is
' scoped to the school chosen on the form: prefecture, school type, school, course and processing
' year, all read from form fields. DataSearch opens one connection per call and fills the base
' ledger table first. Only when that table has rows does it run the four dependent SELECTs, which
' share one join chain and WHERE block and differ only in the table they return and how they sort.
' The count checks open their own connections, read one COUNT value and turn it into a Boolean.
' Every embedded text value passes through ToSqlText, and the optional bDisp flag is passed from
' DataSearch into each builder.
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

#End Region

#Region "プロパティー変数"

#End Region

#Region "データ取得"

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     資格者代行申請するデータのSQL文作成</summary>
    ''' <param name="bDisp">申請番号条件追加</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <create>2015/11/19 キャリア対応</create>
    ''' <update></update>
    ''' -------------------------------------------------------------------------------
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String

        ' The Finally block writes the end trace entry on both the success path and the exception
        ' path, so start and end entries always come in pairs in the log.
        Try
            'ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_JksDataSearch：開始")

            Dim sbSelect As New System.Text.StringBuilder

            ' The result carries every SYUNYU column plus the base row's ROWID under the alias
            ' ROW_ID, the same extra column that the other three builders add to their own
            ' results.
            sbSelect.AppendLine("select ")

            '---> 2015/11/19 キャリア対応 START
            sbSelect.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            '<--- 2015/11/19 キャリア対応 END

            sbSelect.AppendLine("from ")
            ' Each join is wrapped in its own parentheses, so every step adds one table onto the
            ' result of the previous step: base, then application alias 1, then application alias
            ' 2, then SYUNYU, then T_STATE_MANAGE.
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ( ")
            sbSelect.AppendLine("      ( ")
            sbSelect.AppendLine("        T_JKSDAITYO_BASE ")
            sbSelect.AppendLine("          INNER JOIN ")
            ' T_SHINSEIINFO is joined twice under two aliases, so one base row can be matched
            ' against two different application rows of the same certification at once; the WHERE
            ' block later gives each alias its own APPLY_KUBUN.
            sbSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSelect.AppendLine("      ) ")
            sbSelect.AppendLine("        INNER JOIN ")
            sbSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSelect.AppendLine("        ON ")
            sbSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSelect.AppendLine("    ) ")
            sbSelect.AppendLine("      INNER JOIN ")
            sbSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSelect.AppendLine("      ON ")
            ' SYUNYU rows attach only through alias 2, keyed on both certification ID and serial
            ' number, so each returned income row belongs to that specific application and not to
            ' any other application of the certification.
            sbSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_STATE_MANAGE ")
            sbSelect.AppendLine("    ON ")
            ' Both application aliases must carry the same SCHOOL_SERIAL_NUMBER, equal to the
            ' state-management row's SERIAL_NUMBER; a pair of applications filed under different
            ' school serial numbers yields no row.
            sbSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine(" ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            ' Each text value is quoted and passed through ToSqlText first, so a code such as A'B
            ' is emitted as 'A''B'. A Nothing field becomes '', which then matches only
            ' empty-string column values.
            sbSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & ToSqlText(_strTDFKCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & ToSqlText(_strSchoolShu) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & ToSqlText(_strSchoolCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & ToSqlText(_strSchoolCource) & "')")
            ' The processing year is converted with CStr and compared as quoted text; it skips
            ' ToSqlText because it is numeric.
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With bDisp True, one more condition ties the state-management row to the form's
            ' current application number; for example, an iSinseiNo of 5 adds SERIAL_NUMBER='5'.
            ' With bDisp False, every application under the selected school and year qualifies.
            If bDisp = True Then
                sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            ' Both aliases must have STATUS '3', with alias 1 restricted to APPLY_KUBUN '01' and
            ' alias 2 to '04'. A base row therefore appears only when one application of each kind
            ' exists for it.
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")

            ' Only base rows whose CREDIT_FLAG is '0' pass; all other base rows are dropped from
            ' this result.
            sbSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            ' Sorting by REGISTER_ID puts rows in the same order as the other builders' results,
            ' whose first sort key is also REGISTER_ID.
            sbSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            Return sbSelect.ToString
        Catch ex As Exception
            ' Exceptions are passed up unchanged; this builder only adds trace logging around the
            ' build.
            Throw (ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

    ''' <summary>
    ''' Returns the same join chain and filters as the income query, then adds T_JKSDAITYO_STATE and
    ''' returns its columns with ROW_ID, for filling the STATE table in DataSearch.
    ''' </summary>
    Private Function Search_JksDaityo_State(Optional ByVal bDisp As Boolean = False) As String

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_State：開始")

            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("select ")

            '---> 2015/11/19 キャリア対応 START
            sbSelect.AppendLine("  T_JKSDAITYO_STATE.* ")
            sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            '<--- 2015/11/19 キャリア対応 END

            sbSelect.AppendLine("from ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ( ")
            sbSelect.AppendLine("      ( ")
            sbSelect.AppendLine("        T_JKSDAITYO_BASE ")
            sbSelect.AppendLine("          INNER JOIN ")
            sbSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSelect.AppendLine("      ) ")
            sbSelect.AppendLine("        INNER JOIN ")
            sbSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSelect.AppendLine("        ON ")
            sbSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSelect.AppendLine("    ) ")
            sbSelect.AppendLine("      INNER JOIN ")
            sbSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSelect.AppendLine("      ON ")
            sbSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_STATE_MANAGE ")
            sbSelect.AppendLine("    ON ")
            sbSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("    ) ")
            ' Because this is a LEFT JOIN, a base row with no STATE record still comes back once,
            ' with all T_JKSDAITYO_STATE columns null but ROW_ID filled. A base row with several
            ' STATE records comes back once per record.
            sbSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_STATE ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSelect.AppendLine(" ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & ToSqlText(_strTDFKCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & ToSqlText(_strSchoolShu) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & ToSqlText(_strSchoolCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & ToSqlText(_strSchoolCource) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            If bDisp = True Then
                sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")

            sbSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            ' The second sort key orders each register's STATE rows by their TARGET_YEAR; rows
            ' produced by the LEFT JOIN with a null year sort according to the database's null
            ' ordering.
            sbSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            Return sbSelect.ToString
        Catch ex As Exception
            Throw (ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_State：終了")
        End Try

    End Function

    ''' <summary>
    ''' Same structure as Search_JksDaityo_State, but it reads T_JKSDAITYO_KASAN and feeds the KASAN
    ''' table in DataSearch.
    ''' </summary>
    Private Function Search_JksDaityo_Kasan(Optional ByVal bDisp As Boolean = False) As String

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_Kasan：開始")

            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("select ")

            '---> 2015/11/19 キャリア対応 START
            sbSelect.AppendLine("  T_JKSDAITYO_KASAN.* ")
            sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            '<--- 2015/11/19 キャリア対応 END

            sbSelect.AppendLine("from ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ( ")
            sbSelect.AppendLine("      ( ")
            sbSelect.AppendLine("        T_JKSDAITYO_BASE ")
            sbSelect.AppendLine("          INNER JOIN ")
            sbSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSelect.AppendLine("      ) ")
            sbSelect.AppendLine("        INNER JOIN ")
            sbSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSelect.AppendLine("        ON ")
            sbSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSelect.AppendLine("    ) ")
            sbSelect.AppendLine("      INNER JOIN ")
            sbSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSelect.AppendLine("      ON ")
            sbSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_STATE_MANAGE ")
            sbSelect.AppendLine("    ON ")
            sbSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("    ) ")
            ' As with the STATE query, base rows lacking KASAN records still appear once, with
            ' null KASAN columns, so the row count never falls below that of the inner-joined
            ' part.
            sbSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_KASAN ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            sbSelect.AppendLine(" ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & ToSqlText(_strTDFKCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & ToSqlText(_strSchoolShu) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & ToSqlText(_strSchoolCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & ToSqlText(_strSchoolCource) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            If bDisp = True Then
                sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")

            sbSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            ' Within each REGISTER_ID, KASAN rows come out in TARGET_YEAR order.
            sbSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return sbSelect.ToString
        Catch ex As Exception
            Throw (ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_Kasan：終了")
        End Try

    End Function

    ''' <summary>
    ''' Same structure again, this time reading T_JKSDAITYO_DETAIL for the DETAIL table filled by
    ''' DataSearch.
    ''' </summary>
    Private Function Search_JksDaityo_Detail(Optional ByVal bDisp As Boolean = False) As String

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_Detail：開始")

            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("select ")

            '---> 2015/11/19 キャリア対応 START
            sbSelect.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            sbSelect.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            '<--- 2015/11/19 キャリア対応 END

            sbSelect.AppendLine("from ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ( ")
            sbSelect.AppendLine("      ( ")
            sbSelect.AppendLine("        T_JKSDAITYO_BASE ")
            sbSelect.AppendLine("          INNER JOIN ")
            sbSelect.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sbSelect.AppendLine("      ) ")
            sbSelect.AppendLine("        INNER JOIN ")
            sbSelect.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sbSelect.AppendLine("        ON ")
            sbSelect.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sbSelect.AppendLine("    ) ")
            sbSelect.AppendLine("      INNER JOIN ")
            sbSelect.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sbSelect.AppendLine("      ON ")
            sbSelect.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sbSelect.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("    INNER JOIN ")
            sbSelect.AppendLine("      T_STATE_MANAGE ")
            sbSelect.AppendLine("    ON ")
            sbSelect.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSelect.AppendLine("    ) ")
            ' An outer join keeps detail-less base rows; multiple detail records per certification
            ' multiply that base row in the result.
            sbSelect.AppendLine("      LEFT JOIN T_JKSDAITYO_DETAIL ")
            sbSelect.AppendLine("          ON ")
            sbSelect.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            sbSelect.AppendLine(" ")
            sbSelect.AppendLine("WHERE ")
            sbSelect.AppendLine("  ( ")
            sbSelect.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & ToSqlText(_strTDFKCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & ToSqlText(_strSchoolShu) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & ToSqlText(_strSchoolCode) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & ToSqlText(_strSchoolCource) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "')")
            sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            If bDisp = True Then
                sbSelect.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            sbSelect.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")

            sbSelect.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            sbSelect.AppendLine("  ) ")
            sbSelect.AppendLine("ORDER BY ")
            ' Rows group by REGISTER_ID and, within it, run in the DETAIL table's TARGET_YEAR
            ' order.
            sbSelect.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return sbSelect.ToString
        Catch ex As Exception
            Throw (ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]Search_JksDaityo_Detail：終了")
        End Try

    End Function

#End Region

#Region "共通メソッド"

    '---> 2015/11/19 キャリア対応新版対応 START

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     帳票表示データを取得する。</summary>
    ''' <param name="dstData">データセット</param>
    ''' <remarks></remarks>
    ''' <create>2015/11/19 キャリア対応</create>
    ''' <update></update>
    ''' -------------------------------------------------------------------------------
    Private Sub DataSearch(ByRef dstData As DataSet, Optional ByVal bDisp As Boolean = False)

        ' Loads the five ledger tables of dstData from the school database. The same bDisp value
        ' is passed to every builder, so all five results are narrowed by the same
        ' application-number rule.
        Try
            '校種毎のDB接続オブジェクトを作成する
            Using Ssdb As New clsDBCommon

                Try
                    ' strSchoolFile selects which database this connection opens; all five Fill
                    ' calls below share this single connection.
                    Call Ssdb.Open(strSchoolFile)

                    ''SQL作成取得
                    Call Ssdb.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))
                    ' When the base query returns nothing, the four dependent tables are not
                    ' queried in this call, so they keep whatever rows they already held.
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    Else
                        ' Each dependent query is handed to Fill with its own target table; all
                        ' four use the identical WHERE block, so their rows cover the same set of
                        ' base records.
                        Call Ssdb.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))
                        Call Ssdb.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))
                        Call Ssdb.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))
                        Call Ssdb.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))
                    End If

                    ' Close runs only after every Fill succeeds; on an exception the Using block
                    ' still disposes the connection object.
                    Call Ssdb.Close()

                Catch ex As Exception
                    Throw (ex)
                End Try
            End Using

        Catch ex As Exception
            ' subException receives the form and the exception before it is rethrown, so callers
            ' still see the failure.
            Call subException(Me, ex)
            Throw (ex)
        End Try

    End Sub

    '<--- 2015/11/19 キャリア対応新版対応 END

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     申請ステータス管理データの重複を確認する
    ''' </summary>
    ''' <remarks></remarks>
    ''' <create>2015.10.14 キャリア対応</create>
    ''' <update></update>
    ''' -------------------------------------------------------------------------------
    Private Function DuplicateStateManegeSearch() As Boolean

        ' Starts True and is overwritten by the count result; it is True when no T_STATE_MANAGE
        ' row matches iSinseiNo and False when at least one does.
        Dim bHasDuplicate As Boolean = True

        Try
            '校種毎のDB接続オブジェクトを作成する
            Using Ssdb As New clsDBCommon

                Try
                    Call Ssdb.Open(strSchoolFile)
                    ' A transaction is opened around the read; on any error it is rolled back
                    ' before the exception is rethrown, and the connection is closed in Finally
                    ' either way.
                    Call Ssdb.BeginTransaction()

                    Dim dtRenban As New DataTable

                    ' CreateSQL_SearchSinseiRenban issues a bare COUNT(*), which always returns
                    ' exactly one row, so Rows(0) exists and its COUNT column holds the match
                    ' count for the school, year and serial number.
                    Call Ssdb.Fill(CreateSQL_SearchSinseiRenban(iSinseiNo), dtRenban)
                    'データテーブルに1件もなかった場合は終了。
                    If dtRenban.Rows(0).Item("COUNT") = 0 Then

                        bHasDuplicate = True

                    Else

                        '申請ステータス管理テーブルデータの重複
                        bHasDuplicate = False

                    End If


                Catch ex As Exception
                    ' Rollback precedes the rethrow so the transaction opened above does not stay
                    ' pending on this connection.
                    Call Ssdb.Rollback()
                    Throw (ex)

                Finally
                    ' Finally closes the connection on both the success and the failure path
                    ' before Using disposes it.
                    Ssdb.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw (ex)
        End Try
        Return bHasDuplicate
    End Function

    ''' <summary>
    ''' Returns True when the count query for iSinseiNo reports any matching row and False when it
    ''' reports zero, using the same connection and transaction pattern as
    ''' DuplicateStateManegeSearch.
    ''' </summary>
    Private Function DisideStateManegeSearch() As Boolean

        'true = 立ち上げるべき
        'false = 立ち上げるべきではない
        Dim bCanDisideSinsei As Boolean = True

        Try
            '校種毎のDB接続オブジェクトを作成する
            Using Ssdb As New clsDBCommon

                Try
                    Call Ssdb.Open(strSchoolFile)
                    Call Ssdb.BeginTransaction()

                    Dim dtStatu As New DataTable

                    ' The result is read from the first row's COUNT column; a non-zero value
                    ' yields True and zero yields False.
                    Call Ssdb.Fill(CreateSQL_SearchDisideSinseiRenban(iSinseiNo), dtStatu)
                    'データテーブルに1件ある場合は申請できる
                    If dtStatu.Rows(0).Item("COUNT") <> 0 Then

                        bCanDisideSinsei = True

                    Else

                        bCanDisideSinsei = False

                    End If


                Catch ex As Exception
                    ' On failure the transaction is rolled back and the exception propagates, so
                    ' no Boolean is returned.
                    Call Ssdb.Rollback()
                    Throw (ex)

                Finally
                    Ssdb.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw (ex)
        End Try
        Return bCanDisideSinsei
    End Function

    ''' <summary>
    ''' Walks the base rows already held in the form's dstData, one count query per certification.
    ''' An empty base table skips the loop and returns True.
    ''' </summary>
    Private Function StudentShinseiCheck() As Boolean

        Dim bSuccess As Boolean = True

        Try
            '校種毎のDB接続オブジェクトを作成する
            Using Ssdb As New clsDBCommon

                Try
                    Call Ssdb.Open(strSchoolFile)

                    ' This reads the form-level dstData rather than a parameter, so the base table
                    ' must already be loaded before this runs.
                    For Each drData As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        Dim dtStatu As New DataTable
                        ' Each base row's CERTIFICATION_ID is passed to
                        ' CreateSQL_SearchStudentShinsei, and a fresh DataTable receives that
                        ' row's count.
                        Call Ssdb.Fill(CreateSQL_SearchStudentShinsei(drData.Item("CERTIFICATION_ID")), dtStatu)
                        If dtStatu.Rows(0).Item("COUNT") <> 0 Then
                            ' The first certification with a non-zero count triggers warning
                            ' MSG_016 once, and the loop stops there, so later rows are not
                            ' checked.
                            Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            bSuccess = False
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    Throw (ex)
                Finally
                    Ssdb.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        ' True means no certification reported a count, or there were no base rows to check; False
        ' means the warning was already shown.
        Return bSuccess

    End Function

#End Region

#Region "SQL文作成処理"

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     STATE_MANAGEデータの件数を取得するSQL作成</summary>
    ''' <param name="serialNum">検索する申請シリアルナンバー</param>
    ''' <remarks></remarks>
    ''' <create>2015.10.14 キャリア対応</create>
    ''' <update></update>
    ''' -------------------------------------------------------------------------------
    Private Function CreateSQL_SearchSinseiRenban(ByVal serialNum As String) As String

        ' Counts T_STATE_MANAGE rows for the form's school scope, year and the given serial
        ' number; COUNT(*) guarantees a single result row even when nothing matches.
        Try
            Dim sbSelect As New System.Text.StringBuilder

            sbSelect.AppendLine("SELECT COUNT(*) AS COUNT ")
            sbSelect.AppendLine("FROM T_STATE_MANAGE ")
            sbSelect.AppendLine("WHERE TDFK_ID = '" & ToSqlText(_strTDFKCode) & "'")
            sbSelect.AppendLine(" AND SCHOOL_SYU = '" & ToSqlText(_strSchoolShu) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_ID = '" & ToSqlText(_strSchoolCode) & "' ")
            sbSelect.AppendLine(" AND COURSE = '" & ToSqlText(_strSchoolCource) & "' ")
            ' The year is concatenated directly, and the & operator converts it to text inside the
            ' quotes.
            sbSelect.AppendLine(" AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            ' serialNum is quoted like the other text values, so a number passed in is compared as
            ' text.
            sbSelect.AppendLine(" AND SERIAL_NUMBER = '" & ToSqlText(serialNum) & "' ")

            Return sbSelect.ToString

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     STATE_MANAGEデータを削除するSQL作成</summary>
    ''' <param name="serialNum">削除する申請シリアルナンバー</param>
    ''' <remarks></remarks>
    ''' <create>2015.10.14</create>
    ''' <update></update>
    ''' -------------------------------------------------------------------------------
    Private Function CreateSQL_DeleteStateManegeMax(ByVal serialNum As String) As String

        ' Builds a DELETE whose WHERE clause is identical to CreateSQL_SearchSinseiRenban's, so it
        ' removes exactly the rows that count reports for the same serial number.
        Try
            'ログ出力
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_DeleteStateManegeMax：開始")

            Dim sbSelect As New System.Text.StringBuilder

            ' Only the SQL text is produced here; running it, and any transaction around it, is
            ' left to the caller.
            sbSelect.AppendLine("DELETE ")
            sbSelect.AppendLine("FROM T_STATE_MANAGE ")
            sbSelect.AppendLine("WHERE TDFK_ID = '" & ToSqlText(_strTDFKCode) & "'")
            sbSelect.AppendLine(" AND SCHOOL_SYU = '" & ToSqlText(_strSchoolShu) & "' ")
            sbSelect.AppendLine(" AND SCHOOL_ID = '" & ToSqlText(_strSchoolCode) & "' ")
            sbSelect.AppendLine(" AND COURSE = '" & ToSqlText(_strSchoolCource) & "' ")
            sbSelect.AppendLine(" AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            sbSelect.AppendLine(" AND SERIAL_NUMBER = '" & ToSqlText(serialNum) & "' ")
            Return sbSelect.ToString

        Catch ex As Exception
            Throw (ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_DeleteStateManegeMax：終了")
        End Try

    End Function

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     SQL文字列リテラル内に埋め込む値の単一引用符を重ねる</summary>
    ''' -------------------------------------------------------------------------------
    Private Function ToSqlText(ByVal value As String) As String
        ' Nothing is mapped to an empty string so callers can concatenate the result without a
        ' null check.
        If value Is Nothing Then
            Return String.Empty
        End If
        ' Doubling each single quote keeps the value inside the surrounding literal; for example,
        ' AB'C becomes AB''C, and text without quotes is returned unchanged.
        Return value.Replace("'", "''")
    End Function

#End Region

End Class
