' Loads the credit-system eligibility work data for the processing year into a DataSet and derives
' a display status for each base record. WorkDataSearch fills the base table first. Only when that
' table has rows does it fill the income, state, addition, detail, group and unit tables, using
' SQL strings from builder functions. It then walks the base rows by index and calls CalcData2 to
' set STATUS from an income-limit check. After that it overrides STATUS with 4 when a guardian
' confirmation is "3". The remaining builders produce SQL for group and unit rows of confirmed
' applications, plus an INSERT that copies one group row; filter values come from the shared
' clsDefine settings, which must be set before any builder runs.
Option Explicit On

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "Const"

#End Region

#Region "Member"

#End Region

#Region "作業中データ検索"

    ' *********************************************************************************
    '　機能：単位制受給資格申請画面(作業中データ)加算情報の検索SQL
    '
    '　引数：なし
    '
    '
    '　戻値：SQL
    '
    '　機能：関数からのSQL作成処理(W_JKSDAITYO_KASAN)
    ' *********************************************************************************
    Private Function Search_JksDaityo_WorkKasan() As String
        ' Builds the query for addition rows. It covers every base row with CREDIT_FLAG '1' whose
        ' START_DT falls within the processing year, narrowed by the inner join to base rows that
        ' also have an income row. The left join keeps base rows that have no addition row,
        ' returning them once with the addition columns null. Each result row carries the base
        ' table's ROWID as ROW_ID, and sorting by REGISTER_ID then TARGET_YEAR keeps one record's
        ' years together.
        Try
            ' The start entry here and the end entry in Finally bracket the build; the Finally
            ' entry is written even when the Catch rethrows.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Kasan：開始", Nothing)
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_KASAN.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("        W_JKSDAITYO_BASE ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            strSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_KASAN ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '1'")
            ' The year bounds come from clsCommon.funcStartDay and funcEndDay for
            ' clsDefine._intShoriNendo and are concatenated exactly as funcCnvDateToDBDate returns
            ' them, including any quoting it adds; BETWEEN includes both bounds.
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_KASAN.TARGET_YEAR")
            Return strSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Kasan：終了", Nothing)
        End Try

    End Function

    ' *********************************************************************************
    '　機能：単位制受給資格申請画面(作業中データ)台帳情報の検索SQL
    '
    '　引数：なし
    '
    '
    '　戻値：SQL
    '
    '　機能：関数からのSQL作成処理(W_JKSDAITYO_DETAIL)
    ' *********************************************************************************
    Private Function Search_JksDaityo_WorkDetail() As String
        ' Same shape as the addition query but returns detail rows: base rows with CREDIT_FLAG '1'
        ' that started within the processing year and have an income row. Because of the left
        ' join, a base row without detail rows appears once with null detail columns, and a base
        ' row with several detail rows appears once per detail row, ordered by REGISTER_ID then
        ' TARGET_YEAR.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Detail：開始", Nothing)
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  W_JKSDAITYO_DETAIL.* ")
            strSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("        W_JKSDAITYO_BASE ")
            strSQL.AppendLine("          INNER JOIN ")
            strSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            strSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '1'")
            strSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_DETAIL.TARGET_YEAR")
            Return strSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_Detail：終了", Nothing)
        End Try

    End Function

    ' *********************************************************************************
    '　機能：単位制受給資格申請画面(作業中データ)データの検索
    '
    '　引数：DataSet
    '
    '
    '　戻値：なし
    '
    '　機能：作業中データの検索
    ' *********************************************************************************
    Private Sub WorkDataSearch(ByRef dstData As DataSet)
        ' Only the rows are cleared, not the tables, so the column schemas set up elsewhere stay
        ' in place and a repeated search starts from empty tables instead of adding to the
        ' previous result.
        Try

            'データ初期化
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
            dstData.Tables(T_GROUP_INFO).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()

            ' Opens the school database file and fills the base table. The six dependent tables
            ' are filled only when the base table returned rows; with no base rows they all stay
            ' empty and the status loop is skipped. The builders for the base, income, state,
            ' group and unit queries come from elsewhere in the form, while the addition and
            ' detail builders are the ones above.
            Using cbcDB As New clsDBCommon
                Try
                    'DBオープン
                    cbcDB.Open(strSchoolFile)
                    'W_JKSDAITYO_BASE
                    cbcDB.Fill(CreateSQL_JksBaseSinseiData_WorkSearch(), dstData.Tables(T_JKSDAITYO_BASE))
                    'W_JKSDAITYO_BASEにデータが存在している場合のみ処理を行う
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then

                        'W_JKSDAITYO_SYUNYU
                        cbcDB.Fill(CreateSQL_JksSyuSinseiData_WorkSearch(), dstData.Tables(T_JKSDAITYO_SYUNYU))

                        'W_JKSDAITYO_STATE
                        cbcDB.Fill(Search_JksDaityo_WorkState(), dstData.Tables(T_JKSDAITYO_STATE))

                        'W_JKSDAITYO_KASAN
                        cbcDB.Fill(Search_JksDaityo_WorkKasan(), dstData.Tables(T_JKSDAITYO_KASAN))

                        'W_JKSDAITYO_DETAIL
                        cbcDB.Fill(Search_JksDaityo_WorkDetail(), dstData.Tables(T_JKSDAITYO_DETAIL))

                        'T_GROUP_INFO
                        cbcDB.Fill(Search_WorkGroupInfo(False), dstData.Tables(T_GROUP_INFO))
                        'W_JKSDAITYO_UNITS
                        cbcDB.Fill(Search_WorkJyuTanni(False), dstData.Tables(T_JKSDAITYO_UNITS))

                        Dim C_ID As String
                        Dim intLoop As Integer

                        ' The loop pairs base row intLoop with income row intLoop, so it relies on
                        ' the base and income queries returning the same records in the same
                        ' order. CalcData2 only confirms that some income row has the same ROW_ID,
                        ' not that it sits at the same index.
                        For intLoop = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                            ' CStr throws on a DBNull CERTIFICATION_ID, which ends the whole
                            ' search through the outer Catch.
                            C_ID = CStr(dstData.Tables(T_JKSDAITYO_BASE).Rows(intLoop).Item("CERTIFICATION_ID"))

                            'データ集計とステータス設定
                            CalcData2(C_ID, intLoop)

                            '表示区分が「申請しない人（希望しない人）」以外で保護者①と保護者②のいずれかが「申請しない人」の場合に、
                            'ステータスに「4」を設定し、編集不可とする
                            If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intLoop)("SHINSEI_SHINAI_FLG").ToString <> clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO) _
                                  AndAlso (dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intLoop)("GUARDIAN_1_KAKUNIN").ToString = "3" Or dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intLoop)("GUARDIAN_2_KAKUNIN").ToString = "3") Then
                                ' Runs after CalcData2, so STATUS 4 replaces the 1 or 3 it just
                                ' set. For example, a row whose SHINSEI_SHINAI_FLG differs from
                                ' the code-master value and whose GUARDIAN_2_KAKUNIN is "3" ends
                                ' with STATUS 4 even if the income check matched. Rows whose flag
                                ' equals the code-master value keep CalcData2's 1. Or does not
                                ' short-circuit, so both guardian fields are always read.
                                dstData.Tables(T_JKSDAITYO_BASE).Rows(intLoop).Item("STATUS") = 4
                            End If
                        Next
                    End If
                    ' Close runs only on the success path; if a Fill throws, the Using block still
                    ' disposes cbcDB before the exception leaves.
                    cbcDB.Close()


                Catch ex As Exception
                    Throw ex
                End Try

            End Using

        Catch ex As Exception
            ' The exception is handed to clsCommon.subException together with this form and then
            ' rethrown, so the caller still sees the failure.
            clsCommon.subException(Me, ex)
            Throw ex
        End Try

    End Sub

#End Region

#Region "台帳データ計算処理"

    ' *********************************************************************************
    '　機能：台帳データの計算ロジック処理
    '
    '　引数：認定ID
    '　　　：台帳作成元レコードインデックス
    '
    '　戻値：なし
    '
    '　機能：台帳データの計算ロジック処理
    ' *********************************************************************************
    Private Sub CalcData2(ByVal strCertificationId As String,
                          ByVal intIndex As Integer)

        Dim rowBase As DataRow() 'ROWデータ(基本)
        Dim row_ID As Object 'ROW_ID
        Try

            ' Reads the base row's ROWID alias and looks for income rows with the same ROW_ID
            ' through a DataTable.Select filter, with the value written as a quoted literal. If
            ' nothing matches, Exit Try leaves STATUS as it was loaded from the database.
            row_ID = dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("ROW_ID")
            '取得したID対象のデータを受給資格認定台帳世帯収入状況テーブルから取得します
            rowBase = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & row_ID & "'")
            'データが存在しないならば次のレコードへ
            If rowBase.Length = 0 Then
                '次のレコードへ
                Exit Try
            End If

            '保護者２が「申請しない人（希望しない人）」以外の場合
            If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex)("SHINSEI_SHINAI_FLG").ToString <> clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO) Then

                ' Reached only when SHINSEI_SHINAI_FLG differs from the code-master value;
                ' otherwise STATUS becomes 1 with no income check. strApply is the month passed to
                ' the income-limit lookup. It is APPLY_DAY as yyyyMM when that value is non-empty
                ' and parses as a date. Otherwise it is the processing year with "04" appended,
                ' i.e. April of that year. Example: an APPLY_DAY in June of year N gives "N06",
                ' and an empty APPLY_DAY gives "N04".
                Dim strApply As String = String.Empty

                If Not String.IsNullOrEmpty(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString) AndAlso
                   IsDate(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString) Then
                    strApply = CDate(dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("APPLY_DAY").ToString()).ToString("yyyyMM")
                Else
                    strApply = clsDefine._intShoriNendo.ToString + "04"
                End If

                ' Passes school type, course, month, and for each guardian the confirmation code
                ' and both income columns, plus the literal "1". The income values go in as raw
                ' objects, so DBNull reaches funcRsltSyotokuGendo unchanged, while CStr on a
                ' DBNull confirmation code throws. The result is read by position below, so it
                ' must have at least five elements.
                Dim JyoKenValue As ArrayList = clsCommon.funcRsltSyotokuGendo(
                        clsDefine._strSchoolShu,
                        clsDefine._strSchoolCource,
                        strApply,
                        CStr(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_KAKUNIN")), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_INCOME"), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_1_INCOME_2"),
                    CStr(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_KAKUNIN")), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_INCOME"), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("GUARDIAN_2_INCOME_2"), "1")

                ' Element 4 of the lookup result is compared as text with the stored KASAN_KBN:
                ' equal gives STATUS 1, different gives STATUS 3. Because the comparison is
                ' textual, "01" against "1" counts as different and gives 3.
                If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(intIndex).Item("KASAN_KBN").ToString <> JyoKenValue.Item(4).ToString Then

                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 3
                Else

                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 1
                End If

            Else

                '申請しない人（希望しない人）の場合、ステータスは確定となる
                dstData.Tables(T_JKSDAITYO_BASE).Rows(intIndex).Item("STATUS") = 1

            End If
        Catch ex As Exception
            ' Exceptions go back to the loop in WorkDataSearch, where the inner Catch rethrows
            ' them. The outer handler reports the exception and ends the whole search, so later
            ' rows get no status.
            Throw ex
        End Try


    End Sub

#End Region

#Region "グループ情報 SQLの作成"

    ' *********************************************************************************
    '　機能：単位制受給資格申請画面(ワークテーブル)グループ情報の検索SQL
    '
    '　引数：なし
    '
    '
    '　戻値：SQL
    '
    '　機能：SQLの作成
    ' *********************************************************************************
    Private Function Search_GroupInfo(Optional bDisp As Boolean = False) As String
        ' Builds the group query over the permanent tables. Each base record with CREDIT_FLAG '1'
        ' is joined to two application rows, one with APPLY_KUBUN '01' and one with '04', both
        ' with STATUS '1'. Both must point through SCHOOL_SERIAL_NUMBER at the same T_STATE_MANAGE
        ' row for this prefecture, school type, school, course, processing year and SYORI_KBN
        ' '01'. The income row must match the second application's certification ID and serial
        ' number. The inner join to T_GROUP_INFO drops records without groups and repeats a record
        ' once per group row.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_GroupInfo：開始", Nothing)
            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("select ")
            strSQL.AppendLine("  T_GROUP_INFO.* ")
            strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    ( ")
            strSQL.AppendLine("      ( ")
            strSQL.AppendLine("        T_JKSDAITYO_BASE ")
            strSQL.AppendLine("          INNER JOIN ")
            strSQL.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            strSQL.AppendLine("      ) ")
            strSQL.AppendLine("        INNER JOIN ")
            strSQL.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            strSQL.AppendLine("        ON ")
            strSQL.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            strSQL.AppendLine("    ) ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("        T_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("      ON ")
            strSQL.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("    INNER JOIN ")
            strSQL.AppendLine("      T_STATE_MANAGE ")
            strSQL.AppendLine("    ON ")
            strSQL.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("    ) ")
            strSQL.AppendLine("      INNER JOIN T_GROUP_INFO ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            ' Each clsDefine setting is concatenated between single quotes, so the integer
            ' _intShoriNendo is compared as text against TARGET_YEAR.
            strSQL.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With bDisp True, the query is narrowed to the single state-management serial held in
            ' iSinseiNo; the default False returns every matching serial.
            If bDisp = True Then
                strSQL.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            strSQL.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")
            Return strSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_GroupInfo：終了", Nothing)
        End Try

    End Function

    ' *********************************************************************************
    '　機能：単位制受給資格申請画面(ワークテーブル)単位情報の検索SQL
    '
    '　引数：なし
    '
    '
    '　戻値：SQL
    '
    '　機能：SQLの作成
    ' *********************************************************************************
    Private Function Search_JyuTanni(Optional bDisp As Boolean = False) As String
        ' Uses the same joins and filters as Search_GroupInfo, but the last join is to
        ' T_JKSDAITYO_UNITS. It returns one row per unit row of each qualifying base record, with
        ' the base ROWID as ROW_ID, ordered by REGISTER_ID. For the same settings and bDisp, it
        ' selects from the same set of base records as the group query.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_GroupInfo：開始", Nothing)
            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("select ")
            strSQL.AppendLine("  T_JKSDAITYO_UNITS.* ")
            strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    ( ")
            strSQL.AppendLine("      ( ")
            strSQL.AppendLine("        T_JKSDAITYO_BASE ")
            strSQL.AppendLine("          INNER JOIN ")
            strSQL.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            strSQL.AppendLine("      ) ")
            strSQL.AppendLine("        INNER JOIN ")
            strSQL.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            strSQL.AppendLine("        ON ")
            strSQL.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            strSQL.AppendLine("    ) ")
            strSQL.AppendLine("      INNER JOIN ")
            strSQL.AppendLine("        T_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("      ON ")
            strSQL.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("    INNER JOIN ")
            strSQL.AppendLine("      T_STATE_MANAGE ")
            strSQL.AppendLine("    ON ")
            strSQL.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("    ) ")
            strSQL.AppendLine("      INNER JOIN T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("          ON ")
            strSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            If bDisp = True Then
                strSQL.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            strSQL.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")
            Return strSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_GroupInfo：終了", Nothing)
        End Try

    End Function

#End Region

#Region "CreateSQL"

    ''' <summary>
    '''  グループ台帳情報INSERT文をSQL:SELECTの結果から作成する
    ''' </summary>
    ''' <param name="dtRow">SQL(SELECT)実行結果</param>
    ''' <returns>生成されたSQL</returns>
    Private Function CreateSQL_IncGroupInfo(ByVal dtRow As DataRow) As String
        ' Builds one INSERT for T_GROUP_INFO from a previously read row, listing 19 columns whose
        ' values must stay in the same order as the column list. The text columns
        ' CERTIFICATION_ID, GROUP_NAME and BIKOU pass through clsDBCommon.RpKg and are wrapped in
        ' quotes here. Numeric columns pass through funcCnvToDBData, and date columns pass through
        ' funcCnvDateToDBDate on their string form, so those helpers decide how null or empty
        ' values are written.
        Try
            Dim sbSQLTemp As New System.Text.StringBuilder()
            sbSQLTemp.AppendLine("")
            sbSQLTemp.AppendLine("INSERT INTO T_GROUP_INFO ")
            sbSQLTemp.AppendLine("(")
            sbSQLTemp.AppendLine("   CERTIFICATION_ID ")
            sbSQLTemp.AppendLine(" , GROUP_ID ")
            sbSQLTemp.AppendLine(" , CREATE_DATE ")
            sbSQLTemp.AppendLine(" , CREATE_USER_ID ")
            sbSQLTemp.AppendLine(" , UPDATE_DATE ")
            sbSQLTemp.AppendLine(" , UPDATE_USER_ID ")
            sbSQLTemp.AppendLine(" , DELETE_FLG ")
            sbSQLTemp.AppendLine(" , GROUP_NAME ")
            sbSQLTemp.AppendLine(" , UNITS ")
            sbSQLTemp.AppendLine(" , START_YM ")
            sbSQLTemp.AppendLine(" , REGISTER_KIKAN ")
            sbSQLTemp.AppendLine(" , CREDIT_REGISTER_UNITS ")
            sbSQLTemp.AppendLine(" , PLAN_BASE_AMOUNT ")
            sbSQLTemp.AppendLine(" , FEES ")
            sbSQLTemp.AppendLine(" , REDUCE_MONTH ")
            sbSQLTemp.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            sbSQLTemp.AppendLine(" , YEAR_UNITS_KIKANEND ")
            sbSQLTemp.AppendLine(" , RUISEKI_UNITS ")
            sbSQLTemp.AppendLine(" , BIKOU ")
            sbSQLTemp.AppendLine(" ) ")
            sbSQLTemp.AppendLine("VALUES ")
            sbSQLTemp.AppendLine(" ( ")
            sbSQLTemp.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("GROUP_ID")))
            ' Both the create and the update timestamps use the database's
            ' datetime('now','localtime'), so a new row starts with identical local times. Both
            ' user columns take clsDefine._strUserID, and DELETE_FLG starts at 0.
            sbSQLTemp.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQLTemp.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQLTemp.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQLTemp.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQLTemp.AppendLine(" ,0 ")
            sbSQLTemp.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("GROUP_NAME")) & "' ")
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("UNITS")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("START_YM").ToString))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REGISTER_KIKAN")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PLAN_BASE_AMOUNT")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_MONTH")))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString))
            sbSQLTemp.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")))
            sbSQLTemp.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            sbSQLTemp.AppendLine(" ) ")
            Return sbSQLTemp.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
End Class
