' Backs the credit-based eligibility screen: it sets up the form, loads the screen's tables from
' the school database file and writes print and school data back. DataSearch fills the shared
' dstData DataSet, and the base query acts as a gate: the six dependent tables are queried only
' when it returns rows. setStatus then rewrites each base row's STATUS column, which the query
' creates as '0'. UpdatePrintData writes two statements per base row inside one transaction.
' Before a batch run, DuplicateStateManegeSearch checks the state record for iSinseiNo, asks the
' user to confirm, calls StudentShinseiCheck and deletes the record. Shared form state includes
' dstData, iSinseiNo, strSchoolFile, fileName and the clsDefine globals.
Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

#Region "フィールド"

#End Region

#Region "メソッド"

    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' The catch only rethrows, so the Finally block writes the end trace line on both success
        ' and failure.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]subInit：開始", Nothing)

            ' The year-master row is looked up by the school type and course held in clsDefine,
            ' and is kept in the form-level drGendoMaster.
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            Me.WindowState = FormWindowState.Maximized

            '下部グリッドに行を追加
            clsCommon.dgvInitialize(dgvRegister) ''2014/06/19 修正

            ' Each label is a fixed prefix followed by a clsDefine value, so an empty value leaves
            ' only the prefix.
            lblTDFKName.Text = "都道府県名：" + clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" + clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" + clsDefine._strSchoolName

            ' Clears the document number boxes and both date pickers so that no values from an
            ' earlier run remain on the screen.
            txtCBunSyoNoOk.Clear()
            txtCBunSyoNoNg.Clear()
            dtpCertificateDay.Text = ""
            dtpNoticeDay.Text = ""

            ' The decide and print buttons both start hidden when the screen opens.
            btnDecide.Hide()
            btnPrint.Hide()

            'READY COLOR

            row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST         ''2014/07/04 変更
            ' Each legend swatch uses the same clsCommon colour for both text and fill, so it
            ' shows as a solid block that matches the grid row colour.
            row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle

            'WARNING

            row2.ForeColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BackColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BorderStyle = BorderStyle.FixedSingle

            'TEMPORARY

            row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle

            'ERROR

            row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle
            ' Shows column 1 and hides column 2, the same as dispParts(True), but leaves column 0
            ' as it already is.
            dgvRegister.Columns(1).Visible = True
            dgvRegister.Columns(2).Visible = False
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    '''部品制御処理
    ''' </summary>
    ''' <param name="bFlg">チェック可否状態</param>
    ''' <remarks></remarks>
    Private Sub dispParts(ByVal bFlg As Boolean)
        ' True shows columns 0 and 1 and hides column 2. False does the reverse, so column 2 is
        ' shown only when the other two are hidden.
        If bFlg Then
            dgvRegister.Columns(0).Visible = True
            dgvRegister.Columns(1).Visible = True
            dgvRegister.Columns(2).Visible = False
        Else
            dgvRegister.Columns(0).Visible = False
            dgvRegister.Columns(1).Visible = False
            dgvRegister.Columns(2).Visible = True
        End If
    End Sub


    ''' <summary>
    ''' DBのステータスからデータグリッドに表示するステータスへの変換
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setStatus()
        ' item is declared as Object, so item.item and item.Item are late-bound and resolve to the
        ' same DataRow indexer at run time, because VB names are not case-sensitive.
        Dim item As Object
        ' The effective value is SHINSEIINFO_SETVALUE, or CERTIFICATE_STATUS when that is DBNull,
        ' which happens when the outer join finds no match. "2" sets STATUS to 1 unless it is
        ' already 3. Example: SETVALUE is null and CERTIFICATE_STATUS is "99", so STATUS becomes
        ' 4.
        For Each item In dstData.Tables(T_JKSDAITYO_BASE).Rows

            '' ステータス別画面表示項目整形
            If IIf(IsDBNull(item.item("SHINSEIINFO_SETVALUE")), item.item("CERTIFICATE_STATUS"), item.item("SHINSEIINFO_SETVALUE")) = "2" Then
                ''===結果表示あり（申請画面に戻すと文科報告対象外となる）
                ''文科報告対象外（申請画面に戻した後）且つ、「通知済」の場合、そのまま

                If item.Item("STATUS") <> 3 Then             ''2014/05/20 追加
                    ''文科報告対象
                    item.Item("STATUS") = 1
                End If
            Else

                ' The same fallback value is computed again here. "99" maps to 4 and every other
                ' value maps to 2, so the query's placeholder '0' never survives this loop.
                If IIf(IsDBNull(item.item("SHINSEIINFO_SETVALUE")), item.item("CERTIFICATE_STATUS"), item.item("SHINSEIINFO_SETVALUE")) = "99" Then
                    ''文科報告対象（支給不認定の時はエラー表示にする 2014/08/27）
                    item.Item("STATUS") = 4
                Else
                    ''===結果表示なし
                    item.Item("STATUS") = 2                       ''本人辞退等の場合に表示
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <param name="dstData">データセット</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef dstData As DataSet, Optional ByVal bDisp As Boolean = False)
        ' The ByRef parameter dstData hides the form field of the same name inside this method.
        ' The DataSet passed in must already contain every table that is indexed by name below.
        Try
            Using dbCommon As New clsDBCommon
                Try
                    ' Opens the school data file. UpdateSclSettisya and UpdateSchool open fileName
                    ' instead.
                    dbCommon.Open(strSchoolFile)

                    ''支給区分単位制状況
                    dbCommon.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))   ''2014/06/12 追加　引数
                    ' When the base query returns no rows, the six dependent tables are not
                    ' queried and keep their current contents. Every builder receives the same
                    ' bDisp, so each table is filtered the same way.
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                        ''支給区分単位制就学状況
                        dbCommon.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))

                        ''支給区分単位制状況
                        dbCommon.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))

                        ''支給区分単位制加算
                        dbCommon.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))

                        ''支給区分単位制就学状況明細
                        dbCommon.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))

                        ''グループコード_特例対象者_支援区分情報
                        dbCommon.Fill(Search_GroupInfo(bDisp), dstData.Tables(T_GROUP_INFO))

                        ''支給区分単位制状況(中途退学テーブル)
                        dbCommon.Fill(Search_JyuTanni(bDisp), dstData.Tables(T_JKSDAITYO_UNITS))
                    End If

                    ' Close runs only on the success path. On an exception, the Using block
                    ' disposes dbCommon instead.
                    dbCommon.Close()

                Catch ex As Exception
                    Throw ex
                End Try
            End Using

        Catch ex As Exception
            ''DBExceptionハンドラ呼出
            clsCommon.subException(Me, ex)
            ' subException deals with the error for the form, and the rethrow still passes the
            ' failure up to the caller. The inner catch only rethrows, so the handler runs once.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 印刷データ更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdatePrintData() As Boolean    ''2014/05/08 変更

        ' The result becomes True only after Commit. Every failure rethrows, so the method either
        ' returns True or throws.
        Dim bResult As Boolean = False
        Dim row As DataRow
        Using dbCommon As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdatePrintData：開始", Nothing)

                dbCommon.Open(strSchoolFile)

                ' All base rows are updated in one transaction. If any statement fails, the
                ' rollback undoes the updates for every row.
                dbCommon.BeginTransaction()
                'T_JKSDAITYO_BASE
                For Each row In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    dbCommon.Execute(CreateSQL_UpdateNoticeDay(row("CERTIFICATION_ID")))
                    ' The second update receives the same effective status that setStatus uses:
                    ' SETVALUE, or CERTIFICATE_STATUS when SETVALUE is null.
                    dbCommon.Execute(CreateSQL_UpdateBunsyoBangou(row("CERTIFICATION_ID"), IIf(IsDBNull(row("SHINSEIINFO_SETVALUE")), row("CERTIFICATE_STATUS"), row("SHINSEIINFO_SETVALUE"))))
                Next

                dbCommon.Commit()
                bResult = True

            Catch ex As Exception
                dbCommon.Rollback()
                Throw ex
            Finally
                ' The connection is closed after either the commit or the rollback, and the end
                ' trace line is written in both cases.
                dbCommon.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdatePrintData：終了", Nothing)
            End Try
        End Using
        Return bResult
    End Function

    ''' <summary>
    ''' 学校設置者区分テーブル更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSclSettisya(ByRef objData As Object)    ''2014/05/08 変更

        ' Runs a single update, built from objData, inside its own transaction on fileName rather
        ' than on strSchoolFile.
        Using dbCommon As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdateSclSettisya：開始", Nothing)

                dbCommon.Open(fileName)
                dbCommon.BeginTransaction()
                dbCommon.Execute(CreateSQL_SclSettisyaUpdate(objData).ToString)

                dbCommon.Commit()
            Catch ex As Exception
                dbCommon.Rollback()
                Throw ex
            Finally
                dbCommon.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdateSclSettisya：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 学校テーブル更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSchool(ByRef objData As Object)    ''2014/05/08 変更
        ' Uses the same pattern as UpdateSclSettisya on fileName, but the statement comes from
        ' CreateSQL_SchoolUpdate.
        Using dbCommon As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdateSclSettisya：開始", Nothing)

                dbCommon.Open(fileName)
                dbCommon.BeginTransaction()
                dbCommon.Execute(CreateSQL_SchoolUpdate(objData).ToString)

                dbCommon.Commit()
            Catch ex As Exception
                dbCommon.Rollback()
                Throw ex
            Finally
                dbCommon.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]UpdateSclSettisya：終了", Nothing)

            End Try
        End Using
    End Sub

#Region "SQL生成"

    ''' <summary>
    ''' SQL生成　OLD単位制　（不要）
    ''' </summary>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_OldJksData_Search() As String
        ' Joins the base table to T_JKSDAITYO_SYUNYU by certification ID and keeps undeleted rows
        ' for the current school type and ID, ordered by REGISTER_ID.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：開始", Nothing)

            Dim strSql As New System.Text.StringBuilder
            strSql.AppendLine("SELECT T_JKSDAITYO_BASE.* ")
            strSql.AppendLine("FROM T_JKSDAITYO_BASE INNER JOIN T_JKSDAITYO_SYUNYU")
            strSql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID")
            strSql.AppendLine("AND T_JKSDAITYO_BASE.DELETE_FLG = 0")
            ' The school values pass through clsDBCommon.RpKg before they are placed inside quoted
            ' literals.
            strSql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSql.AppendLine("AND T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSql.AppendLine("ORDER BY  T_JKSDAITYO_BASE.REGISTER_ID")
            strSql.AppendLine("")

            Return strSql.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' SQL生成　基本情報（単位制）検索
    ''' </summary>
    ''' <param name="bDisp">処理対象申請連番で絞り込むか</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String
        ' T_SHINSEIINFO is joined twice: alias 1 must have APPLY_KUBUN '01' and alias 2 must have
        ' '04', both with STATUS '2'. Both must point to the same T_STATE_MANAGE serial, so a base
        ' row appears only when both kinds of application exist for that school record.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：開始", Nothing)

            Dim strSql As New System.Text.StringBuilder
            strSql.AppendLine("select ")
            strSql.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' ROWID is returned as ROW_ID. The income query returns the same column, so rows from
            ' the two tables can be matched on it.
            strSql.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' '0' is a string placeholder column. setStatus overwrites it with 1, 2 or 4, and
            ' keeps it if it is already 3.
            strSql.AppendLine("  ,'0' AS STATUS ")
            strSql.AppendLine("  ,T_SHINSEIINFO.SETVALUE AS SHINSEIINFO_SETVALUE ")
            strSql.AppendLine("from ")
            strSql.AppendLine("  ( ")
            strSql.AppendLine("    ( ")
            strSql.AppendLine("      ( ")
            strSql.AppendLine("        T_JKSDAITYO_BASE ")
            strSql.AppendLine("          INNER JOIN ")
            strSql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            strSql.AppendLine("          ON ")
            strSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            strSql.AppendLine("      ) ")
            strSql.AppendLine("        INNER JOIN ")
            strSql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            strSql.AppendLine("        ON ")
            strSql.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            strSql.AppendLine("    ) ")
            strSql.AppendLine("      INNER JOIN ")
            strSql.AppendLine("        T_JKSDAITYO_SYUNYU ")
            strSql.AppendLine("      ON ")
            strSql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSql.AppendLine("  ) ")
            strSql.AppendLine("    INNER JOIN ")
            strSql.AppendLine("      T_STATE_MANAGE ")
            strSql.AppendLine("    ON ")
            strSql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            ' This outer join supplies SETVALUE for the income row's serial. When no row matches,
            ' the value is null, which triggers the CERTIFICATE_STATUS fallback used elsewhere in
            ' the class.
            strSql.AppendLine("    LEFT OUTER JOIN ")
            strSql.AppendLine("      T_SHINSEIINFO ")
            strSql.AppendLine("    ON ")
            strSql.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            strSql.AppendLine("        AND (T_JKSDAITYO_SYUNYU.SERIAL_NUMBER = T_SHINSEIINFO.SERIAL_NUMBER) ")
            strSql.AppendLine(" ")
            strSql.AppendLine("WHERE ")
            strSql.AppendLine("  ( ")
            strSql.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            ' The year is taken from the integer _intShoriNendo and is compared as a quoted
            ' string.
            strSql.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' With bDisp set, only the state record numbered iSinseiNo is read. Otherwise every
            ' SYORI_KBN '01' record for the school and year is included.
            If bDisp Then
                strSql.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString() & "')")
            End If
            strSql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            ' CREDIT_FLAG '1' keeps only credit-based rows.
            strSql.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
            strSql.AppendLine("  ) ")
            strSql.AppendLine("ORDER BY ")
            strSql.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            Return strSql.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' SQL生成　就学状況（単位制）検索
    ''' </summary>
    ''' <param name="bDisp">処理対象申請連番で絞り込むか</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String
        ' Uses the same FROM and WHERE clauses as the base search, without the outer join, and
        ' returns the income columns plus the base ROW_ID in the same REGISTER_ID order. The two
        ' queries must be kept in step for their rows to match.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：開始", Nothing)

            Dim strSql As New System.Text.StringBuilder
            strSql.AppendLine("select ")
            strSql.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            strSql.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSql.AppendLine("from ")
            strSql.AppendLine("  ( ")
            strSql.AppendLine("    ( ")
            strSql.AppendLine("      ( ")
            strSql.AppendLine("        T_JKSDAITYO_BASE ")
            strSql.AppendLine("          INNER JOIN ")
            strSql.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            strSql.AppendLine("          ON ")
            strSql.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            strSql.AppendLine("      ) ")
            strSql.AppendLine("        INNER JOIN ")
            strSql.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            strSql.AppendLine("        ON ")
            strSql.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            strSql.AppendLine("    ) ")
            strSql.AppendLine("      INNER JOIN ")
            strSql.AppendLine("        T_JKSDAITYO_SYUNYU ")
            strSql.AppendLine("      ON ")
            strSql.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSql.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSql.AppendLine("  ) ")
            strSql.AppendLine("    INNER JOIN ")
            strSql.AppendLine("      T_STATE_MANAGE ")
            strSql.AppendLine("    ON ")
            strSql.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSql.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSql.AppendLine(" ")
            strSql.AppendLine("WHERE ")
            strSql.AppendLine("  ( ")
            strSql.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            strSql.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' Applies the same iSinseiNo filter as the base query, so both tables cover the same
            ' set of records.
            If bDisp Then
                strSql.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString() & "')")
            End If
            strSql.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='2')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='2')")
            strSql.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            strSql.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1')")
            strSql.AppendLine("  ) ")
            strSql.AppendLine("ORDER BY ")
            strSql.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            Return strSql.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function

#End Region

#End Region

#Region "一括処理関連"
    ''' <summary>
    '''  状態管理重複チェック
    ''' </summary>
    ''' <returns>True:成功/False:該当データ重複</returns>
    ''' <remarks></remarks>
    Private Function DuplicateStateManegeSearch() As Boolean

        ' Returns True when no state record exists, or when the user confirms and the delete is
        ' committed. Returns False for SYORI_KBN 08, 09 or 10, on Cancel, or when
        ' StudentShinseiCheck finds existing student applications.
        Dim bolRet As Boolean = True                                        ''2014/05/12 追加
        Dim StateTable As DataTable
        Dim syoriKBN As String = ""
        Try
            Using dbCommon As New clsDBCommon
                Try
                    dbCommon.Open(strSchoolFile)                            ''2014/05/12 変更

                    ' The transaction starts before the read so that the delete and its commit
                    ' happen on this connection. No path that returns False commits anything.
                    dbCommon.BeginTransaction()

                    StateTable = New DataTable
                    dbCommon.Fill(CreateSQL_SearchSinseiRenban(iSinseiNo), StateTable)
                    If StateTable.Rows.Count > 0 Then
                        ' Only the first returned row decides the outcome.
                        syoriKBN = StateTable.Rows(0)("SYORI_KBN").ToString()
                        Select Case syoriKBN
                            Case "08", "09", "10"
                                '削除予定またはすでに削除済みの場合、一括処理不可
                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                                bolRet = False
                            Case Else
                                ''既に存在するSQL分実行（状態管理、申請情報）
                                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                                    ''個別決定で使用する学生申請情報がある場合、一括不可
                                    If StudentShinseiCheck() = False Then
                                        ' Only this False path hides the progress bar. The other
                                        ' False paths leave it unchanged.
                                        Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                                        bolRet = False
                                    Else
                                        ' StudentShinseiCheck has already run on its own
                                        ' connection. The delete runs only after that check
                                        ' passes.
                                        dbCommon.Execute(CreateSQL_DeleteStateManegeMax(iSinseiNo))
                                        dbCommon.Commit()
                                    End If
                                Else
                                    bolRet = False
                                End If
                        End Select
                    End If


                Catch exSQLite As Exception
                    ' Rolls back the open transaction before rethrowing. The outer catch then
                    ' rethrows the exception again.
                    dbCommon.Rollback()
                    Throw exSQLite
                Finally
                    dbCommon.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return bolRet
    End Function

    ''' <summary>
    ''' 状態管理重複削除前、学生申請チェック
    ''' </summary>
    ''' <returns>True:未存在/False:存在</returns>
    ''' <remarks></remarks>
    Private Function StudentShinseiCheck() As Boolean
        ' Runs one count query for each base row currently in dstData. An empty base table skips
        ' the loop and returns True.
        Dim StudentCountTable As DataTable
        Dim row As DataRow
        Dim bolRet As Boolean = True

        Try
            Using dbCommon As New clsDBCommon
                Try
                    dbCommon.Open(strSchoolFile)

                    For Each row In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        StudentCountTable = New DataTable
                        ' A new DataTable is created for each row, so row 0 always holds the count
                        ' for the current certification ID.
                        dbCommon.Fill(CreateSQL_SearchStudentShinsei(row("CERTIFICATION_ID")), StudentCountTable)
                        ' The first nonzero count shows the warning once and stops the loop.
                        ' Example: counts 0, 0 and 3 stop at the third row, and the method returns
                        ' False.
                        If StudentCountTable.Rows(0)("COUNT") <> 0 Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            bolRet = False
                            Exit For
                        End If
                    Next
                Catch exSQLite As Exception
                    Throw exSQLite
                Finally
                    ' The connection is closed whether the loop finishes or exits early.
                    dbCommon.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return bolRet
    End Function

#End Region

End Class
