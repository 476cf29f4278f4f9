' Builds a CSV export of unit-based student applications from the form's dstData tables and writes
' it to a timestamped file. Each base row is paired with every income row that has the same
' CERTIFICATION_ID, and the group info rows for that ID decide how many CSV lines the pair
' produces. All lines are gathered in memory first. Only after that is the output folder checked,
' the file written and a completion message shown, with trace logging around the whole routine.
Imports KSS3
Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "Constants"

	' フォームID

	' テーブル名

#End Region

#Region "Field"


#End Region


    ''' <summary>
    ''' Compares every base row with every income row, so the work grows with the product of the two
    ''' tables' row counts. Only pairs whose CERTIFICATION_ID values are equal produce output.
    ''' </summary>
    Private Sub CsvOutTempUnitStudent()
        Dim strFileName As String = Nothing
        Dim strFilePath As String = Nothing
        Dim strOutPath As String = Nothing

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CsvOutTempUnitStudent：開始", Nothing)
            ' Holds one object array per CSV line, in the order the loops visit the matched pairs.
            ' It is handed to the CSV writer as a whole.
            Dim detailDataAry As New ArrayList
            Dim lineAry As New ArrayList

            Dim groupInfoRows() As DataRow

            lineAry.Clear()
            For Each baseRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                For Each syunyuRow As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Rows
                    'CSV出力文字列編集
                    If baseRow("CERTIFICATION_ID") = syunyuRow("CERTIFICATION_ID") Then
                        ' Single quotes in the ID are doubled so the DataTable.Select filter stays
                        ' a valid string literal. For example, an ID of A'1 becomes the filter
                        ' CERTIFICATION_ID = 'A''1'.
                        groupInfoRows = dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID = '" + baseRow("CERTIFICATION_ID").ToString().Replace("'", "''") + "'")

                        ' When no group rows exist, the pair yields exactly one line of 18 fields:
                        ' 10 from the base row, 7 from the income row and the base BIKOU.
                        If (groupInfoRows.Count() = 0) Then
                            lineAry.Add(baseRow("REGISTER_ID"))                                                 '（登録番号）
                            lineAry.Add(baseRow("NAME"))                                              '生徒指名
                            lineAry.Add(baseRow("NAME_KANA"))                                                 'フリガナ
                            ' Date columns go through clsCommon.cnvDateTime before they are
                            ' stored, unlike the other columns, which are stored as the raw row
                            ' values.
                            lineAry.Add(clsCommon.cnvDateTime(baseRow("BIRTHDAY")))                                            '生年月日
                            lineAry.Add(baseRow("ADDRESS"))                                                '生徒住所
                            lineAry.Add(clsCommon.cnvDateTime(baseRow("APPLY_DAY")))                                     '申請日
                            lineAry.Add(baseRow("CREDIT_UNIT_FEES"))                                              '単位分
                            lineAry.Add(baseRow("CREDIT_REDUCE_FEES"))                                            '単位分(減免)
                            lineAry.Add(baseRow("ZANKIKAN"))                                               '残期間(月数)
                            lineAry.Add(baseRow("ALL_UNITS"))                                               '総単位数
                            lineAry.Add(syunyuRow("SHINSEI_SHINAI_FLG"))                                        '保護者　同意
                            lineAry.Add(syunyuRow("GUARDIAN_1_KAKUNIN"))                                        '受給資格の有無
                            lineAry.Add(syunyuRow("GUARDIAN_1_INCOME"))                                          '年収額
                            lineAry.Add(syunyuRow("GUARDIAN_1_INCOME_2"))                                          '備考　欄
                            lineAry.Add(syunyuRow("GUARDIAN_2_KAKUNIN"))                                        '受給資格の有無
                            lineAry.Add(syunyuRow("GUARDIAN_2_INCOME"))                                        '年収額
                            lineAry.Add(syunyuRow("GUARDIAN_2_INCOME_2"))                                        '備考　欄
                            lineAry.Add(baseRow("BIKOU"))  '教室　職員欄(その他)

                            ' ArrayList.ToArray copies the current fields into a new array, so
                            ' clearing lineAry afterwards does not empty the stored line.
                            detailDataAry.Add(lineAry.ToArray())
                            lineAry.Clear()
                        Else
                            ' Each group row yields its own line. A certification with 2 group
                            ' rows therefore gives 2 lines that repeat the same 18 student fields
                            ' and differ only in the group columns.
                            For i As Integer = 0 To groupInfoRows.Count() - 1 Step 1
                                lineAry.Add(baseRow("REGISTER_ID"))                                                 '（登録番号）
                                lineAry.Add(baseRow("NAME"))                                              '生徒指名
                                lineAry.Add(baseRow("NAME_KANA"))                                                 'フリガナ
                                lineAry.Add(clsCommon.cnvDateTime(baseRow("BIRTHDAY")))                                            '生年月日
                                lineAry.Add(baseRow("ADDRESS"))                                                '生徒住所
                                lineAry.Add(clsCommon.cnvDateTime(baseRow("APPLY_DAY")))                                     '申請日
                                lineAry.Add(baseRow("CREDIT_UNIT_FEES"))                                              '単位分
                                lineAry.Add(baseRow("CREDIT_REDUCE_FEES"))                                            '単位分(減免)
                                lineAry.Add(baseRow("ZANKIKAN"))                                               '残期間(月数)
                                lineAry.Add(baseRow("ALL_UNITS"))                                               '総単位数
                                lineAry.Add(syunyuRow("SHINSEI_SHINAI_FLG"))                                        '保護者　同意
                                lineAry.Add(syunyuRow("GUARDIAN_1_KAKUNIN"))                                        '受給資格の有無
                                lineAry.Add(syunyuRow("GUARDIAN_1_INCOME"))                                          '年収額
                                lineAry.Add(syunyuRow("GUARDIAN_1_INCOME_2"))                                          '備考　欄
                                lineAry.Add(syunyuRow("GUARDIAN_2_KAKUNIN"))                                        '受給資格の有無
                                lineAry.Add(syunyuRow("GUARDIAN_2_INCOME"))                                        '年収額
                                lineAry.Add(syunyuRow("GUARDIAN_2_INCOME_2"))                                        '備考　欄
                                lineAry.Add(baseRow("BIKOU"))  '教室　職員欄(その他)

                                ' The five group columns are appended after the shared 18, so
                                ' lines with groups have 23 fields while lines without groups have
                                ' 18.
                                lineAry.Add(groupInfoRows(i)("GROUP_NAME"))    'グループ名
                                lineAry.Add(groupInfoRows(i)("UNITS"))     '総単位数
                                lineAry.Add(clsCommon.cnvDateTime(groupInfoRows(i)("START_YM")))   '開講日
                                lineAry.Add(groupInfoRows(i)("REGISTER_KIKAN"))    '登録期間
                                lineAry.Add(groupInfoRows(i)("BIKOU"))  '教室　職員欄(その他)

                                detailDataAry.Add(lineAry.ToArray())
                                lineAry.Clear()
                            Next
                        End If
                    End If
                Next
            Next

            '出力先情報を保持
            strOutPath = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報")

            '出力先フォルダの確認
            If Not clsCommon.funcCheckFolder(strOutPath) Then
                ' Leaving here skips the file write and the completion message. The Finally block
                ' still runs.
                Exit Sub
            End If

            ' 一時ファイル名
            strFileName = "student_units_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".csv"
            ' The file goes into the 00_生徒情報 subfolder of the configured CSV output folder, which
            ' was checked above.
            strFilePath = System.IO.Path.Combine(strOutPath, strFileName)
            'CSV書き込み
            clsCsvCommon.OutputCSV(strFilePath, detailDataAry, False, False)

            ' MSG_025 is shown only after OutputCSV returns without throwing.
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_025", "", "", ""), _
                                                MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' Any exception from the table lookups, the folder check or the write ends up here, so
            ' the completion message is not shown.
            clsCommon.subException(Me, ex)
        Finally

            ' Runs after success, after the early Exit Sub and after an exception alike.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CsvOutTempUnitStudent：開始", Nothing)
        End Try

    End Sub

End Class
