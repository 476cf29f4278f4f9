' Loads the applicant work tables for the current processing year into a DataSet and gives each
' base row a STATUS code. WorkDataSearch clears five tables and fills the base table first. Only
' if base rows come back does it fill the income, state, kasan and detail tables. It then walks
' the base rows by position: CalcData sets STATUS to 1 or 3 from an income-limit lookup, or leaves
' it at 0, and a guardian check can raise it to 4. The two duplicate checks mark rows with 2, and
' the button handler asks for confirmation before exporting. The methods share the form-level
' dstData, strSchoolFile and clsDefine values.
Option Explicit On

Imports System.Data

Partial Public Class frmSCRA010001
    Inherits Form
    '=========================================================
    'クラス名　：frmSCRA010001
    '
    '機能      ：受給資格申請－作業用データ登録
    '
    '　更新履歴：2019/10/24　初　版
    '
    '=========================================================
    '定数定義

    'Workデーター

    '学校情報データファイル

    '各種コード用区分定数定義
    '　申請しない人(希望しない人)
    '収入
    'ベース
    '就学状況
    '加算調書
    '収支計算書

#Region "Workデータより取得データSQL作成(CreateSQ1_JksBaseSinseiData_WorkSearch)"

    ''' <summary>
    ''' Builds the query whose rows seed the base table. The inner join keeps only base rows that
    ''' have an income row. CREDIT_FLAG '0' and the START_DT range limit the rows to the processing
    ''' year named by clsDefine._intShoriNendo.
    ''' </summary>
    Private Function CreateSQL_JksBaseSinseiData_WorkSearch() As String
        '----------------------------------------------------------------------
        ' 機能　： Workデータのベース及び、収入テーブルから情報を取得する
        '　戻値： 検索用SQL文(string)
        '----------------------------------------------------------------------

        Dim strSQL As Text.StringBuilder

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_BASE.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' Every fetched row starts with STATUS '0'. CalcData, WorkDataSearch and the duplicate
            ' checks later overwrite it with 1, 2, 3 or 4, and a row that none of them touches
            ' keeps 0.
            strSQL.AppendLine("  ,'0' AS STATUS ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("      W_JKSDAITYO_BASE ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("      W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE  W_JKSDAITYO_BASE.CREDIT_FLAG = '0' ")
            ' The range bounds come from funcStartDay and funcEndDay for the processing year. They
            ' are turned into literals by funcCnvDateToDBDate and pasted into the text, so that
            ' function's output must be valid date syntax for the database opened from
            ' strSchoolFile.
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            ' This FROM, WHERE and ORDER BY must stay identical to the income query.
            ' WorkDataSearch and CalcData read row i of the base table and row i of the income
            ' table as the same applicant.
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：終了")

        End Try

    End Function

#End Region

#Region "Workデータより取得データSQL作成(CreateSQ1_JksSyuSinseiData_WorkSearch)"

    ''' <summary>
    ''' Returns income columns plus the base table's ROWID as ROW_ID. CalcData can then look up
    ''' income rows by the same ROW_ID that the base table carries.
    ''' </summary>
    Private Function CreateSQL_JksSyuSinseiData_WorkSearch() As String
        '----------------------------------------------------------------------
        ' 機能　： Workデータのベース及び、収入テーブルから情報を取得する
        '　戻値： 検索用SQL文(string)
        '----------------------------------------------------------------------

        Dim strSQL As Text.StringBuilder

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_SYUNYU.* ")
            strSQL.AppendLine("  ,  W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("      W_JKSDAITYO_BASE ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("      W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE  W_JKSDAITYO_BASE.CREDIT_FLAG = '0' ")
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            ' Same sort key as the base query, which keeps income rows in step with base rows by
            ' position.
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：終了")

        End Try

    End Function

#End Region

#Region "Workデータより取得データSQL作成(Search_JksDaityo_WorkState)"

    ''' <summary>
    ''' ご申請データ抽出SQLを作成します。
    ''' </summary>
    ''' <returns></returns>
    ''' <recall></recall>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_WorkState() As String

        ' Builds the query for the state work table, keyed to base rows through the base ROWID.
        Dim strSQL As Text.StringBuilder

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_State：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_STATE.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("        W_JKSDAITYO_BASE ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' The LEFT JOIN keeps base rows that have no state rows; those come back with null
            ' state columns but a filled ROW_ID. A base row with several state rows yields one
            ' result row for each of them.
            strSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_STATE ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '0'")
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            ' TARGET_YEAR as the second key groups each applicant's state rows in ascending year
            ' order under that applicant's REGISTER_ID.
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_STATE.TARGET_YEAR")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_State：終了")

        End Try

    End Function

#End Region

#Region "Workデータより取得データSQL作成(Search_JksDaityo_WorkKasan)"

    ''' <summary>
    ''' ご申請データ抽出SQLを作成します。
    ''' </summary>
    ''' <returns></returns>
    ''' <recall></recall>
    ''' <remarks></remarks>
    Private Function Search_JksDaityo_WorkKasan() As String

        ' Builds the query for the kasan work table, with the same join, filter and ROW_ID as the
        ' state query.
        Dim strSQL As Text.StringBuilder

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Kasan：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_KASAN.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("        W_JKSDAITYO_BASE ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' As with state, the LEFT JOIN returns a row with null kasan columns for applicants
            ' without kasan data, so this table's row count can differ from the base table's.
            strSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_KASAN ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '0'")
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_KASAN.TARGET_YEAR")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Kasan：終了")

        End Try

    End Function


    ''' <summary>
    ''' Builds the query for the detail work table, with the same shape as the state and kasan
    ''' queries.
    ''' </summary>
    Private Function Search_JksDaityo_WorkDetail() As String

        Dim strSQL As Text.StringBuilder

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Detail：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_DETAIL.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("        W_JKSDAITYO_BASE ")
            strSQL.AppendLine("          INNER JOIN ")
            strSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' The LEFT JOIN keeps every base and income row even when no detail row exists, and
            ' the result is sorted by REGISTER_ID, then TARGET_YEAR.
            strSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '0'")
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_Detail：終了")

        End Try

    End Function

#End Region

#Region "計算用Workデータ取得処理(WorkDataSearch)"

    ''' <summary>
    ''' Fills the five work tables of dstData from the school file and sets each base row's STATUS.
    ''' The child tables are read only when the base table has rows, so an empty year leaves all
    ''' five tables empty.
    ''' </summary>
    Private Sub WorkDataSearch(ByRef dstData As DataSet)
        '-------------------------------------------------------------------------------
        '機能：計算用Workデータ取得処理
        '-------------------------------------------------------------------------------
        '引数：ByVal INOUT DtsData As DataSet:データセット
        '戻値：なし
        '-------------------------------------------------------------------------------
        Dim strSQL As String
        Dim i As Integer
        '学生ID用バッファ
        Dim strCertificationID As String

        '例外が発生する可能性のある処理をここに記述してください。
        '例外が発生した場合は Catch ブロックに処理が移ります。
        Try
            '既存データクリア
            'テーブルのアップデートの際、既存のデータをクリアする必要あるため
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            ' All five tables are cleared before any Fill, so no rows from an earlier search
            ' remain mixed with the new ones.
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()

            ' DBCommon内で、Open、Close確実に行うためUsing句で囲む。
            Using dbCommon As New clsDBCommon

                ' The Using block disposes the connection whether or not Fill fails. The inner
                ' handler only passes the error up to the outer handler.
                Try
                    '開く
                    dbCommon.Open(strSchoolFile)
                    'SQL文作成処理へ
                    dbCommon.Fill(CreateSQL_JksBaseSinseiData_WorkSearch, dstData.Tables(T_JKSDAITYO_BASE))

                    'ベースにデータがあれば処理へ
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then

                        'SQL文作成処理へ
                        dbCommon.Fill(CreateSQL_JksSyuSinseiData_WorkSearch, dstData.Tables(T_JKSDAITYO_SYUNYU))
                        'SQL文作成処理へ
                        dbCommon.Fill(Search_JksDaityo_WorkState(), dstData.Tables(T_JKSDAITYO_STATE))
                        'SQL文作成処理へ
                        dbCommon.Fill(Search_JksDaityo_WorkKasan(), dstData.Tables(T_JKSDAITYO_KASAN))
                        'SQL文作成処理へ
                        dbCommon.Fill(Search_JksDaityo_WorkDetail(), dstData.Tables(T_JKSDAITYO_DETAIL))

                        ' The loop works by index and assumes the base and income tables hold
                        ' matching rows in matching order, as the shared query shape provides.
                        ' CalcData works on the form-level dstData, so the indexes line up only
                        ' when the caller passes that same DataSet.
                        For i = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                            strCertificationID = dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("CERTIFICATION_ID")
                            ' Sets STATUS to 1 or 3 for row i. If no income row shares its ROW_ID,
                            ' CalcData leaves STATUS at 0. The certification ID passed here is not
                            ' what CalcData uses to find the income data.
                            CalcData(strCertificationID, i)
                            ' 20150722
                            If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("SHINSEI_SHINAI_FLG").ToString <> clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO) Then
                                ' Runs after CalcData, so it overrides CalcData's result. For
                                ' example, a row that CalcData set to 1 becomes 4 if either
                                ' guardian check code is "3", unless the applicant is in the
                                ' not-applying category.
                                If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_KAKUNIN").ToString = "3" Or dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_KAKUNIN").ToString = "3" Then
                                    dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("STATUS") = 4
                                End If
                            End If
                        Next

                    End If
                    '閉じる
                    dbCommon.Close()

                Catch ex As Exception
                    Throw ex
                End Try

            End Using

            '終了処理
            Exit Sub

        Catch ex As Exception
            '例外が発生した時の処理をここに記述します。
            'Call 既存の例外処理

            clsCommon.subException(Me, ex)

            ' After clsCommon.subException handles the error, it is thrown again, so the caller
            ' also sees the failure.
            Throw ex

        End Try

    End Sub

#End Region

#Region "計算処理"
    ''' <summary>
    ''' Decides the STATUS of base row intIndex by comparing the stored kasan category with the one
    ''' returned by the income-limit lookup. It reads the form-level dstData, and its reads of the
    ''' income table use the same index as the base table.
    ''' </summary>
    Private Sub CalcData(ByVal strCertificationId As String, ByVal intIndex As Integer)
        '-------------------------------------------------------------------------------
        '機能：計算処理
        '-------------------------------------------------------------------------------
        '引数：ByVal strCertificationId As String：学習者ID
        '      ByVal intIndex As Integer：出力行index
        '戻値：なし
        '-------------------------------------------------------------------------------
        Dim drSelectJkssg() As DataRow
        Dim strRowID As Object
        Dim strWhere As String
        '算定対象学年月
        Dim colMeetYM As ArrayList
        Dim strKihu As String

        '例外が発生する可能性のある処理をここに記述してください。
        '例外が発生した場合は Catch ブロックに処理が移ります。
        Try
            ' The base ROWID serves as the key because both queries return it as ROW_ID.
            strRowID = dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex)("ROW_ID")

            'Add Start --> 相手方との調整により追加  2017.6.27

            '算定対象年月を取得
            strWhere = "ROW_ID = '" & strRowID & "'"

            ' The Select result is used only to test that an income row exists. The reads below go
            ' through intIndex, not through the selected rows.
            drSelectJkssg = dstData.Tables(T_JKSDAITYO_SYUNYU).Select(strWhere)

            '算定対象年月データがある場合
            If drSelectJkssg.Length <> 0 Then
                '申請する人(希望する人)の場合、申請対象外の記載がある。学生以外の場合を除く
                If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("SHINSEI_SHINAI_FLG").ToString <> clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO) Then

                    '家計 申請日の年月で算出するする
                    strKihu = String.Empty
                    ' The month key comes from APPLY_DAY when it parses as a date; for example,
                    ' 2020/06/15 gives "202006". When it is empty or unparseable, the key is the
                    ' processing year followed by "04"; for example, year 2020 gives "202004".
                    If (Not String.IsNullOrEmpty(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString()) AndAlso IsDate(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString())) Then
                        strKihu = CDate(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString()).ToString("yyyyMM")
                    Else
                        '運用日の年+04
                        strKihu = clsDefine._intShoriNendo.ToString() & "04"
                    End If

                    '所得限度額照会
                    colMeetYM = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu,
                                                               clsDefine._strSchoolCource,
                                                               strKihu,
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_KAKUNIN"),
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_INCOME"),
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_INCOME_2"),
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_KAKUNIN"),
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_INCOME"),
                                                               dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_INCOME_2"),
                                                               "1")

                    ' The lookup returns an ArrayList, and its element at index 4 is compared as
                    ' text with the stored KASAN_KBN. A difference sets STATUS to 3, and a match
                    ' sets it to 1.
                    If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("KASAN_KBN").ToString() <> colMeetYM.Item(4).ToString Then
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 3
                    Else
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 1
                    End If
                Else
                    ' Applicants in the not-applying category get STATUS 1 without the income
                    ' lookup.
                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 1
                End If
                'Add End   --> 2017.6.27

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "計算処理"
    ''' <summary>
    ''' Sets status to 2 when register equals the REGISTER_ID of any row already in the base table.
    ''' Otherwise it leaves the caller's value unchanged, and an empty table also leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub DuplicateReadFileData(ByVal register As String, ByRef status As Integer)
        '-------------------------------------------------------------------------------
        '機能：記録登録ID重複チェック
        '-------------------------------------------------------------------------------
        '引数：ByVal register As String：記録登録ID
        '      ByRef status As Integer：ステータス
        '-------------------------------------------------------------------------------
        Dim intCount As Integer
        '例外が発生する可能性のある処理をここに記述してください。
        '例外が発生した場合は Catch ブロックに処理が移ります。
        Try
            ' The scan does not stop at the first match. More matches give the same result,
            ' because status is only ever set to 2 and never reset.
            For intCount = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                If register = dstData.Tables(T_JKSDAITYO_BASE).Rows(intCount).Item("REGISTER_ID").ToString() Then
                    status = 2
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "申請データ重複チェック"
    ''' <summary>
    ''' Marks work base rows whose CERTIFICATION_ID already exists in the main base table for this
    ''' school and course. It returns True if at least one row was marked, and False when nothing
    ''' matched or the work table is empty.
    ''' </summary>
    Private Function DuplicateDBCheck() As Boolean
        Dim strSQL As String
        Dim drData() As DataRow
        Dim tblDatas As DataTable
        Dim blnRet As Boolean = False

        Try
            'Clear後に再検索
            tblDatas = New DataTable

            ' The connection is only needed while the existing IDs are read into tblDatas. The
            ' comparison below runs after it has closed.
            Using dbCommon As New clsDBCommon

                Try
                    '　開く
                    dbCommon.Open(strSchoolFile)
                    'SQL文作成処理へ
                    strSQL = Create_DiplicateDBSearch()
                    '取得する
                    dbCommon.Fill(strSQL, tblDatas)

                Catch ex As Exception

                    dbCommon.Close()
                    Throw ex

                Finally

                    dbCommon.Close()

                End Try

            End Using

            For Each drDatas As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                ' Each work row's CERTIFICATION_ID is matched against the fetched IDs with a
                ' DataTable filter. A match sets STATUS to 2, which replaces any status set
                ' earlier.
                drData = tblDatas.Select("CERTIFICATION_ID='" & drDatas("CERTIFICATION_ID").ToString() & "'")
                If drData.Count <> 0 Then
                    drDatas("STATUS") = 2
                    blnRet = True
                End If
            Next


        Catch ex As Exception
            Throw ex
        End Try

        Return blnRet
    End Function
#End Region

#Region "重複チェックSQL文作成"

    ''' <summary>
    ''' Builds the query for the certification IDs already stored in the main base table for the
    ''' current school kind, school code and course. It has no year filter, so rows from any year
    ''' count as duplicates.
    ''' </summary>
    Private Function Create_DiplicateDBSearch() As String
        '----------------------------------------------------------------------
        ' 機能　： 本人情報データを取得する
        '　戻値： 検索用SQL文(string)
        '----------------------------------------------------------------------

        Dim strSQL As Text.StringBuilder

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Create_DiplicateDBSearch：開始")

            strSQL = New Text.StringBuilder

            strSQL.AppendLine("SELECT T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            strSQL.AppendLine("FROM T_JKSDAITYO_BASE ")
            ' Single quotes in each clsDefine value are doubled, so a value such as O'Neil stays
            ' inside its SQL string literal.
            strSQL.AppendLine("WHERE SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            strSQL.AppendLine(" AND SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            strSQL.AppendLine(" AND COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")

            Return strSQL.ToString

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Create_DiplicateDBSearch：終了")

        End Try

    End Function

#End Region

#Region "フォーマットボタンを押下"
    ''' <summary>
    ''' フォーマットボタンを押下した時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRecoverCsvOut_Click(sender As Object, e As EventArgs) Handles btnRecoverCsvOut.Click
        Dim intErrCount As Integer = 0
        Try
            ' Nothing runs unless the user picks OK. Button2 makes Cancel the default, so pressing
            ' Enter on the dialog does not start the export.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' When no work data is loaded, the export is skipped without a message.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then Exit Sub
                ' Exceptions from the export go to clsCommon.subException and are not thrown
                ' again, so the form stays open after a failure.
                Call CsvOutTempStudent()
            End If
        Catch ex As Exception
            '例外が発生した時の処理をここに記述します。
            '既存の例外処理
            clsCommon.subException(Me, ex)
        End Try
    End Sub
#End Region

End Class
