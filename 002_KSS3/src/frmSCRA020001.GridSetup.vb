' Prepares the frmSCRA020001 screen, builds the SQL that selects the rows to show, fills
' dgvRegister from the loaded data set and writes the notice date and document numbers back to the
' database. Rows reach dstData through the query from CreateSQL_JksBaseSinseiData_Search, and its
' T_JKSDAITYO_BASE table is then read by setStatus, setDispBunsyoNo, setDataGridView and
' UpdatePrintData. Each of these takes a row's effective status in the same way:
' SHINSEIINFO_SETVALUE when it is not null, otherwise CERTIFICATE_STATUS. setStatus rewrites the
' STATUS column that setDataGridView passes to the row-colouring call, so it must run before the
' grid is filled for colours to follow the status rather than the query's constant '0'.
Imports System
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Drawing.Image
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

    'コード設定カテゴリー

    'テーブル名

    ''' <summary>
    ''' 画面を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        ' Any error is rethrown to the caller, and the closing trace log is written by Finally on
        ' both the success path and the error path.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]subInit：開始")

            '最大化
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            'データテーブルを初期化する
            clsCommon.dgvInitialize(dgvRegister, 1)
            '処理対象年度を表示
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            '学校名称を表示
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            Me.btnDecide.Hide()
            Me.btnPrint.Hide()

            ''バックカラーを設定する
            Me.row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            ' ForeColor, set above, and BackColor use the same colour, so row1 shows as a plain
            ' colour block. row3 and row4 below do the same with the temporary and error colours
            ' from clsCommon.
            Me.row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            Me.row1.BorderStyle = BorderStyle.FixedSingle


            Me.row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            Me.row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            Me.row3.BorderStyle = BorderStyle.FixedSingle


            Me.row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            Me.row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            Me.row4.BorderStyle = BorderStyle.FixedSingle

        Catch ex As Exception
            ' The exception goes back to the caller unchanged in type, so the caller decides how
            ' the screen reacts to a failed initialisation.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' グリッド
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' Reset for every row in the loop, so a row whose status does not qualify never shows the
        ' ID left over from the previous row.
        Dim strCertificationID As String = String.Empty
        Dim iLoop As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]setGridDataView：開始")


            ' Clearing first means that calling this again after the data is reloaded replaces the
            ' grid rows instead of adding to them.
            Me.dgvRegister.Rows.Clear()

            ' Scrollbars stay off while rows are added in bulk and are turned back on once the
            ' loop finishes.
            Me.dgvRegister.ScrollBars = ScrollBars.None

            strCertificationID = ""

            With dstData.Tables(T_JKSDAITYO_BASE)

                ' iLoop indexes both the T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU tables, so SYUNYU
                ' must hold at least as many rows as BASE, in the same order, for the income
                ' columns to line up with each person. drGendoMaster must have a row 0, because
                ' its MONTH_GENDO appears on every line.
                For iLoop = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                    ' The certification ID is shown only when the effective status is "2". For
                    ' example, a null SETVALUE with CERTIFICATE_STATUS "2" shows the ID, while
                    ' SETVALUE "99" leaves the ID blank even if CERTIFICATE_STATUS is "2".
                    If (IIf(IsDBNull(.Rows(iLoop).Item("SHINSEIINFO_SETVALUE")), .Rows(iLoop).Item("CERTIFICATE_STATUS"), .Rows(iLoop).Item("SHINSEIINFO_SETVALUE")) = "2") Then
                        strCertificationID = .Rows(iLoop).Item("CERTIFICATION_ID").ToString()
                    Else
                        strCertificationID = ""
                    End If
                    ' The arguments are positional and must follow dgvRegister's column order,
                    ' starting with a blank first cell. Codes are turned into display names
                    ' through ConvCodeMaster, dates through cnvDateTime or cnvDateYearMonth, and
                    ' amounts through convArbchar.
                    Me.dgvRegister.Rows.Add("", _
                                            strCertificationID, _
                                            .Rows(iLoop).Item("NAME").ToString(), _
                                            .Rows(iLoop).Item("NAME_KANA").ToString(), _
                                            clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, IIf(IsDBNull(.Rows(iLoop).Item("SHINSEIINFO_SETVALUE")), .Rows(iLoop).Item("CERTIFICATE_STATUS").ToString(), .Rows(iLoop).Item("SHINSEIINFO_SETVALUE").ToString())), _
                                            .Rows(iLoop).Item("REASON").ToString(), _
                                            .Rows(iLoop).Item("CBUNSYO_NO_OK").ToString(), _
                                            clsCommon.cnvDateTime(.Rows(iLoop).Item("CERTIFICATE_DAY").ToString()), _
                                            clsCommon.cnvDateTime(.Rows(iLoop).Item("BIRTHDAY").ToString()), _
                                            .Rows(iLoop).Item("ADDRESS").ToString(), _
                                            clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, .Rows(iLoop).Item("COURSE").ToString()), _
                                            clsCommon.cnvDateYearMonth(.Rows(iLoop).Item("APPLY_DAY").ToString()), _
                                            clsCommon.convArbchar(.Rows(iLoop).Item("FEES").ToString()), _
                                            clsCommon.convArbchar(.Rows(iLoop).Item("REDUCE_AMOUNT").ToString()), _
                                            clsCommon.convArbchar(drGendoMaster(0).Item("MONTH_GENDO").ToString()), _
                                            clsCommon.convArbchar(.Rows(iLoop).Item("PLAN_PAY_AMOUNT").ToString()), _
                                            clsCommon.convArbchar(.Rows(iLoop).Item("ZANKIKAN").ToString()), _
                                            clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("SHINSEI_SHINAI_FLG").ToString()), _
                                            clsCommon.ConvCodeMaster("所得確認", dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_1_KAKUNIN").ToString()), _
                                            clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_1_INCOME").ToString()), _
                                            clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_1_INCOME_2").ToString()), _
                                            clsCommon.ConvCodeMaster("所得確認", dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_2_KAKUNIN").ToString()), _
                                            clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_2_INCOME").ToString()), _
                                            clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_2_INCOME_2").ToString()), _
                                            clsCommon.cnvMoneyArbcharTotal(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_1_INCOME").ToString(), _
                                                                            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_1_INCOME_2").ToString(), _
                                                                            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_2_INCOME").ToString(), _
                                                                            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("GUARDIAN_2_INCOME_2").ToString()), _
                                            clsCommon.ConvSyotokuGendoName(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iLoop).Item("KASAN_KBN").ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                            .Rows(iLoop).Item("BIKOU").ToString())

                    ' STATUS comes from the query as '0' unless setStatus has replaced it, and the
                    ' grid row index equals iLoop because the rows were cleared and then added in
                    ' table order.
                    If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(iLoop).Item("STATUS")) Then
                        'ステータスに応じて色をセット
                        clsCommon.dgvChangeRowsColor(dgvRegister, iLoop, dstData.Tables(T_JKSDAITYO_BASE).Rows(iLoop).Item("STATUS"))
                    End If
                Next iLoop

            End With

            Me.dgvRegister.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            ' Errors are reported through clsCommon.subException for this form and are not
            ' rethrown, so the caller carries on as though the grid had been filled.
            clsCommon.subException(Me, ex)
            Exit Sub
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]setGridDataView：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash of a path, or the whole string if it has no
    ''' backslash.
    ''' </summary>
    Private Function geFileName(ByVal argStrFPath As String) As String

        Dim fpLoop As Integer

        geFileName = ""

        Try

            ' InStrRev is 1-based, so its result is also the 0-based start of the text after the
            ' backslash. For "C:\a\b.pdf" it returns 5, and Substring(5, 10 - 5) gives "b.pdf".
            ' With no backslash it returns 0, and the whole string is kept.
            fpLoop = InStrRev(argStrFPath, "\")
            geFileName = argStrFPath.Substring(fpLoop, argStrFPath.Length - fpLoop)

            ' On any exception the preset empty string is returned instead.
            Exit Function

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes a display status into each base row from its effective status: "2" becomes 1, "99"
    ''' becomes 4, and every other value becomes 2.
    ''' </summary>
    Private Sub setStatus()
        For Each item As Object In dstData.Tables(T_JKSDAITYO_BASE).Rows
            If (IIf(IsDBNull(item.item("SHINSEIINFO_SETVALUE")), item.item("CERTIFICATE_STATUS"), item.item("SHINSEIINFO_SETVALUE")) = "2") Then
                item.Item("STATUS") = 1
            ElseIf (IIf(IsDBNull(item.item("SHINSEIINFO_SETVALUE")), item.item("CERTIFICATE_STATUS"), item.item("SHINSEIINFO_SETVALUE")) = "99") Then
                item.Item("STATUS") = 4
            Else
                item.Item("STATUS") = 2
            End If
        Next
    End Sub

    ''' <summary>
    ''' 認定可の場合は文書番号も合わせて表示する
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' <para>2013/03/26　追加</para>
    ''' </history>
    Private Sub setDispBunsyoNo()

        ' Changes only the in-memory rows: a row whose effective status is "99" gets CBUNSYO_NO_NG
        ' copied into CBUNSYO_NO_OK. Because the grid's document-number column reads
        ' CBUNSYO_NO_OK, this must run before setDataGridView for those rows to show that number.
        Try
            For Each dr As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                If (IIf(IsDBNull(dr("SHINSEIINFO_SETVALUE")), _
                        dr("CERTIFICATE_STATUS"), _
                        dr("SHINSEIINFO_SETVALUE")) = "99") Then
                    dr("CBUNSYO_NO_OK") = dr("CBUNSYO_NO_NG")
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the notice day and a document number for every loaded base row inside one
    ''' transaction, and returns True only after the commit.
    ''' </summary>
    Private Function UpdatePrintData() As Boolean
        UpdatePrintData = False

        Using clsDb As New clsDBCommon()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]UpdatePrintData：開始")

            clsDb.Open(strSchoolFile)
            ' A single transaction covers all rows, so a failure on any row leaves none of them
            ' updated.
            clsDb.BeginTransaction()

            For Each dr As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    ' Two statements run per row: the notice day on T_SHINSEIINFO, then the
                    ' document number on T_JKSDAITYO_BASE, chosen by the same effective-status
                    ' rule used for display.
                    clsDb.Execute(CreateSQL_UpdateNoticeDay(dr("CERTIFICATION_ID")))
                    clsDb.Execute(CreateSQL_UpdateBunsyoBangou(dr("CERTIFICATION_ID"), _
                                                         IIf(IsDBNull(dr("SHINSEIINFO_SETVALUE")), _
                                                             dr("CERTIFICATE_STATUS"), _
                                                             dr("SHINSEIINFO_SETVALUE"))))
            Next

            clsDb.Commit()
            UpdatePrintData = True
        Catch ex As Exception

            ' The rollback undoes the updates already made for earlier rows, and the exception is
            ' then passed on, so the function never returns False after a failed update.
            clsDb.Rollback()
            Throw ex
        Finally
            ' Close runs on both paths before Using disposes the connection object.
            clsDb.Close()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]UpdatePrintData：終了")
        End Try
        End Using

    End Function

    ''' <summary>
    ''' 認定通知日を更新するSQLの生成
    ''' </summary>
    ''' <param name="dCertificationID">出力対象行のCertificationID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' <para>2013/02/15　追加</para>
    ''' </history>
    Private Function CreateSQL_UpdateNoticeDay(ByVal dCertificationID As String) As String

        ' Builds an UPDATE that sets DECIDE_DAY from dtpNoticeDay on the application rows of one
        ' certification ID. It touches only rows tied to the current school context and processing
        ' year.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_UpdateNoticeDay：開始")

            Dim strSQL As New StringBuilder

            strSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            ' CDate throws if the picker text is not a date. That error propagates into
            ' UpdatePrintData, which then rolls back.
            strSQL.AppendLine("SET DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(Me.dtpNoticeDay.Text), "yyyy/MM/dd")))

            strSQL.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")
            ' The subquery keeps only rows whose SCHOOL_SERIAL_NUMBER belongs to a T_STATE_MANAGE
            ' row for the current TDFK, school type, school, course and year with SYORI_KBN '01'.
            ' The same certification ID under another school or year is not updated.
            strSQL.AppendLine("AND SCHOOL_SERIAL_NUMBER IN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("  SELECT ")
            strSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    T_SHINSEIINFO ")
            strSQL.AppendLine("  INNER JOIN ")
            strSQL.AppendLine("    T_STATE_MANAGE ")
            strSQL.AppendLine("  ON ")
            strSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            strSQL.AppendLine("  WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")
            strSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            ' The year is an integer but is compared as quoted text, in the same way as the search
            ' query.
            strSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '01' ")
            strSQL.AppendLine(") ")

            CreateSQL_UpdateNoticeDay = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_UpdateNoticeDay：終了")
        End Try
    End Function

    ''' <summary>
    ''' 文書番号を更新するSQLの生成
    ''' </summary>
    ''' <param name="dCertificationID">出力対象行のCertificationID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' <para>2013/02/15　追加</para>
    ''' </history>
    Private Function CreateSQL_UpdateBunsyoBangou(ByVal dCertificationID As String, ByVal status As String) As String

        ' Builds an UPDATE for one base row that stores the text from one of the two
        ' document-number boxes.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_UpdateBunsyoBangou：開始")

            Dim strSQL As New StringBuilder

            strSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            ' Status "2" writes txtCBunSyoNoOk into CBUNSYO_NO_OK, and any other status writes
            ' txtCBunSyoNoNg into CBUNSYO_NO_NG, so each row updates exactly one of the two
            ' columns.
            If (status = "2") Then
                strSQL.AppendLine("SET CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoOk.Text) & "' ")
            Else
                strSQL.AppendLine("SET CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoNg.Text) & "' ")
            End If
            strSQL.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")

            CreateSQL_UpdateBunsyoBangou = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_UpdateBunsyoBangou：終了")
        End Try
    End Function


    ''' <summary>
    ''' 事業所台帳_基本を取得するSQLの生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String

        ' Builds the SELECT that loads the base rows for this screen. With bDisp True, the rows
        ' are also limited to the state-manage serial number held in iSinseiNo.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_JksDataSearch：開始")

            Dim strSQL As New StringBuilder

            strSQL.AppendLine("select ")
            strSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' ROWID is exposed under the alias ROW_ID alongside every base column.
            strSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' STATUS starts as the constant '0' on every row and is later replaced by setStatus.
            strSQL.AppendLine("  ,'0' AS STATUS ")
            ' This value comes from the LEFT OUTER JOIN below, so it is null when no matching
            ' T_SHINSEIINFO row exists. That is why every caller falls back to CERTIFICATE_STATUS.
            strSQL.AppendLine("  ,T_SHINSEIINFO.SETVALUE AS SHINSEIINFO_SETVALUE ")
            strSQL.AppendLine("from ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    ( ")
            strSQL.AppendLine("      ( ")
            strSQL.AppendLine("        T_JKSDAITYO_BASE ")
            strSQL.AppendLine("          INNER JOIN ")
            ' T_SHINSEIINFO is joined twice: alias _1 is filtered to APPLY_KUBUN '01' and alias _2
            ' to '04', both with STATUS '3', so a base row appears only when both kinds of
            ' application exist for its certification ID.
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
            ' The income row is matched through alias _2's serial number, so the SYUNYU columns
            ' belong to the '04' application.
            strSQL.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("    INNER JOIN ")
            strSQL.AppendLine("      T_STATE_MANAGE ")
            strSQL.AppendLine("    ON ")
            ' Both application aliases must point to the same T_STATE_MANAGE row, which ties them
            ' to one school context and year.
            strSQL.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("    LEFT OUTER JOIN ")
            strSQL.AppendLine("      T_SHINSEIINFO ")
            strSQL.AppendLine("    ON ")
            strSQL.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            ' This join uses the income row's serial number, so SHINSEIINFO_SETVALUE comes from
            ' the same application that supplied the income data.
            strSQL.AppendLine("        AND (T_JKSDAITYO_SYUNYU.SERIAL_NUMBER = T_SHINSEIINFO.SERIAL_NUMBER) ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            strSQL.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            ' Only when bDisp is True is the result narrowed to the single state-manage serial
            ' number iSinseiNo.
            If bDisp Then
                strSQL.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='3')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='3')")
            strSQL.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            ' Only base rows with CREDIT_FLAG '0' are listed.
            strSQL.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')")
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("ORDER BY ")
            ' Ordering by REGISTER_ID sets the row order. setDataGridView relies on that order
            ' when it pairs base and income rows by index.
            strSQL.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")


            CreateSQL_JksBaseSinseiData_Search = strSQL.ToString


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]CreateSQL_JksDataSearch：終了")
        End Try

    End Function

End Class
