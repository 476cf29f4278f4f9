' Merges an application CSV into the form's dataset g_dstData and then refreshes the screen. The
' method first reloads current data through dataSearch, then parses the file with
' clsCsvCommon.InputCSV into a list whose rows 0 to 3 carry the file name, the serial and change
' numbers, the school keys and the application totals, and whose later rows each describe one
' student. A school serial check and a change-count check decide whether the merge proceeds. The
' one-row tables T_KOUFUINFO and T_KANENDO_SIKYU_INFO are overwritten, and per-student rows in
' T_SHINSEIINFO and T_KOJINKOUFUINFO are inserted or updated by certification id. The form-wide g_
' fields carry the display mode, the serial numbers and the file name between this method and the
' rest of the form.
Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 読込処理
    ''' </summary>
    ''' <param name="p_strFileName">読込対象ファイル</param>
    ''' <returns>True:読込成功 False:読込失敗</returns>
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean

        Dim bret As Boolean                      '関数戻り値用
        Dim ary As ArrayList                     '読み込み結果格納変数
        Dim errColumn As Integer = 0             'エラーカラム
        Dim message As String = String.Empty     'メッセージ

        ' Scratch target reused by every Long.TryParse below; each parse overwrites it, so a value
        ' must be consumed right after its own parse.
        Dim lngWK As Long                        'WK入力値用

        ' Maps certification id to application serial number for every parsed row that has both
        ' values, and is handed to the serial-number check.
        Dim searchList As New Hashtable          '既存データ重複チェック用リスト

        Dim bRetChkFlg As Boolean = False        '存在チェック用
        Dim bChkModifyFlg As Boolean = False     '変更No比較用

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]CsvFileInput：開始", Nothing)

            '確認処理
            Call dataSearch(g_dstData, enDispMode.eCsvIn)

            ' With no base rows, the method shows MSG_016 and resets to default mode without
            ' touching the file. It then returns the function's still-unset value, which is False.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), _
                                    MessageBoxIcon.Asterisk, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxDefaultButton.Button1)
                g_iDispMode = enDispMode.eDefault
                Call dispParts(g_iDispMode)
                Return CsvFileInput
            End If


            ary = New ArrayList
            'データ読込み
            bret = clsCsvCommon.InputCSV(clsDefine.enmCsvType.KoufuShinsei, p_strFileName, ary, errColumn, message)

            If bret = True Then

                ' Rows 0 to 3 are header rows and students start at row 4, so a file with the
                ' header rows alone is checked and merged with no student.
                If ary.Count >= 4 Then
                    g_strInCsvFileName = ary(0).strCSVFileName

                    g_iCsvSchoolSerialNo = 0
                    ' A non-numeric value leaves the serial at 0, while "3" yields 3. A number
                    ' above Int32.MaxValue parses as Long but makes CInt throw an
                    ' OverflowException, which the Catch rethrows.
                    If Long.TryParse(ary(0).strSinSeiKai, lngWK) = True Then
                        g_iCsvSchoolSerialNo = CInt(lngWK)
                    End If
                    g_iCsvModifyNo = 0
                    If Long.TryParse(ary(0).strSyuuseiKai, lngWK) = True Then
                        g_iCsvModifyNo = CInt(lngWK)
                    End If

                    '読み込んだ情報をハッシュテーブルに追加
                    Dim KoufuShinseiClass As clsCsvCommon.csvInKoufuShinsei

                    ' Every element, header rows included, is cast to csvInKoufuShinsei. A rows is
                    ' added only when both fields are set. A repeated certification id makes
                    ' Hashtable.Add throw, and CInt throws on a serial number that is not numeric.
                    For Each KoufuShinseiClass In ary

                        If clsCommon.CheckSetValue(KoufuShinseiClass.strCertificationId) _
                        AndAlso clsCommon.CheckSetValue(KoufuShinseiClass.strShinseiSerialNumber) Then
                            searchList.Add(KoufuShinseiClass.strCertificationId, CInt(KoufuShinseiClass.strShinseiSerialNumber))
                        End If

                    Next

                    '学校シリアル番号のチェック
                    bRetChkFlg = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, searchList, False, True)

                    ' After a failed serial check, the CSV file is left in place, unlike after a
                    ' failed change-count check.
                    If Not bRetChkFlg Then
                        g_iDispMode = enDispMode.eDefault
                        Call dispParts(g_iDispMode)
                        Return CsvFileInput
                    End If

                    '変更回数のチェック
                    bChkModifyFlg = clsCsvCommon.CheckModifyTimesForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)

                    ' After a failed change-count check, the CSV is deleted before the method
                    ' returns False, so the same file cannot be reloaded.
                    If Not bChkModifyFlg Then
                        'CSV削除
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                        g_iDispMode = enDispMode.eDefault
                        Call dispParts(g_iDispMode)
                        Return CsvFileInput
                    End If

                    ' A positive stored serial that equals the file's serial only triggers the
                    ' MSG_018 notice; the merge still continues and the stored serial is then
                    ' overwritten.
                    If g_iSchoolSerialNo > 0 AndAlso g_iSchoolSerialNo = g_iCsvSchoolSerialNo Then
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", "", "", ""), _
                                            MessageBoxIcon.Asterisk, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxDefaultButton.Button1)
                    End If
                    g_iSchoolSerialNo = g_iCsvSchoolSerialNo

                    'T_KOUFUINFOへINSERT(1件のみ)
                    If g_dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                        ' The table is kept at one row. An existing row 0 is overwritten field by
                        ' field, so values that are not assigned here keep their old contents.
                        g_dstData.Tables("T_KOUFUINFO").Rows.Add()
                    End If
                    With g_dstData.Tables("T_KOUFUINFO").Rows(0)
                        .Item("TDFK_ID") = ary(2).strSchoolTdkfId
                        .Item("SCHOOL_SYU") = ary(2).strSchoolSyu
                        .Item("SCHOOL_ID") = ary(2).strSchoolId
                        .Item("COURSE") = ary(2).strSchoolCourse
                        .Item("TARGET_YEAR") = ary(0).strTargetYear
                        .Item("APPLY_TIMES") = ary(3).strApplyTimes
                        .Item("APPLY_BUNSYO_NO") = ary(3).strApplyBunsyoNo
                        ' CDate throws on a date string it cannot parse, which aborts the merge
                        ' through the Catch before any student row is touched.
                        .Item("APPLY_DAY") = CDate(ary(3).strApplyDay)
                        .Item("TARGET_STUDENT_CNT") = ary(3).strStudentNum
                        ' When the amount is not numeric, APPLY_KINGAKU keeps its previous value,
                        ' or the column default on a freshly added row.
                        If Long.TryParse(ary(3).strApplyAmount, lngWK) = True Then
                            .Item("APPLY_KINGAKU") = CLng(lngWK)
                        End If
                        .Item("STATUS") = "0"
                    End With

                    'T_KANENDO_SIKYU_INFOへINSERT(1件のみ)
                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()
                    End If
                    ' The school keys, year and apply count are copied from the same header rows
                    ' as T_KOUFUINFO, so both one-row tables describe the same application.
                    With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                        .Item("TDFK_ID") = ary(2).strSchoolTdkfId
                        .Item("SCHOOL_SYU") = ary(2).strSchoolSyu
                        .Item("SCHOOL_ID") = ary(2).strSchoolId
                        .Item("COURSE") = ary(2).strSchoolCourse
                        .Item("TARGET_YEAR") = ary(0).strTargetYear
                        .Item("APPLY_TIMES") = ary(3).strApplyTimes
                        If Long.TryParse(ary(3).strApplyAmountSum, lngWK) = True Then
                            .Item("APPLY_KINGAKU") = CLng(lngWK)
                        End If

                        If Long.TryParse(ary(3).strApplyAmountSum, lngWK) = True Then
                            .Item("APPLY_KINGAKU") = CLng(lngWK)
                        End If

                        .Item("BIKOU") = ary(3).strBikou
                    End With

                    'T_SHINSEIINFOへINSERT
                    '対象者数分ループ
                    For i As Integer = 4 To ary.Count - 1
                        Dim aryShinsei As DataRow()
                        Dim aryKojinKoufu As DataRow()

                        ' Single quotes in the id are doubled for the DataTable filter syntax, so
                        ' an id A'1 becomes the filter CERTIFICATION_ID='A''1'.
                        aryShinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & Replace(CStr(ary(i).strCertificationId), "'", "''") & "'")
                        aryKojinKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & Replace(CStr(ary(i).strCertificationId), "'", "''") & "'")


                        '申請情報が取得できなかった場合
                        If aryShinsei.Length = 0 Then
                            ' A student with no existing application row gets a new row with fixed
                            ' kubun and status codes. The apply day comes from header row 3, not
                            ' from the student row.
                            Dim dr As DataRow = g_dstData.Tables("T_SHINSEIINFO").NewRow
                            With dr
                                .Item("CERTIFICATION_ID") = ary(i).strCertificationId
                                .Item("SERIAL_NUMBER") = ary(i).strShinseiSerialNumber
                                .Item("APPLY_KUBUN") = "09"
                                .Item("APPLY_DAY") = CDate(ary(3).strApplyDay)
                                .Item("START_YM") = ary(i).strStartYm
                                .Item("STATUS") = "2"
                            End With
                            'INSERT
                            g_dstData.Tables("T_SHINSEIINFO").Rows.Add(dr)
                        Else
                            ' For an existing application row, only the serial number and start
                            ' month are refreshed; kubun, status and apply day keep their stored
                            ' values.
                            aryShinsei(0).Item("SERIAL_NUMBER") = ary(i).strShinseiSerialNumber
                            aryShinsei(0).Item("START_YM") = ary(i).strStartYm
                        End If

                        '個人交付情報が取得できなかった場合
                        If aryKojinKoufu.Length = 0 Then
                            Dim drKoufu As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow
                            With drKoufu
                                .Item("CERTIFICATION_ID") = ary(i).strCertificationId
                                .Item("TARGET_YEAR") = ary(0).strTargetYear
                                .Item("APPLY_TIMES") = ary(i).strShinseiSerialNumber
                                .Item("APPLY_BUNSYO_NO") = ary(i).strKojinApplyBunsyoNo
                                .Item("APPLY_KINGAKU") = ary(i).strApplyAmount
                                ' Each aryMonth entry is a four-string list in the order base, A,
                                ' B, C. For example, j = 3 reads aryMonth(2) into BASE_3, ADDA_3,
                                ' ADDB_3 and ADDC_3, so aryMonth must hold at least 12 entries.
                                For j As Integer = 1 To 12
                                    .Item("BASE_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(0)
                                    .Item("ADDA_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(1)
                                    .Item("ADDB_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(2)
                                    .Item("ADDC_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(3)
                                Next
                                .Item("DECIDE_BASE_SUM") = ary(i).strDecideBaseSum
                                .Item("DECIDE_ADDA_SUM") = ary(i).strDecideAddaSum
                                .Item("DECIDE_ADDB_SUM") = ary(i).strDecideAddbSum
                                .Item("DECIDE_ADDC_SUM") = ary(i).strDecideAddcSum
                                .Item("DECIDE_SUM") = ary(i).strDecideSum
                                .Item("BIKOU") = ary(i).strBikou
                            End With
                            g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(drKoufu)
                        Else
                            ' An existing personal-grant row has its amounts, monthly values and
                            ' sums replaced. Its TARGET_YEAR and APPLY_TIMES are left as they
                            ' were.
                            aryKojinKoufu(0).Item("APPLY_BUNSYO_NO") = ary(i).strApplyBunsyoNo
                            aryKojinKoufu(0).Item("APPLY_KINGAKU") = ary(i).strApplyAmount

                            aryKojinKoufu(0).Item("APPLY_BUNSYO_NO") = ary(i).strKojinApplyBunsyoNo

                            For j As Integer = 1 To 12
                                aryKojinKoufu(0).Item("BASE_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(0)
                                aryKojinKoufu(0).Item("ADDA_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(1)
                                aryKojinKoufu(0).Item("ADDB_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(2)
                                aryKojinKoufu(0).Item("ADDC_" & j.ToString) = DirectCast(DirectCast(ary(i).aryMonth, ArrayList)(j - 1), List(Of String))(3)
                            Next
                            aryKojinKoufu(0).Item("DECIDE_BASE_SUM") = ary(i).strDecideBaseSum
                            aryKojinKoufu(0).Item("DECIDE_ADDA_SUM") = ary(i).strDecideAddaSum
                            aryKojinKoufu(0).Item("DECIDE_ADDB_SUM") = ary(i).strDecideAddbSum
                            aryKojinKoufu(0).Item("DECIDE_ADDC_SUM") = ary(i).strDecideAddcSum
                            aryKojinKoufu(0).Item("DECIDE_SUM") = ary(i).strDecideSum
                            aryKojinKoufu(0).Item("BIKOU") = ary(i).strBikou
                        End If
                    Next
                End If

                'データ反映
                g_dstData.AcceptChanges()

                '各種合計金額の項目をデータテーブル化
                Call createKojinGokeiInfoTable()

                '画面反映
                g_iDispMode = enDispMode.eCsvIn
                ' Setting eCsvIn before both display calls makes the data fill and the control
                ' states follow the imported state.
                Call setDispData(g_iDispMode)
                Call dispParts(g_iDispMode)

                'CSV削除
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), _
                                       MessageBoxIcon.Asterisk, _
                                       MessageBoxButtons.OK, _
                                       MessageBoxDefaultButton.Button1)
            Else
                ' The column number and the message produced by InputCSV are passed into MSG_005
                ' so that the warning shows where parsing stopped.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", errColumn.ToString, message, ""), _
                                            MessageBoxIcon.Exclamation, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxDefaultButton.Button1)
                g_iDispMode = enDispMode.eDefault
                Call dispParts(g_iDispMode)
                Return CsvFileInput
            End If

            ' True is returned after a merge; a read failure that showed MSG_005 and the
            ' early exits for an empty base table or a failed serial or change-count check
            ' return False.
            CsvFileInput = True
        Catch ex As Exception
            ' The False value is not seen by callers, because the rethrow below ends the call with
            ' the exception. The Finally trace line is still written.
            CsvFileInput = False
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]CsvFileInput：終了", Nothing)
        End Try
    End Function

End Class
