' Imports a grant application CSV into the form's in-memory dataset and refreshes the screen. It
' first re-reads the school's data, then reads the file through clsCsvCommon.InputCSV and checks
' the application and modification counts against the school's history. Rows that pass are copied
' in: the header rows go into the single-row grant tables, and each student row is inserted or
' updated by certification ID. The steps share form-level state (g_dstData, g_iDispMode and the
' g_iCsv* counters), and each early return calls dispParts in input mode. Option Strict Off lets
' the ArrayList items be read by field name through late binding.
Option Strict Off

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports VB = Microsoft.VisualBasic

Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   機能      : CSVファイルを読み込みデータを保管する
    '
    '   返り値    : True:正常 False:異常
    '
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean

        ' Returns False when the school is gone, a count check fails or the CSV read fails.
        Dim bolRtn As Boolean = False
        'メソッド名
        Const THIS_METHOD_NAME As String = "CsvFileInput"
        ' Passed to InputCSV along with strErrInf; on a failed read, both values are put into the
        ' MSG_005 warning.
        Dim iIncnt As Integer = 0                               'ファイルから読み込んだ件数
        Dim strErrInf As String = String.Empty                  'エラー時の行、項目名
        Dim lngWork As Long = 0
        ' Maps each certification ID to its integer application serial number, for the rows that
        ' carry both values; it is passed to CheckSerialNoForPR.
        Dim hashOldFile As New Hashtable
        Dim ArryHEADWK As ArrayList
        Dim bFlg As Boolean
        Dim bStsFlag As Boolean = False
        Dim bSerialNoFlag As Boolean = False
        Try
            ' The matching end entry is written in Finally, so the trace closes even when an
            ' exception escapes.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[交付申請確認 ]" & THIS_METHOD_NAME & "：開始", Nothing)

            '------------------------------------------------------------------------------------------------------
            'データセットを再検索を行なう
            '------------------------------------------------------------------------------------------------------
            'データを再取得する
            dataSearch(g_dstData, C_ENTRY_MODE)
            '現在の内容を更新する
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                '学校が削除されていた場合
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' Switching to input mode and calling dispParts resets the controls before False
                ' is returned.
                g_iDispMode = C_INPUT_MODE
                dispParts(g_iDispMode)
                Return bolRtn
            End If

            '------------------------------------------------------------------------------------------------------
            'ＣＳＶファイル読み込み処理
            '------------------------------------------------------------------------------------------------------
            ArryHEADWK = New ArrayList
            ' The parsed rows arrive in ArryHEADWK as csvInKoufuShinsei items, and bFlg tells
            ' whether the read succeeded.
            bFlg = clsCsvCommon.InputCSV(11, p_strFileName, ArryHEADWK, iIncnt, strErrInf)

            If bFlg = True Then
                ' Rows 0 to 3 are header rows and rows from 4 on are students, so a file with the
                ' header rows alone is checked and written with no student.
                If ArryHEADWK.Count >= 4 Then

                    ' Row 0 carries the file name, the application count and the modification
                    ' count.
                    g_strInCsvFileName = ArryHEADWK(0).strCSVFileName
                    '申請回数
                    g_iCsvSchoolSerialNo = 0
                    ' A value that does not parse leaves the counter at 0. For example, "3" gives
                    ' 3, while an empty or non-numeric field gives 0.
                    If Long.TryParse(ArryHEADWK(0).strSinSeiKai, lngWork) = True Then
                        g_iCsvSchoolSerialNo = lngWork
                    End If
                    '修正回数
                    g_iCsvModifyNo = 0
                    If Long.TryParse(ArryHEADWK(0).strSyuuseiKai, lngWork) = True Then
                        g_iCsvModifyNo = lngWork
                    End If

                    ' Every item is visited, header rows included, so any header row that has both
                    ' an ID and a serial number is added to the table too.
                    Dim strCsvdata As clsCsvCommon.csvInKoufuShinsei
                    For Each strCsvdata In ArryHEADWK
                        If clsCommon.CheckSetValue(strCsvdata.strCertificationId) AndAlso clsCommon.CheckSetValue(strCsvdata.strShinseiSerialNumber) Then
                            ' Hashtable.Add throws ArgumentException on a repeated certification
                            ' ID, and CInt throws on a non-numeric serial number; either one
                            ' leaves through the Catch block.
                            hashOldFile.Add(strCsvdata.strCertificationId, CInt(strCsvdata.strShinseiSerialNumber))
                        End If
                    Next strCsvdata
                    ' When this check fails, the method returns without removing the temporary
                    ' CSV, unlike the modification-count check below.
                    bSerialNoFlag = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, hashOldFile, False, True)
                    If bSerialNoFlag = False Then
                        g_iDispMode = C_INPUT_MODE
                        dispParts(g_iDispMode)
                        Return bolRtn
                    End If
                    ' Returns False when the history already holds the same application count and
                    ' modification count.
                    bStsFlag = clsCsvCommon.CheckModifyTimesForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)
                    If bStsFlag = False Then
                        '申請履歴に同一の申請回数と修正回数が存在する場合の処理
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        g_iDispMode = C_INPUT_MODE
                        dispParts(g_iDispMode)
                        Return bolRtn
                    End If

                    ' The working serial number is adopted only after both checks pass, so a
                    ' rejected file leaves g_iSchoolSerialNo unchanged.
                    g_iSchoolSerialNo = g_iCsvSchoolSerialNo

                    '交付情報を設定する
                    If g_dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                        ' An empty row is added so that Rows(0) exists; an existing row is
                        ' overwritten in place.
                        g_dstData.Tables("T_KOUFUINFO").Rows.Add()
                    End If
                    With g_dstData.Tables("T_KOUFUINFO").Rows(0)
                        ' Row 2 supplies the school keys, row 0 the year, and row 3 the
                        ' application values.
                        .Item("TDFK_ID") = ArryHEADWK(2).strSchoolTdkfId                       '都道府県ID
                        .Item("SCHOOL_SYU") = ArryHEADWK(2).strSchoolSyu
                        .Item("SCHOOL_ID") = ArryHEADWK(2).strSchoolId                         '学校ID
                        .Item("COURSE") = ArryHEADWK(2).strSchoolCourse                        '課程
                        .Item("TARGET_YEAR") = ArryHEADWK(0).strTargetYear                     '年度
                        .Item("APPLY_TIMES") = ArryHEADWK(3).strApplyTimes                     '申請回数
                        .Item("APPLY_BUNSYO_NO") = ArryHEADWK(3).strApplyBunsyoNo              '文書番号
                        ' If strApplyDay is not a valid date, CDate throws and the exception
                        ' reaches the caller through the Catch block.
                        .Item("APPLY_DAY") = CDate(ArryHEADWK(3).strApplyDay)                  '申請日
                        .Item("TARGET_STUDENT_CNT") = ArryHEADWK(3).strStudentNum              '該当者数
                        .Item("APPLY_KINGAKU") = ArryHEADWK(3).strApplyAmount                  '申請金額
                        ' Each import sets the status back to "0".
                        .Item("STATUS") = "0"                                                  'ステータス
                    End With

                    '監査用交付情報を設定する
                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()

                    End If
                    With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                        .Item("TDFK_ID") = ArryHEADWK(2).strSchoolTdkfId                       '都道府県ID
                        .Item("SCHOOL_SYU") = ArryHEADWK(2).strSchoolSyu
                        .Item("SCHOOL_ID") = ArryHEADWK(2).strSchoolId                         '学校ID
                        .Item("COURSE") = ArryHEADWK(2).strSchoolCourse                        '課程
                        .Item("TARGET_YEAR") = ArryHEADWK(0).strTargetYear                     '年度
                        .Item("APPLY_TIMES") = ArryHEADWK(3).strApplyTimes                     '申請回数
                        ' The amount is written only when strApplyAmountSum parses as a Long;
                        ' otherwise the row keeps its previous APPLY_KINGAKU.
                        If Long.TryParse(ArryHEADWK(3).strApplyAmountSum, lngWork) = True Then
                            .Item("APPLY_KINGAKU") = lngWork                                   '申請金額
                        End If
                        .Item("BIKOU") = ArryHEADWK(3).strBikou                                '備考

                    End With

                    Dim lngKeyCnt As Integer
                    Dim dataRowsKojin() As DataRow
                    Dim dataRowsSinsei() As DataRow
                    Dim dataRowWork As DataRow = Nothing
                    Dim dataRowWork2 As DataRow = Nothing
                    '０４件目以降は、個人毎の交付申請情報
                    For lngKeyCnt = 4 To ArryHEADWK.Count - 1
                        '認定IDが申請情報データテーブルに存在するかを検索する
                        dataRowsSinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & ArryHEADWK(lngKeyCnt).strCertificationId & "'")
                        '認定IDが個人交付情報データテーブルに存在するかを検索する
                        dataRowsKojin = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & ArryHEADWK(lngKeyCnt).strCertificationId & "'")
                        ' A new application row gets kubun "08", the header's apply day from row
                        ' 3, and status "2".
                        If dataRowsSinsei.Length = 0 Then
                            '申請情報が登録されていなかった場合新規追加を行う
                            dataRowWork = g_dstData.Tables("T_SHINSEIINFO").NewRow()

                            With dataRowWork
                                .Item("CERTIFICATION_ID") = ArryHEADWK(lngKeyCnt).strCertificationId
                                ' SERIAL_NUMBER holds the string from the CSV as it is; unlike the
                                ' hash table above, it is not converted with CInt.
                                .Item("SERIAL_NUMBER") = ArryHEADWK(lngKeyCnt).strShinseiSerialNumber
                                .Item("APPLY_KUBUN") = "08"
                                .Item("APPLY_DAY") = CDate(ArryHEADWK(3).strApplyDay)
                                .Item("START_YM") = ArryHEADWK(lngKeyCnt).strStartYm
                                .Item("STATUS") = "2"                                  '処理状況「外部取込」
                            End With
                            g_dstData.Tables("T_SHINSEIINFO").Rows.Add(dataRowWork)
                        Else
                            'すでに申請情報が登録されていた場合は更新を行う
                            dataRowsSinsei(0).Item("START_YM") = ArryHEADWK(lngKeyCnt).strStartYm
                        End If

                        ' The personal grant table is checked separately from the application
                        ' table, so a student can be new in one table and already present in the
                        ' other.
                        If dataRowsKojin.Length = 0 Then
                            dataRowWork2 = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow()

                            With dataRowWork2
                                .Item("CERTIFICATION_ID") = ArryHEADWK(lngKeyCnt).strCertificationId       '認定ID
                                .Item("TARGET_YEAR") = ArryHEADWK(0).strTargetYear                                        '年度
                                ' APPLY_TIMES comes from the student's own serial number, not from
                                ' the header's application count.
                                .Item("APPLY_TIMES") = ArryHEADWK(lngKeyCnt).strShinseiSerialNumber             '申請回数
                                .Item("APPLY_BUNSYO_NO") = ArryHEADWK(lngKeyCnt).strKojinApplyBunsyoNo      '申請文書番号
                                .Item("APPLY_KINGAKU") = ArryHEADWK(lngKeyCnt).strApplyAmount      '申請金額
                                For iCountWk As Integer = 1 To 12
                                    ' aryMonth holds one List(Of String) per month, and indexes 0
                                    ' to 3 fill BASE, ADDA, ADDB and ADDC. For example, iCountWk 3
                                    ' reads aryMonth(2) into BASE_3 through ADDC_3. Fewer than 12
                                    ' months or fewer than four values throws
                                    ' ArgumentOutOfRangeException.
                                    .Item("BASE_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(0)
                                    .Item("ADDA_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(1)
                                    .Item("ADDB_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(2)
                                    .Item("ADDC_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(3)
                                Next iCountWk
                                ' The four decided amounts and their total are copied as strings
                                ' from the CSV; no sum is computed here.
                                .Item("DECIDE_BASE_SUM") = ArryHEADWK(lngKeyCnt).strDecideBaseSum                       '確定基本分
                                .Item("DECIDE_ADDA_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddaSum                       '確定加算額A
                                .Item("DECIDE_ADDB_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddbSum                       '確定加算額B
                                .Item("DECIDE_ADDC_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddcSum                       '確定加算額C
                                .Item("DECIDE_SUM") = ArryHEADWK(lngKeyCnt).strDecideSum                                'システム入力値
                                .Item("BIKOU") = ArryHEADWK(lngKeyCnt).strBikou                                         '備考
                            End With
                            g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(dataRowWork2)
                        Else
                            'すでに個人交付情報が登録されていた場合は更新を行う
                            With dataRowsKojin(0)
                                ' An existing personal row keeps its CERTIFICATION_ID, TARGET_YEAR
                                ' and APPLY_TIMES, and the columns below are overwritten from the
                                ' student row.
                                .Item("APPLY_BUNSYO_NO") = ArryHEADWK(lngKeyCnt).strApplyBunsyoNo          '申請文書番号
                                .Item("APPLY_KINGAKU") = ArryHEADWK(lngKeyCnt).strApplyAmount          '申請金額
                                .Item("APPLY_BUNSYO_NO") = ArryHEADWK(lngKeyCnt).strKojinApplyBunsyoNo          '申請文書番号
                                For iCountWk As Integer = 1 To 12
                                    .Item("BASE_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(0)
                                    .Item("ADDA_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(1)
                                    .Item("ADDB_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(2)
                                    .Item("ADDC_" & iCountWk.ToString) = CType(CType(ArryHEADWK(lngKeyCnt).aryMonth, ArrayList)(iCountWk - 1), List(Of String))(3)
                                Next iCountWk
                                .Item("DECIDE_BASE_SUM") = ArryHEADWK(lngKeyCnt).strDecideBaseSum                       '確定基本分
                                .Item("DECIDE_ADDA_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddaSum                       '確定加算額A
                                .Item("DECIDE_ADDB_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddbSum                       '確定加算額B
                                .Item("DECIDE_ADDC_SUM") = ArryHEADWK(lngKeyCnt).strDecideAddcSum                       '確定加算額C
                                .Item("DECIDE_SUM") = ArryHEADWK(lngKeyCnt).strDecideSum                                'システム入力値
                                .Item("BIKOU") = ArryHEADWK(lngKeyCnt).strBikou
                            End With
                        End If
                    Next

                End If

                ' Sets the RowState of every row to Unchanged, so the imported rows no longer
                ' count as added or modified. This also runs when ArryHEADWK held fewer than four
                ' rows.
                g_dstData.AcceptChanges()             '上記で追加、更新した内容を確定しコミットを行なう

                '個人　合計表示テーブル生成
                createKojinGokeiInfoTable()

                '------------------------------------------------------------------------------------------------------
                'データグリッドに最新の情報を設定する
                '------------------------------------------------------------------------------------------------------
                g_iDispMode = C_ENTRY_MODE
                'データグリッド設定
                setDispData(g_iDispMode)
                ' dispParts runs after setDispData, so the controls are set for entry mode once
                ' the grid holds the new data.
                dispParts(g_iDispMode)

                'テンポラリー削除
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                ' The completion message appears only after the temporary file has been removed.
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            Else
                ' The warning text receives the count and the error location that InputCSV
                ' reported.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iIncnt.ToString, strErrInf, ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                g_iDispMode = C_INPUT_MODE
                dispParts(g_iDispMode)
                Return bolRtn
            End If

            ' Reached only after a successful read, including the case where fewer than four rows
            ' came in.
            bolRtn = True


        Catch ex As Exception
            bolRtn = False
            ' The exception goes to the caller; the Finally block still writes the end log first.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[交付申請確認 ]" & THIS_METHOD_NAME & "：終了", Nothing)
        End Try
        ' Returns True after a successful import; the early returns above give False.
        Return bolRtn

    End Function

End Class
