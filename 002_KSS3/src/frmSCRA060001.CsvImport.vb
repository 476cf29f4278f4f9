' Drives the income-status notification confirmation screen through three paths that share the
' dataset g_dstData, its companion g_dstCopy and the mode flag g_intDispMode. The display button
' reloads every record through DataSearch. The CSV import reads a file, loads the matching records
' in batches, overwrites them with the CSV values and recalculates them. The confirm button
' validates the two document numbers and saves through UpdateData. Display and confirm call
' setStatus and then setDataGridView, which rebuilds the grid from g_dstData, so the dataset must
' be filled before the grid is drawn; setCsv2DSet calls setStatus but does not draw the grid
' itself.
Option Explicit On

Imports System.Text

Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads all records after the user confirms with OK; Cancel leaves the screen and dataset
    ''' untouched. The progress bar is hidden in Finally, so it closes even when the search throws.
    ''' </summary>
    Private Sub btnDisp_Click(sender As System.Object, e As System.EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]btnDisp_Click" & "：開始", Nothing)
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), _
                                    MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' Grid rows and dataset are both emptied first, so rows from an earlier display or
                ' import cannot mix with the new search result.
                dgvRegister.Rows.Clear()
                g_dstData.Clear()
                g_dstData.AcceptChanges()
                g_intDispMode = enDispMode.eDisp
                ' An empty filter string is passed here, whereas the CSV import passes a list of
                ' quoted certification IDs.
                DataSearch(g_dstData, g_intDispMode, "")
                setStatus()
                ' Accepting changes after setStatus makes the loaded and status-adjusted rows the
                ' unchanged baseline before the grid is drawn.
                g_dstData.AcceptChanges()
                setDataGridView()
                ' When no application rows come back, the mode falls back to eDefault so
                ' setDisplayMode does not leave the screen in display mode over an empty grid.
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                    g_intDispMode = enDispMode.eDefault
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                setDisplayMode(g_intDispMode)
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]btnDisp_Click" & "：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the shown data after a confirmation and a series of input checks, then reloads the
    ''' saved records in eDecide mode. Each Exit Sub inside the Try still runs the Finally block, so
    ''' the progress bar is hidden and the end trace is written on every early return.
    ''' </summary>
    Private Sub btnDecide_Click(sender As System.Object, e As System.EventArgs) Handles btnDecide.Click
        Dim bolRtn As Boolean = False

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]btnDecide_Click" & "：開始", Nothing)
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), _
                                    MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' Both document-number boxes are required; whitespace-only input counts as empty
                ' because of the Trim comparison.
                If IsNothing(txtCBunSyoNoOk.Text) = True Or _
                   (Trim(txtCBunSyoNoOk.Text) = "") Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（認可、差止）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                If IsNothing(txtCBunSyoNoNg.Text) = True Or _
                   (Trim(txtCBunSyoNoNg.Text) = "") Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（不認可、所得制限）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' Each document number may be at most 40 bytes as counted by CheckByteCount, which
                ' can be fewer than 40 characters for multi-byte text. This message comes from the
                ' clsCsvCommon message set, with the field name and the limit 40 as its arguments.
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可、差止）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                If clsCommon.CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可、所得制限）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                ' The check returns True when a text control holds a tab character; the save is
                ' abandoned in that case, and any message shown is left to that call.
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    Exit Sub
                End If

                ' When DisideStateManegeSearch reports True, a second OK is needed before saving;
                ' Cancel stops here without touching the data.
                If DisideStateManegeSearch() = True Then
                    If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
                        Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                        Exit Sub
                    End If
                End If

                ' UpdateData decides success. Only on True is the dataset cleared and re-read, so
                ' a failed save leaves the edited rows in g_dstData.
                bolRtn = UpdateData()
                If bolRtn = True Then
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_dstData.Clear()
                    g_dstData.AcceptChanges()
                    ' The application round number taken from the imported CSV is stored in slot 4
                    ' of the report parameters before the reload.
                    g_arReportsParam(4) = g_intSchoolSerialNo
                    g_intDispMode = enDispMode.eDecide
                    DataSearch(g_dstData, g_intDispMode, "")
                    setStatus()
                    setDataGridView()
                Else
                    ' On failure the mode drops to eDefault, but the Exit Sub below skips
                    ' setDisplayMode, so the controls keep their previous state.
                    g_intDispMode = enDispMode.eDefault
                    Call clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                setDisplayMode(g_intDispMode)
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]btnDecide_Click" & "：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form once. The decide and print buttons start hidden, and the four legend boxes
    ''' get fore and back colours equal to the grid row colours for list, warning, temporary and
    ''' error rows, so each box shows only that colour. Any exception is rethrown to the caller
    ''' after the end trace is logged.
    ''' </summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]subInit" & "：開始", Nothing)
            Me.WindowState = FormWindowState.Maximized
            Call clsCommon.dgvInitialize(Me.dgvRegister, 1)
            lblTargetYear.Text = "処理対象年度：" + clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" + clsDefine._strSchoolName

            btnDecide.Hide()
            btnPrint.Hide()

            row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle
            row2.ForeColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BackColor = clsCommon.DGV_BACK_COLOR_WARNING
            row2.BorderStyle = BorderStyle.FixedSingle
            row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle
            row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]subInit" & "：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every grid row from g_dstData, one grid row for each T_SHINSEIINFO row in table
    ''' order. intRow therefore equals both the table index and the grid index, which lets
    ''' dgvChangeRowsColor address the row just added. Scroll bars are switched off while the rows
    ''' are added and restored afterwards.
    ''' </summary>
    Private Sub setDataGridView()
        Dim intRow As Integer
        Dim drJksData() As DataRow
        Dim drJksSyunyu() As DataRow
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setGridDataView" & "：開始", Nothing)

            dgvRegister.Rows.Clear()

            dgvRegister.ScrollBars = ScrollBars.None

            intRow = -1
            For Each row As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                intRow += 1
                ' The base row is matched by certification ID alone, and the income row by
                ' certification ID plus serial number. Element (0) is read without a count check,
                ' so an application row with no matching base or income row raises an exception,
                ' which is rethrown.
                drJksData = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & row("CERTIFICATION_ID").ToString & "' ")
                drJksSyunyu = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & row("CERTIFICATION_ID").ToString & "' AND " & _
                                                                             "SERIAL_NUMBER = " & row("SERIAL_NUMBER").ToString)

                ' The first cell is left blank. The certificate-status column reads
                ' CERTIFICATE_STATUS from g_dstCopy rather than g_dstData. The code-master result
                ' and the reason are filled only when CURRENT_APPLY_KUBUN equals C_REPORT_KBN,
                ' otherwise they are empty strings. The total-income cell passes all four guardian
                ' income values to cnvMoneyArbcharTotal.
                dgvRegister.Rows.Add("", _
                                      drJksData(0)("CERTIFICATION_ID").ToString, _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & row("CERTIFICATION_ID").ToString & "' ")(0)("CERTIFICATE_STATUS").ToString), _
                                      drJksData(0)("NAME").ToString, _
                                     drJksData(0)("NAME_KANA").ToString, _
                                      IIf(row("CURRENT_APPLY_KUBUN") = C_REPORT_KBN, clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, row("SETVALUE").ToString), ""), _
                                      IIf(row("CURRENT_APPLY_KUBUN") = C_REPORT_KBN, row("REASON").ToString, ""), _
                                      row("SETVALUE10").ToString, _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJksData(0)("COURSE").ToString), _
                                     GetCreditFlagName(drJksData(0)("CREDIT_FLAG").ToString), _
                                     clsCommon.cnvDateYearMonth(drJksData(0)("APPLY_DAY").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("FEES").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("REDUCE_AMOUNT").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("PLAN_BASE_AMOUNT").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("PLAN_ADD_AMOUNT").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("PLAN_PAY_AMOUNT").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("ZANKIKAN").ToString), _
                                     clsCommon.convArbchar(drJksData(0)("ALL_UNITS").ToString), _
                                     clsCommon.cnvDateYearMonth(row("START_YM").ToString), _
                                      clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, drJksSyunyu(0)("SHINSEI_SHINAI_FLG").ToString), _
                                      clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, drJksSyunyu(0)("GUARDIAN_1_KAKUNIN").ToString), _
                     clsCommon.convArbchar(drJksSyunyu(0)("GUARDIAN_1_INCOME").ToString), _
                     clsCommon.convArbchar(drJksSyunyu(0)("GUARDIAN_1_INCOME_2").ToString), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, drJksSyunyu(0)("GUARDIAN_2_KAKUNIN").ToString), _
                     clsCommon.convArbchar(drJksSyunyu(0)("GUARDIAN_2_INCOME").ToString), _
                      clsCommon.convArbchar(drJksSyunyu(0)("GUARDIAN_2_INCOME_2").ToString), _
                                     clsCommon.cnvMoneyArbcharTotal(drJksSyunyu(0)("GUARDIAN_1_INCOME").ToString, _
                                                                    drJksSyunyu(0)("GUARDIAN_1_INCOME_2").ToString, _
                                                                    drJksSyunyu(0)("GUARDIAN_2_INCOME").ToString, _
                                                                    drJksSyunyu(0)("GUARDIAN_2_INCOME_2").ToString), _
                                     clsCommon.ConvSyotokuGendoName(drJksSyunyu(0)("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                     row("BIKOU").ToString)

                ' Rows with a null DGV_STATUS keep the grid's default colour; any other value is
                ' converted to Integer and picks the row colour.
                If Not IsDBNull(row("DGV_STATUS")) Then
                    clsCommon.dgvChangeRowsColor(Me.dgvRegister, intRow, CInt(row("DGV_STATUS")))
                End If

            Next
            dgvRegister.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setGridDataView" & "：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Imports a CSV into g_dstData and returns False when reading, the serial-number check or the
    ''' record lookup fails. Header values come from the first record: the CSV name, the day used as
    ''' both apply and decide day, and the application round number. Any exception sets the result
    ''' to False and is rethrown.
    ''' </summary>
    Private Function setCsv2DSet(strFileName As String) As Boolean
        Dim sParentsIncomeVal As String = String.Empty
        Dim arCsv As New ArrayList
        Dim instCsvIn As clsCsvCommon.csvInSyunyuJoukyou
        Dim bolTemp As Boolean
        Dim strTEXT As String
        strTEXT = ""
        setCsv2DSet = True

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setCsv2DSet" & "：開始", Nothing)

            ' InputCSV fills arCsv with csvInSyunyuJoukyou records; 7 selects this CSV layout. A
            ' True result is expected to leave at least one record, because arCsv(0) is read at
            ' once.
            bolTemp = clsCsvCommon.InputCSV(7, strFileName, arCsv, 0, "")
            If bolTemp = True Then
                g_intDispMode = enDispMode.eCsvIn
                g_dstData.Clear()
                instCsvIn = CType(arCsv(0), clsCsvCommon.csvInSyunyuJoukyou)
                g_strInCsvName = instCsvIn.strCSVFileName
                sParentsIncomeVal = instCsvIn.strCerDay
                g_intSchoolSerialNo = CInt(instCsvIn.strSinSeiKai)

                Dim arTemp As New ArrayList

                Dim hsCsvSyoriNinteiNum As New Hashtable

                Dim intTargetCount As Integer
                Dim intLoopCount As Integer

                arTemp.Clear()
                ' Builds two collections of certification IDs. The hashtable maps each ID to its
                ' serial number for the check below; Hashtable.Add throws ArgumentException on a
                ' repeated ID, so a CSV naming the same ID twice ends in an exception. arTemp
                ' holds each ID once, sorted.
                For Each instCsvRow As clsCsvCommon.csvInSyunyuJoukyou In arCsv
                    If clsCommon.CheckSetValue(instCsvRow.strNinteiNo) AndAlso clsCommon.CheckSetValue(instCsvRow.strSerialNumber) Then
                        hsCsvSyoriNinteiNum.Add(instCsvRow.strNinteiNo, CInt(instCsvRow.strSerialNumber))
                        If Not arTemp.Contains(instCsvRow.strNinteiNo) Then
                            arTemp.Add(instCsvRow.strNinteiNo)
                        End If
                    End If
                Next
                arTemp.Sort()

                Dim bolTemSerChk As Boolean = False

                ' CheckSerialNoForSC compares the CSV serial numbers against the school file for
                ' this round. On False the method returns before any search, leaving g_dstData
                ' cleared.
                bolTemSerChk = clsCsvCommon.CheckSerialNoForSC(g_strSchoolFile, CInt(instCsvIn.strSinSeiKai), hsCsvSyoriNinteiNum, True, False)
                If bolTemSerChk = False Then
                    setCsv2DSet = False
                    Return False
                End If

                Dim strInCsvTargetNo As New StringBuilder

                intTargetCount = 0
                intLoopCount = 0

                ' Loads the records in batches of up to 100 IDs. Each ID is wrapped in quotes with
                ' embedded quotes doubled, and items are separated by ", ". DivRem puts the
                ' remainder in intLoopCount, so a search runs when the count reaches a multiple of
                ' 100 or the last ID. For example, 250 IDs give three DataSearch calls, after the
                ' 100th, 200th and 250th. No ID means no search.
                For Each strTargetNo As String In arTemp
                    intTargetCount = intTargetCount + 1

                    strInCsvTargetNo.Append("'" & Replace(strTargetNo, "'", "''") & "' ")

                    Math.DivRem(intTargetCount, 100, intLoopCount)

                    If intLoopCount = 0 OrElse intTargetCount = arTemp.Count Then
                        DataSearch(g_dstData, g_intDispMode, strInCsvTargetNo.ToString)
                        strInCsvTargetNo.Clear()
                    Else
                        strInCsvTargetNo.Append(", ")
                    End If

                Next

                Dim instCsv As clsCsvCommon.csvInSyunyuJoukyou
                Dim drKihon As DataRow
                Dim drSinsei As DataRow
                Dim drSyunyu As DataRow

                ' Copies each CSV record onto the rows just loaded. A record is skipped when its
                ' ID or serial number is an empty string. Each of the three tables is scanned for
                ' the first row whose first column equals the ID.
                For Each instCsv In arCsv
                    If instCsv.strNinteiNo <> "" AndAlso instCsv.strSerialNumber <> "" Then

                        strTEXT = instCsv.strNinteiNo
                        drKihon = Nothing
                        drSinsei = Nothing
                        drSyunyu = Nothing

                        Dim bolHit As Boolean = False
                        For Each row As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                            If row(0).ToString.Equals(strTEXT) Then
                                drKihon = row
                                bolHit = True
                                Exit For
                            End If
                        Next

                        For Each row As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                            If row(0).ToString.Equals(strTEXT) Then
                                drSinsei = row
                                Exit For
                            End If
                        Next

                        For Each row As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                            If row(0).ToString.Equals(strTEXT) Then
                                drSyunyu = row
                                Exit For
                            End If
                        Next

                        ' Only the base-row match is tested. The application and income rows are
                        ' then written without a null check, so a base row with no matching row in
                        ' either table raises an exception here.
                        If bolHit Then
                            drKihon("CERTIFICATE_STATUS") = instCsv.strCertificationStatus
                            ' The certificate day is copied only for status "2" or "11"; any other
                            ' status keeps the loaded day.
                            If drKihon("CERTIFICATE_STATUS") = "2" OrElse drKihon("CERTIFICATE_STATUS") = "11" Then
                                drKihon("CERTIFICATE_DAY") = instCsv.strCertificateDay
                            End If

                            ' Every imported application gets status "3", and its apply and decide
                            ' days both come from the first CSV record, not from the record being
                            ' copied.
                            drSinsei("APPLY_DAY") = sParentsIncomeVal
                            drSinsei("STATUS") = "3"
                            drSinsei("DECIDE_DAY") = sParentsIncomeVal
                            drSinsei("START_YM") = instCsv.strStartYm
                            drSinsei("SETVALUE10") = instCsv.strCBunsyoNo
                            drSinsei("BIKOU") = instCsv.strBikou
                            drSinsei("REASON") = instCsv.strReason

                            drSyunyu("DELETE_FLG") = 0
                            drSyunyu("TARGET_YEAR") = clsDefine._intShoriNendo
                            ' DateTime.Parse throws FormatException when the start year-month
                            ' cannot be parsed, which aborts the whole import through the Catch.
                            drSyunyu("KIKAN_KBN") = clsCommon.funcGetKikanKbn(DateTime.Parse(instCsv.strStartYm))
                            drSyunyu("SHINSEI_SHINAI_FLG") = instCsv.strShinseiShinaiHito

                            drSyunyu("GUARDIAN_1_KAKUNIN") = instCsv.strShotokuKakuninP1
                            drSyunyu("GUARDIAN_1_INCOME") = instCsv.strShotokuP1
                            drSyunyu("GUARDIAN_1_INCOME_2") = instCsv.strShotokuP1_2

                            drSyunyu("GUARDIAN_2_KAKUNIN") = instCsv.strShotokuKakuninP2
                            drSyunyu("GUARDIAN_2_INCOME") = instCsv.strShotokuP2
                            drSyunyu("GUARDIAN_2_INCOME_2") = instCsv.strShotokuP2_2

                            drSyunyu("KASAN_KBN") = instCsv.strKasanKubun
                            drSyunyu("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(DateTime.Parse(instCsv.strStartYm))

                            drSinsei("FUTURE_SYUNYU_EXISTS_FLG") = Me.CheckFutureJksSyunyuExistFlg(strTEXT, CStr(clsDefine._intShoriNendo), clsCommon.funcGetKikanKbn(CDate(drSinsei("START_YM"))))

                            ' A base row with CERTIFICATION_ID_FLG 1 marks the application with
                            ' C_REPORT_KBN, and any other value gives "00". Only C_REPORT_KBN rows
                            ' get SETVALUE: "2" for status "2" or "11", otherwise "99". These are
                            ' the rows whose code-master and reason cells the grid fills.
                            If drKihon("CERTIFICATION_ID_FLG") = 1 Then
                                drSinsei("CURRENT_APPLY_KUBUN") = C_REPORT_KBN
                            Else
                                drSinsei("CURRENT_APPLY_KUBUN") = "00"
                            End If

                            If drSinsei("CURRENT_APPLY_KUBUN") = C_REPORT_KBN Then
                                If drKihon("CERTIFICATE_STATUS") = "2" OrElse drKihon("CERTIFICATE_STATUS") = "11" Then
                                    drSinsei("SETVALUE") = "2"
                                Else
                                    drSinsei("SETVALUE") = "99"
                                End If
                            End If

                        Else
                            ' An ID with no base row stops the import: a warning names the ID,
                            ' both datasets are cleared and the mode returns to eDefault. The
                            ' return comes before funcRemoveFolderCSV, so the file is not removed.
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", strTEXT, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            g_intDispMode = enDispMode.eDefault
                            g_dstData.Clear()
                            g_dstCopy.Clear()
                            Return False
                        End If
                    End If
                Next

                ' Accepting here makes the merged CSV values the unchanged baseline before the
                ' derived tables are rebuilt.
                g_dstData.AcceptChanges()

                ' The five derived tables are emptied so the calculations below fill them only
                ' from the imported application rows.
                g_dstData.Tables("T_JKSDAITYO_STATE").Clear()
                g_dstData.Tables("T_JKSDAITYO_KASAN").Clear()
                g_dstData.Tables("T_JKSDAITYO_DETAIL").Clear()
                g_dstData.Tables("T_JKSDAITYO_UNITS").Clear()
                g_dstData.Tables("T_GROUP_INFO").Clear()

                ' Recalculates each application row by its index. CREDIT_FLAG comes from the base
                ' row with the same ID and defaults to "0" when none matches. "0" selects
                ' subCalcDataForSyunyu, and any other value selects the unit-based
                ' subCalcDataForSyunyu_Unit.
                For intRow1 As Integer = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                    strTEXT = CStr(g_dstData.Tables("T_SHINSEIINFO").Rows(intRow1)("CERTIFICATION_ID"))
                    Dim strCREDIT_FLAG As String = "0"

                    For Each row As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        If row(0).ToString.Equals(strTEXT) Then
                            strCREDIT_FLAG = row("CREDIT_FLAG").ToString()
                            Exit For
                        End If
                    Next

                    If strCREDIT_FLAG.Equals("0") Then
                        clsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intRow1, False)
                    Else
                        clsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, intRow1, False)
                    End If
                Next
                setStatus()
                g_dstData.AcceptChanges()
                ' funcRemoveFolderCSV is passed the file name only after every record has been
                ' merged and recalculated, so any failure or early return above does not reach it.
                Call clsCsvCommon.funcRemoveFolderCSV(strFileName)

            Else
                setCsv2DSet = False
            End If

        Catch ex As Exception
            setCsv2DSet = False
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setCsv2DSet" & "：終了", Nothing)
        End Try

    End Function

End Class
