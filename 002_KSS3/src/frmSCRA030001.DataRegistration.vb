' Writes an applicant batch from the form's dataset into the school database, writes a
' record-typed CSV of the same batch, and checks the batch before saving. dataInsert uses one
' transaction to refresh each certification ID's rows in the work (W_) tables, and also in the
' main (T_) tables unless the row's STATUS is 4. It stores the new application and modification
' numbers in form fields, and csvFileOut writes those numbers into its header row. chkParam blocks
' saving when a row has STATUS 2 or a bad register ID. It also calls DuplicateDataSearch, which
' marks the first clashing row with STATUS 2 so that later checks stop on it.
Option Explicit On

Imports System.IO
Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "Private定数宣言"

    'テーブル

#End Region

#Region "Private変数宣言"

#End Region

#Region "データインサート"

    ''' <summary>
    ''' データインサート
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function dataInsert() As Boolean
        ' The function stays False unless Commit is reached, because the inner Catch logs and
        ' rolls back without rethrowing. The caller therefore sees a False return for a failed
        ' save, not an exception.
        dataInsert = False

        Try

            Using MyDbCommon As New clsDBCommon

                Try

                    ' All statements from BeginTransaction to Commit form one unit, so a failure
                    ' on any certification ID undoes the deletes and inserts already done for
                    ' earlier IDs.
                    MyDbCommon.Open(strSchoolFile)

                    MyDbCommon.BeginTransaction()

                    '申請No取得
                    Dim dtSrlMax As New DataTable
                    Dim iSrlMax As Integer
                    ' The next application number is the current maximum plus one. For example, a
                    ' query returning SRL_MAX 7 sets iSinseiNo to 8. csvFileOut later writes this
                    ' value into its header row.
                    MyDbCommon.Fill(CreateSQL_JksStateMaxGet, dtSrlMax)
                    iSinseiNo = dtSrlMax.Rows(0)("SRL_MAX") + 1

                    '訂正No取得
                    Dim dtNoMax As New DataTable
                    MyDbCommon.Fill(CreateSQL_ModifyMaxGet, dtNoMax)
                    ' The modification number is worked out the same way, for example MDFY_MAX 2
                    ' gives iModifyNo 3. It is kept in a form field for the CSV header.
                    iModifyNo = dtNoMax.Rows(0)("MDFY_MAX") + 1

                    'ワークの認定状況管理情報のSRL_MAX取得
                    Dim dtWorkSrlMax As New DataTable
                    MyDbCommon.Fill(CreateSQL_GetWorkJksStateMax, dtWorkSrlMax)
                    ' iSrlMax is taken from the work table's maximum and is passed only to the
                    ' work-table application inserts in the STATUS 4 branch.
                    iSrlMax = dtWorkSrlMax.Rows(0)("SRL_MAX") + 1

                    '認定状況管理情報インサート
                    MyDbCommon.Execute(CreateSQL_InsertSt())

                    '支援募集情報（基本情報／履修状況／加算情報／明細情報／包括情報）インサート

                    '申請情報
                    For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                        '認定ID
                        Dim strCertificationId As String = CType(drBase.Item("CERTIFICATION_ID"), String)
                        '認定ID（SQL・抽出条件用にシングルクォートをエスケープ）
                        Dim strCertificationIdSql As String = Replace(strCertificationId, "'", "''")
                        '行ID
                        Dim strRowId As String = CType(drBase.Item("ROW_ID"), String)
                        'ステータス
                        Dim strStatus As String = CType(drBase.Item("STATUS"), String)
                        ' STATUS 4 chooses the reuse branch, which touches W_ tables only. Every
                        ' other status clears and rewrites both the W_ and T_ tables for this
                        ' certification ID.
                        If strStatus <> 4 Then
                            '認定ID再利用しない場合
                            'ワークテーブル認定状況管理情報削除
                            MyDbCommon.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            '本テーブル認定状況管理情報削除
                            MyDbCommon.Execute("DELETE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            'SERIAL_MAX取得
                            Dim dtSerialMax As New DataTable
                            ' The serial maximum is read after the W_ and T_ application rows for
                            ' this ID have been deleted. The raw ID is passed here, while the
                            ' hand-built DELETE statements use the quote-doubled copy.
                            MyDbCommon.Fill(CreateSQL_ShinseiInfoMaxGet(strCertificationId), dtSerialMax)
                            Dim SerialMax As Integer = CType(dtSerialMax.Rows(0)("SERIAL_MAX") + 1, Integer)

                            '削除データインサート申請情報
                            MyDbCommon.Execute(CreateSQL_ShinseiInfoDelete(strCertificationId))
                            '削除データインサート
                            MyDbCommon.Execute(CreateSQL_InsertSinseiInfoSk(drBase, SerialMax))
                            ' Each person gets two application rows with consecutive serials. For
                            ' example, if SERIAL_MAX is 3, the first insert uses 4 and the second
                            ' uses 5. The income rows below are given the same second serial, 5.
                            MyDbCommon.Execute(CreateSQL_InsertSinseiInfoSy(drBase, SerialMax + 1))

                            '本テーブル収入インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            ' Each child table follows the same pattern: delete the ID's rows from
                            ' both tables, then insert every matching dataset row. Saving the same
                            ' ID again therefore replaces its rows rather than adding copies. The
                            ' DataTable.Select filter also needs the doubled quotes.
                            For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_InsertSyunyu(drSyunyu, SerialMax + 1))
                            Next

                            'ワークテーブル対象者基本情報削除
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            '本テーブル対象者基本情報削除
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            '本テーブル対象者基本情報インサート
                            For Each drBase_2 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                ' If the dataset holds several base rows with the same ID, each
                                ' outer pass deletes and reinserts all of them, so the end result
                                ' is the same as doing it once.
                                MyDbCommon.Execute(CreateSQL_InsertDaityouBase(drBase_2))
                            Next

                            '本テーブル対象者履修状況インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            For Each drState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                ' No rows are inserted when the dataset has no state rows for this
                                ' ID, but the earlier deletes still run. A save therefore empties
                                ' that table for the ID.
                                MyDbCommon.Execute(CreateSQL_IncJyuState(drState))
                            Next

                            '本テーブル対象者加算情報インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            For Each drKasan As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncJyuKasan(drKasan))
                            Next

                            '本テーブル対象者明細情報
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            For Each drDetail As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncJyuDtl(drDetail))
                            Next

                            'ワークテーブル対象者グループ情報削除
                            MyDbCommon.Execute("DELETE FROM W_GROUP_INFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            '本テーブル対象者グループ情報
                            MyDbCommon.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            ' Group info is deleted from both W_GROUP_INFO and T_GROUP_INFO before
                            ' its rows are inserted, matching the other child tables.
                            For Each drGroupInfo As DataRow In dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncGroupInfo(drGroupInfo))
                            Next

                            '本テーブル支援単位情報
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            MyDbCommon.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")
                            For Each drUnits As DataRow In dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncJyuTanni(drUnits))
                            Next
                        Else
                            '認定ID再利用する場合
                            'ワークテーブル認定状況管理情報削除
                            MyDbCommon.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            '申請情報
                            'SERIAL_MAX取得
                            Dim dtWorkSerialMax As New DataTable
                            ' The reuse branch takes its serial maximum from the work-side query
                            ' instead of the main-table one. The T_ rows for the ID are left as
                            ' they were.
                            MyDbCommon.Fill(CreateSQL_WorkShinseiInfoMaxGet(strCertificationId), dtWorkSerialMax)
                            Dim SerialMax As Integer = CType(dtWorkSerialMax.Rows(0)("SERIAL_MAX") + 1, Integer)

                            '削除データインサート(申請情報)
                            MyDbCommon.Execute(CreateSQL_WorkShinseiInfoDelete(strCertificationId))
                            ' The same serial pairing applies here: SerialMax for the first row
                            ' and SerialMax + 1 for the second. Both rows also receive iSrlMax,
                            ' read once before the loop, so every reused ID in one save shares
                            ' that value.
                            MyDbCommon.Execute(CreateSQL_InsertWorkSinseiInfoSk(drBase, SerialMax, iSrlMax))
                            MyDbCommon.Execute(CreateSQL_InsertWorkSinseiInfoSy(drBase, SerialMax + 1, iSrlMax))

                            '収入インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            ' Income rows are linked to the second application row through
                            ' SerialMax + 1, as in the non-reuse branch.
                            For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_InsertWorkSyunyu(drSyunyu, SerialMax + 1))
                            Next

                            '対象者基本情報インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drBase_2 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                ' Only W_JKSDAITYO_BASE is cleared and refilled here. The T_ base
                                ' rows for a reused ID keep their stored values.
                                MyDbCommon.Execute(CreateSQL_InsertWorkDaityouBase(drBase_2))
                            Next

                            '対象者履修状況
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncWorkJyuState(drState))
                            Next

                            '対象者加算情報インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drKasan As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncWorkJyuKasan(drKasan))
                            Next

                            '対象者明細情報インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drDetail As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                ' Detail, group and unit rows below are rebuilt in W_ tables only,
                                ' each by a delete followed by inserts of the matching dataset
                                ' rows.
                                MyDbCommon.Execute(CreateSQL_IncWorkJyuDtl(drDetail))
                            Next

                            'ワークテーブル対象者グループ情報削除
                            MyDbCommon.Execute("DELETE FROM W_GROUP_INFO WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drGroupInfo As DataRow In dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncWorkGroupInfo(drGroupInfo))
                            Next

                            '対象者支援単位情報インサート
                            MyDbCommon.Execute("DELETE FROM W_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & strCertificationIdSql & "'")

                            For Each drUnits As DataRow In dstData.Tables(T_JKSDAITYO_UNITS).Select("CERTIFICATION_ID= '" & strCertificationIdSql & "'")
                                MyDbCommon.Execute(CreateSQL_IncWorkJyuTanni(drUnits))
                            Next

                        End If
                    Next


                    ' Commit runs once, after every base row has been processed, so a partly
                    ' processed batch is never committed.
                    MyDbCommon.Commit()

                    '戻り値設定
                    dataInsert = True

                Catch ex As Exception
                    '例外の呼び出しもと(メソッド名等)、例外内容をログファイルに出力
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    ' The error is logged before the rollback, so the log keeps the original
                    ' exception even if the rollback itself fails. The Finally block closes the
                    ' connection on both success and failure.
                    MyDbCommon.Rollback()

                Finally
                    '切断
                    MyDbCommon.Close()

                End Try

            End Using

        Catch ex As Exception
            ' This reaches the caller only for exceptions raised outside the inner Try, or inside
            ' its Catch or Finally, such as a failure in Rollback or Close.
            Throw ex
        End Try

    End Function

#End Region

#Region "CSV作成"

    ''' <summary>
    ''' Pplan帳票CSVファイル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub csvFileOut()

        Try
            ' The trace entry marks the start of CSV creation. No matching end entry is written.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]csvFileOut：開始", Nothing)

            '出力情報配列作成
            Dim csvArray As New ArrayList
            ' One list is reused for every record. ToArray copies its current contents into a new
            ' array before Clear, so the rows already added to csvArray keep their values.
            Dim stRowData As New ArrayList

            '出力対象データ成形
            'ファイル情報
            stRowData.Clear()
            stRowData.Add(strCSVFileName)
            ' The certificate date control's text must parse as a date. For example, a control
            ' showing 2024/4/1 gives 2024/04/01 in the file.
            stRowData.Add(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd"))
            stRowData.Add(clsDefine._intShoriNendo)
            ' These are the numbers set by the most recent dataInsert run, so that run must happen
            ' before this method for the header to match the saved data.
            stRowData.Add(iSinseiNo)
            stRowData.Add(iModifyNo)
            csvArray.Add(stRowData.ToArray)

            '設置者
            stRowData.Clear()

            ' The school master must contain a row for the current prefecture, school type, school
            ' and course. Otherwise drSchool(0) throws, and the exception is rethrown to the
            ' caller.
            Dim drSchool() As DataRow = clsDefine._dtSchoolMaster.Select( _
                                                        "TDFK_ID = '" & clsDefine._strTDFKCode & _
                                                        "' AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & _
                                                        "' AND SCHOOL_ID = '" & clsDefine._strSchoolCode & _
                                                        "' AND COURSE = '" & clsDefine._strSchoolCource & "'" _
                                                        )

            Dim strSetsuByouKbn As String = drSchool(0).Item("SETTISYA_KBN").ToString            '設置者区分
            Dim strSetsuByouId As String = drSchool(0).Item("SETTISYA_ID").ToString            '設置者id（園番号）
            ' The setter is found through the setter class and ID stored on the school row. It
            ' must also exist in the setter master for the same prefecture.
            Dim drSetuByou() As DataRow = clsDefine._dtSettishaMaster.Select( _
                                                                                        "TDFK_ID = '" & clsDefine._strTDFKCode & _
                                                                                        "' AND SETTISYA_KBN = '" & strSetsuByouKbn & _
                                                                                        "' AND SETTISYA_ID = '" & strSetsuByouId & "'")

            ' The first field is the record type. Both the setter row and the facility row use
            ' "0", and they are told apart by their position after the header.
            stRowData.Add("0")
            stRowData.Add(drSetuByou(0).Item("TDFK_ID").ToString)
            stRowData.Add(drSetuByou(0).Item("SETTISYA_KBN").ToString)
            stRowData.Add(drSetuByou(0).Item("SETTISYA_ID").ToString)
            stRowData.Add(drSetuByou(0).Item("SETTISYA_NAME").ToString)
            stRowData.Add(drSetuByou(0).Item("DAIHYO_YAKU").ToString)
            stRowData.Add(drSetuByou(0).Item("DAIHYO_NAME").ToString)
            stRowData.Add(drSetuByou(0).Item("POST_NUMBER").ToString)
            stRowData.Add(drSetuByou(0).Item("ADDRESS1").ToString)
            stRowData.Add(drSetuByou(0).Item("ADDRESS2").ToString)
            stRowData.Add(drSetuByou(0).Item("ADDRESS3").ToString)

            csvArray.Add(stRowData.ToArray)

            '施設
            stRowData.Clear()
            stRowData.Add("0")
            stRowData.Add(drSchool(0).Item("TDFK_ID").ToString)
            stRowData.Add(drSchool(0).Item("SCHOOL_SYU").ToString)
            stRowData.Add(drSchool(0).Item("SCHOOL_ID").ToString)
            stRowData.Add(drSchool(0).Item("COURSE").ToString)
            stRowData.Add(drSchool(0).Item("SCHOOL_NAME").ToString)
            stRowData.Add(drSchool(0).Item("SETTISYA_KBN").ToString)
            stRowData.Add(drSchool(0).Item("SETTISYA_ID").ToString)
            stRowData.Add(drSchool(0).Item("YAKUSYOKU").ToString)
            stRowData.Add(drSchool(0).Item("DAIHYOSYA").ToString)
            stRowData.Add(drSchool(0).Item("ADDRESS1").ToString)
            stRowData.Add(drSchool(0).Item("ADDRESS2").ToString)
            stRowData.Add(drSchool(0).Item("ADDRESS3").ToString)
            stRowData.Add(drSchool(0).Item("MONTH_FEES").ToString)
            stRowData.Add(drSchool(0).Item("UNIT_FEES").ToString)
            stRowData.Add(drSchool(0).Item("SCHOOL_INJI").ToString)

            csvArray.Add(stRowData.ToArray)

            '対象者
            stRowData.Clear()

            ' For each person, at most one "1" row is written, followed by that person's "2" group
            ' rows, in dataset order.
            For Each drJkssin As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                '収入入力チェック
                For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Rows
                    ' Only the first income row with the same certification ID is used, because
                    ' Exit For stops the search. A person with no income row gets no "1" record
                    ' but can still get group records.
                    If drJkssin.Item("CERTIFICATION_ID") = drSyunyu.Item("CERTIFICATION_ID") Then
                        stRowData.Add("1")
                        stRowData.Add(clsDefine._strSchoolCode)
                        stRowData.Add(drJkssin.Item("CERTIFICATION_ID"))
                        stRowData.Add(drJkssin.Item("REGISTER_ID"))
                        stRowData.Add(drJkssin.Item("NAME"))
                        stRowData.Add(drJkssin.Item("NAME_KANA"))
                        stRowData.Add(clsCommon.cnvDateTime(drJkssin.Item("BIRTHDAY")))          '生年月日
                        stRowData.Add(drJkssin.Item("ADDRESS"))
                        stRowData.Add(drJkssin.Item("COURSE"))
                        stRowData.Add(clsCommon.cnvDateTime(drJkssin.Item("APPLY_DAY")))         '利用予定開始年月日
                        stRowData.Add(drJkssin.Item("CREDIT_UNIT_FEES"))
                        stRowData.Add(drJkssin.Item("CREDIT_REDUCE_FEES"))
                        ' Both limit columns come from the first row of drGendoMaster, so every
                        ' person's record carries the same limit values.
                        stRowData.Add(drGendoMaster(0).Item("UNIT_GENDO"))                       '支援単位数限度
                        stRowData.Add(drJkssin.Item("CREDIT_REGISTER_UNITS"))
                        stRowData.Add(drJkssin.Item("PLAN_PAY_AMOUNT"))
                        stRowData.Add(drJkssin.Item("ZANKIKAN"))
                        stRowData.Add(drGendoMaster(0).Item("YEAR_GENDO_UNITS"))
                        stRowData.Add(drJkssin.Item("ALL_UNITS"))
                        stRowData.Add(drSyunyu.Item("SHINSEI_SHINAI_FLG"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_1_KAKUNIN"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_1_INCOME"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_1_INCOME_2"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_2_KAKUNIN"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_2_INCOME"))
                        stRowData.Add(drSyunyu.Item("GUARDIAN_2_INCOME_2"))
                        stRowData.Add(drSyunyu.Item("KASAN_KBN"))
                        stRowData.Add(drJkssin.Item("BIKOU"))

                        csvArray.Add(stRowData.ToArray)
                        stRowData.Clear()
                        Exit For
                    End If
                Next

                ' Unlike the income search, this loop does not stop at the first match. Every
                ' group row for the person becomes its own "2" record.
                For Each drGroup As DataRow In dstData.Tables(T_GROUP_INFO).Rows
                    If drJkssin.Item("CERTIFICATION_ID") = drGroup.Item("CERTIFICATION_ID") Then
                        stRowData.Add("2")
                        stRowData.Add(drGroup.Item("CERTIFICATION_ID"))
                        stRowData.Add(drGroup.Item("GROUP_NAME"))
                        stRowData.Add(drGroup.Item("UNITS"))
                        stRowData.Add(clsCommon.cnvDateTime(drGroup.Item("START_YM")))
                        stRowData.Add(drGroup.Item("REGISTER_KIKAN"))
                        stRowData.Add(drGroup.Item("BIKOU"))

                        csvArray.Add(stRowData.ToArray)
                        stRowData.Clear()
                    End If
                Next

            Next

            ' When the folder check fails, the method returns without writing the file and without
            ' raising an error, so the caller cannot tell this apart from a successful write.
            If clsCommon.funcCheckFolder(Me.OutputPath) = False Then
                Exit Sub
            End If

            'csv出力
            Dim strFileName As String = Path.Combine(Me.OutputPath, Me.strCSVFullFileName)
            ' The file name is combined with the output folder, and the full record list is handed
            ' to the shared CSV writer in one call.
            clsCsvCommon.OutputCSV(strFileName, csvArray, False, True)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region

#Region "表示モード設定"

    ''' <summary>
    ''' 表示モード設定
    ''' </summary>
    ''' <param name="dispFLG">モードFLG</param>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(ByVal dispFLG As Integer)

        Try

            ' A flag of -1 shows grid column 4 and hides column 5. Any other value, including 0,
            ' does the reverse, so only one of the two columns is visible at a time.
            If dispFLG = -1 Then
                dgvRegister.Columns(4).Visible = True
                dgvRegister.Columns(5).Visible = False
            Else
                dgvRegister.Columns(4).Visible = False
                dgvRegister.Columns(5).Visible = True
            End If

            ' The recovery CSV button is hidden in both modes.
            btnRecoverCsvOut.Hide()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region

#Region "重複データ検索"

    ''' <summary>
    ''' 重複データ検索
    ''' </summary>
    ''' <param name="registerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DuplicateDataSearch(ByRef registerId As String) As Boolean

        Dim oldJksTable As DataSet
        Dim foundJKSRow() As DataRow

        Try
            oldJksTable = New DataSet
            ' The comparison table starts from the database schema of the base table, plus ROW_ID
            ' and STATUS, so the fill below has the same column set as the form's base table.
            Dim Jks As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            Jks.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            Jks.Columns.Add("STATUS", Type.GetType("System.Decimal"))
            oldJksTable.Tables.Add(Jks)

            Using MyDbCommon As New clsDBCommon
                Try
                    MyDbCommon.Open(strSchoolFile)
                    ' This connection is opened only to read existing rows and is closed before
                    ' the comparison runs.
                    MyDbCommon.Fill(CreateSQL_OldJksData_Search, oldJksTable.Tables(T_JKSDAITYO_BASE))
                    MyDbCommon.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '支援募集をチェック
            For Each drJks As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                ' Rows with STATUS 4 reuse their certification ID, so they are not treated as
                ' duplicates of stored data.
                If drJks.Item("STATUS") <> 4 Then   '削除

                    Dim strCertificationId As String = drJks.Item("CERTIFICATION_ID")
                    ' Quotes in the ID are doubled so the ID stays one literal inside the
                    ' DataTable.Select filter.
                    foundJKSRow = oldJksTable.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID = '" & Replace(strCertificationId, "'", "''") & "'")

                    If foundJKSRow.Length <> 0 Then
                        ' The check stops at the first clash. The stored register ID is returned
                        ' through the ByRef argument for the message, and the row is marked STATUS
                        ' 2, which chkParam rejects on later calls.
                        registerId = foundJKSRow(0).Item("REGISTER_ID")
                        drJks.Item("STATUS") = 2
                        Return False
                    End If
                End If
            Next

        Catch ex As Exception
            clsCommon.subException(Me, ex)
            Throw ex
        End Try

        ' True means no non-reuse row in the dataset shares a certification ID with the stored
        ' data.
        Return True

    End Function

#End Region

#Region "入力チェック"

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkParam() As Boolean
        ' Rows already marked STATUS 2, for example by an earlier duplicate check, are rejected
        ' before any other check. A flagged row keeps stopping saves here until its STATUS
        ' changes.
        Try

            'エラーがあったかを確認する
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & 2).Length > 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' The register ID check and the duplicate check run only when bDispFlg is set.
            ' Otherwise only the STATUS 2 check applies.
            If bDispFlg Then

                With dstData.Tables(T_JKSDAITYO_BASE)
                    For iCount As Int32 = 0 To .Rows.Count - 1
                        '登録IDの未入力・数値チェック
                        Dim iVal As Int32
                        ' Each ID must be non-empty and parse as Int32. For example, "0012"
                        ' passes, while "12a" and "3000000000" (above Int32's range) fail. The
                        ' first failing row stops the check.
                        If .Rows(iCount).Item("REGISTER_ID").ToString.Length = 0 OrElse Not Int32.TryParse(.Rows(iCount).Item("REGISTER_ID").ToString, iVal) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Next
                End With
                '20131120 ADD 重複チェック START
                Dim registerId As String = Nothing
                ' A clash shows MSG_018 with the stored register ID filled in. DuplicateDataSearch
                ' has already set the clashing row to STATUS 2 at that point.
                If Not DuplicateDataSearch(registerId) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", registerId, "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The progress bar is hidden only on this path before returning False.
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Return False
                End If

                '20131120 ADD 重複チェック  END

            End If

        Catch ex As Exception
            Throw ex
        End Try
        ' True is reached only when none of the checks above has returned False.
        Return True


    End Function

#End Region


End Class
