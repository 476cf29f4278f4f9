' Loads an applicant's ledger data into the form's DataSet, shows it in the register grid, saves
' it into the ledger tables, and writes the ledger CSV. DataSearch fills five tables of the
' DataSet passed to it from the school file, and setDataGridView then turns the base and income
' tables into grid rows, also raising the form's RowId to the largest ROW_ID it sees. dataInsert
' writes every base row and its related rows back in one transaction, choosing the real or the
' work tables by STATUS. It also sets iSinseiNo and iModifyNo, which csvFileOut later writes into
' the file's first record, so dataInsert should run before csvFileOut.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports System.IO
Imports KSS3.frmSCRA020001


Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

#Region "変数宣言"

    ''' <summary>
    ''' Code-master category keys passed to clsCommon.ConvCodeMaster when the grid turns stored
    ''' codes into display names; the CSV output writes the raw codes instead.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"                                      ''　課程
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"                         ''　所得確認区分
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"    ''　申請しない区分

    ''' <summary>
    ''' Name of the list table. The DELETE statements in dataInsert write the same table name as a
    ''' literal, so renaming the table means changing both places.
    ''' </summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"                  ''　申請情報（一覧テーブル）

    ''　帳票の最終出力先
    ''　CSV出力用

    ''シリアル番号
    ''改訂№

#End Region

    ''' <summary>
    ''' Rebuilds the register grid from the form's DataSet, one grid row per base-table row, and
    ''' converts dates, amounts and codes through clsCommon helpers for display.
    ''' </summary>
    Private Sub setDataGridView()

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]setGridDataView：開始")

            Dim iRow As Integer

            ''既存の行を削除
            dgvRegister.Rows.Clear()

            ' Scroll bars stay hidden while rows are added and come back after the loop; an
            ' exception leaves them hidden, because only the normal path restores them.
            dgvRegister.ScrollBars = ScrollBars.None

            ' The income columns are read from T_JKSDAITYO_SYUNYU at the same index iRow. Both
            ' tables must hold matching rows in the same order, and the income table must have at
            ' least as many rows as the base table. The limit column takes drGendoMaster(0) for
            ' every row, so that array must hold at least one row.
            For iRow = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                ''Gridにデータをセットする
                dgvRegister.Rows.Add(False, _
                                     "編集", _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("REGISTER_ID").ToString(), _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("CERTIFICATION_ID").ToString(), _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("NAME").ToString(), _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("NAME_KANA").ToString(), _
                                     clsCommon.cnvDateTime(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("BIRTHDAY").ToString()), _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ADDRESS").ToString(), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("COURSE").ToString()), _
                                     clsCommon.cnvDateYearMonth(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("APPLY_DAY").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("FEES").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("REDUCE_AMOUNT").ToString()), _
                                     clsCommon.convArbchar(drGendoMaster(0).Item("MONTH_GENDO").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("PLAN_PAY_AMOUNT").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ZANKIKAN").ToString()), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("SHINSEI_SHINAI_FLG").ToString()), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_1_KAKUNIN").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_1_INCOME").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_1_INCOME_2").ToString()), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_2_KAKUNIN").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_2_INCOME").ToString()), _
                                     clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_2_INCOME_2").ToString()), _
                                     clsCommon.cnvMoneyArbcharTotal(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_1_INCOME").ToString(), _
                                                                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_1_INCOME_2").ToString(), _
                                                                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_2_INCOME").ToString(), _
                                                                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("GUARDIAN_2_INCOME_2").ToString()), _
                                     clsCommon.ConvSyotokuGendoName(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(iRow).Item("KASAN_KBN").ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                     dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("BIKOU").ToString())


                ' A row is coloured only when STATUS has a value. A DBNull status keeps the
                ' default colour, and clsCommon.dgvChangeRowsColor receives the status as an
                ' integer.
                If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("STATUS")) Then
                    ''正常可否結果による色の設定
                    Call clsCommon.dgvChangeRowsColor(dgvRegister, iRow, CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("STATUS")))
                End If

                ' The nested checks skip null, empty and non-numeric ROW_ID values before CInt,
                ' and RowId is only ever raised. For example, with RowId at 0 and ROW_IDs 3, 7 and
                ' 5, RowId ends at 7. Values that were skipped leave it unchanged.
                If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ROW_ID")) Then
                    If Not String.IsNullOrEmpty(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ROW_ID").ToString()) Then
                        If IsNumeric(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ROW_ID").ToString()) Then
                            If RowId < CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ROW_ID").ToString()) Then
                                RowId = CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(iRow).Item("ROW_ID").ToString())
                            End If
                        End If
                    End If
                End If

            Next

            ' Reached only after every row was added successfully.
            dgvRegister.ScrollBars = ScrollBars.Both

        Catch ex As Exception

            ' Errors go to the caller unchanged; the Finally block still logs the end trace.
            Throw ex

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]setGridDataView：終了")

        End Try

    End Sub

    ''' <summary>
    ''' Fills the DataSet passed in, not the form member of the same name that setDataGridView
    ''' reads. bDisp is handed unchanged to every SQL builder.
    ''' </summary>
    Private Sub DataSearch(ByRef dstData As DataSet, Optional ByVal bDisp As Boolean = False)

        Try

            ' Each call opens its own connection; Using disposes it even when Fill throws before
            ' the explicit Close.
            Using cmDB As New clsDBCommon

                Try

                    ''学校ファイルオープン
                    Call cmDB.Open(strSchoolFile)

                    ''台帳基本情報
                    Call cmDB.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))

                    ' The income, state, addition and detail tables are queried only when the base
                    ' query returned rows. With no base rows, those four tables are left as they
                    ' were.
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                        ''台帳世帯収入情報
                        Call cmDB.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))
                        ''台帳基本状態情報
                        Call cmDB.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))
                        ''台帳基本加算情報
                        Call cmDB.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))
                        ''台帳基本明細情報
                        Call cmDB.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))
                    End If

                    ' Close runs only on success; on failure, disposal by the Using block ends the
                    ' connection.
                    Call cmDB.Close()

                Catch ex As Exception

                    Throw ex

                End Try

            End Using

        Catch ex As Exception

            ' Reports the error through clsCommon.subException and then still rethrows, so the
            ' caller must also handle it.
            Call clsCommon.subException(Me, ex)
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Replaces, in one transaction, each applicant's stored rows with the rows held in dstData. It
    ''' returns True after a commit and False after a rollback. Errors raised outside the inner Try,
    ''' such as from Open or BeginTransaction, go to the caller.
    ''' </summary>
    Private Function dataInsert() As Boolean

        ' Stays False on the rollback path, because only a successful commit reaches Return True.
        dataInsert = False

        Try
            Using cmDB As New clsDBCommon

                Try

                    ''学校ファイルオープン
                    Call cmDB.Open(strSchoolFile)

                    ''トランザクション開始
                    Call cmDB.BeginTransaction()

                    ''SRL_MAXの取得
                    Dim iSql As String
                    Dim dtGetSrlMAX As System.Data.DataTable = New DataTable
                    iSql = CreateSQL_JksStateMaxGet()
                    cmDB.Fill(iSql, dtGetSrlMAX)
                    ' Next application number, max plus one; for example, SRL_MAX 12 gives 13. It
                    ' is stored on the form because csvFileOut writes it in the first CSV record.
                    iSinseiNo = CInt(dtGetSrlMAX.Rows(0).Item("SRL_MAX") + 1)

                    ''MDFY_MAXの取得
                    Dim dtGetMdfyMAX As System.Data.DataTable = New DataTable
                    iSql = CreateSQL_ModifyMaxGet()
                    cmDB.Fill(iSql, dtGetMdfyMAX)
                    ' Next revision number, found the same way, and also written into the first
                    ' CSV record.
                    iModifyNo = CInt(dtGetMdfyMAX.Rows(0).Item("MDFY_MAX") + 1)

                    ''workの台帳基本テーブルからSRL_MAXを取得
                    Dim dtJkaWorkMax As System.Data.DataTable = New DataTable
                    iSql = CreateSQL_GetWorkJksStateMax()
                    cmDB.Fill(iSql, dtJkaWorkMax)
                    ' Serial base for the work tables, computed once before the loop. Every
                    ' status-4 applicant in this run receives the same value.
                    Dim iSrlMax As Integer = CInt(dtJkaWorkMax.Rows(0).Item("SRL_MAX") + 1)

                    ''CSV出力用台帳状態を追加する
                    iSql = CreateSQL_InsertSt()
                    ' Runs once per save, before any applicant row, inside the same transaction.
                    cmDB.Execute(iSql)
                    ' Each applicant is processed in turn: the rows stored under its
                    ' CERTIFICATION_ID are deleted and then rebuilt from the in-memory tables.
                    For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                        ''事業者IDを取得する
                        Dim strShogaiID As String = drBase.Item("CERTIFICATION_ID")
                        Dim strROWID As String = drBase.Item("ROW_ID")
                        Dim iStatus As String = drBase.Item("STATUS").ToString()
                        ' Single quotes are doubled so the ID stays one quoted literal, both in
                        ' the SQL strings and in the DataTable.Select filters below.
                        Dim strShogaiIDSql As String = strShogaiID.Replace("'", "''")

                        ' OrElse keeps an empty STATUS (a DBNull also becomes "") away from CDbl,
                        ' so those rows take the normal path. A non-numeric status makes CDbl
                        ' throw, which rolls the whole save back. Status 4 means the work-table
                        ' path.
                        If iStatus = "" OrElse CDbl(iStatus) <> 4 Then

                            ''-----------------------
                            ''通常の申請情報なら削除処理を実行
                            ''----------------------

                            '*************************
                            '　一覧テーブル・台帳処理
                            '*************************
                            ''通常の申請情報のワークテーブルにデータが残っていたら削除処理を実行
                            ''削除処理を実行
                            cmDB.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''通常の申請情報（一覧テーブル）を削除(通常)
                            cmDB.Execute("DELETE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            Dim dtGetMAX As System.Data.DataTable = New DataTable

                            ''通常の申請情報からSERIAL_MAXを取得する一覧テーブル
                            iSql = CreateSQL_ShinseiInfoMaxGet(strShogaiID)
                            ' The max is read after the deletes above, so it reflects only the
                            ' rows that remain after them.
                            cmDB.Fill(iSql, dtGetMAX)
                            ' Two consecutive serials are used. For example, SERIAL_MAX 4 gives 5
                            ' for the list row and 6 for the stop row, and the income rows are
                            ' also tagged with 6.
                            Dim iSerialMax As Integer = CInt(dtGetMAX.Rows(0).Item("SERIAL_MAX") + 1)

                            ''申請情報（一覧テーブル）を削除する
                            iSql = CreateSQL_ShinseiInfoDelete(strShogaiID)
                            ' Both the work copy and the real copy of the list rows are cleared
                            ' before the new pair is inserted.
                            cmDB.Execute(iSql)
                            ''通常の一覧テーブルに追加する
                            iSql = CreateSQL_InsertSinseiInfoSk(drBase, iSerialMax)
                            ' The list entry uses the base serial.
                            cmDB.Execute(iSql)
                            ''通常の一覧テーブルに支給停止情報を作成する
                            iSql = CreateSQL_InsertSinseiInfoSy(drBase, iSerialMax + 1)
                            ' The stop entry uses serial + 1; the income rows below reuse this
                            ' serial.
                            cmDB.Execute(iSql)

                            ''-----------------------
                            ''旧台帳削除
                            ''旧台帳世帯収入情報を削除する
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''旧台帳世帯収入情報を削除する
                            cmDB.Execute("DELETE FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' Only in-memory income rows with this ID are written, so rows deleted
                            ' above with no match in memory are not restored.
                            For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳世帯収入情報にデータを作成する
                                cmDB.Execute(CreateSQL_InsertSyunyu(drSyunyu, iSerialMax + 1))
                            Next


                            ''-----------------------
                            ''旧台帳削除
                            ''旧台帳基本情報を削除する
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''旧台帳基本情報を削除する
                            cmDB.Execute("DELETE FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' The base, state, addition and detail tables follow the same pattern:
                            ' delete the W_ and T_ rows for this ID, then reinsert the matching
                            ' in-memory rows.
                            For Each drBase2 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳基本情報とシリアルNO最大値からデータを作成する
                                cmDB.Execute(CreateSQL_InsertDaityouBase(drBase2))
                            Next

                            ''-----------------------
                            ''旧台帳削除
                            ''旧台帳状態情報を削除する
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''旧台帳状態情報を削除する
                            cmDB.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' State rows are rebuilt from the rows DataSearch loaded.
                            For Each drState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳状態情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncJyuState(drState))
                            Next

                            ''-----------------------
                            ''旧台帳削除
                            ''旧台帳加算情報を削除する
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''旧台帳加算情報を削除する
                            cmDB.Execute("DELETE FROM T_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            For Each drKasanData As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳加算情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncJyuKasan(drKasanData))
                            Next

                            ''-----------------------
                            ''旧台帳削除
                            ''旧台帳明細情報を削除する
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")
                            ''旧台帳明細情報を削除する
                            cmDB.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' Detail rows are last, so every ledger table for this ID has been
                            ' replaced before the next applicant begins.
                            For Each drMeisaiData As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳明細情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncJyuDtl(drMeisaiData))
                            Next
                        Else
                            ''-------------------
                            ''宛名作成実績のデータならば削除処理を実行
                            ''-------------------
                            '*************************
                            '　一覧テーブル・台帳処理
                            '*************************
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' In this branch the real T_ tables are left untouched; only the work
                            ' tables are rewritten.
                            Dim dtGetMAX As System.Data.DataTable = New DataTable

                            ''workの一覧テーブルからSERIAL_MAXを取得
                            iSql = CreateSQL_WorkShinseiInfoMaxGet(strShogaiID)
                            cmDB.Fill(iSql, dtGetMAX)
                            ' Taken from the work list table, so numbering here is separate from
                            ' the real list table.
                            Dim iSerialMax As Integer = CInt(dtGetMAX.Rows(0).Item("SERIAL_MAX") + 1)

                            ''通常の一覧テーブルからデータを削除する(work)
                            iSql = CreateSQL_WorkShinseiInfoDelete(strShogaiID)
                            cmDB.Execute(iSql)
                            ''通常の一覧テーブルに追加する(work)
                            iSql = CreateSQL_InsertWorkSinseiInfoSk(drBase, iSerialMax, iSrlMax)
                            ' The work inserts also carry iSrlMax, shared by all status-4 rows in
                            ' this save.
                            cmDB.Execute(iSql)
                            ''通常の一覧テーブルに支給停止情報を作成する(work)
                            iSql = CreateSQL_InsertWorkSinseiInfoSy(drBase, iSerialMax + 1, iSrlMax)
                            cmDB.Execute(iSql)

                            ''-----------------------
                            ''旧台帳世帯収入情報
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' The income rows get serial + 1, matching the stop entry, as in the
                            ' normal branch.
                            For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳世帯収入情報にデータを作成する
                                cmDB.Execute(CreateSQL_InsertWorkSyunyu(drSyunyu, iSerialMax + 1))
                            Next


                            ''-----------------------
                            ''旧台帳基本情報
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            ' The work copies of the base, state, addition and detail tables are
                            ' rebuilt the same way, each after clearing this ID's old work rows.
                            For Each drBase2 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳基本情報とシリアルNO最大値からデータを作成する
                                cmDB.Execute(CreateSQL_InsertWorkDaityouBase(drBase2))
                            Next

                            ''-----------------------
                            ''旧台帳状態情報
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            For Each drState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳状態情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncWorkJyuState(drState))
                            Next


                            ''-----------------------
                            ''旧台帳加算情報
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            For Each drKasanData As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳加算情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncWorkJyuKasan(drKasanData))
                            Next

                            ''-----------------------
                            ''旧台帳明細情報
                            ''----------------------
                            ''Workにデータが残っているときには削除する
                            cmDB.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & strShogaiIDSql & "'")

                            For Each drMeisaiData As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strShogaiIDSql & "'")
                                ''旧台帳明細情報にデータを作成する
                                cmDB.Execute(CreateSQL_IncWorkJyuDtl(drMeisaiData))
                            Next

                        End If

                    Next

                    ''コミット
                    Call cmDB.Commit()

                    ' The Finally block still closes the connection after this return.
                    Return True

                Catch ex As Exception

                    ' Any failure inside the transaction, including a failed lookup of a max
                    ' value, is logged here. Every write made in this call is then rolled back and
                    ' the function returns False.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)

                    ''処理が途中で失敗

                    ''ロールバック
                    Call cmDB.Rollback()

                Finally

                    ' Runs on both paths, after the commit or after the rollback.
                    cmDB.Close()

                End Try

            End Using

        Catch ex As Exception

            ' Only errors from outside the transaction block reach here; they go to the caller.
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Writes the ledger CSV in this order: a header record, a founder record, a school record, and
    ''' then one type-1 record per applicant. It reads iSinseiNo and iModifyNo set by dataInsert.
    ''' Errors are reported through clsCommon.subException and are not rethrown.
    ''' </summary>
    Private Sub csvFileOut()


        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]csvFileOut：開始")

            ' alData holds one object array per CSV line; alField is reused as the buffer for each
            ' line.
            Dim alData As New ArrayList
            Dim alField As New ArrayList

            ''１件目の出力
            alField.Clear()
            alField.Add(strCSVFileName)
            ' The certificate date comes from the picker text; text that CDate cannot parse throws
            ' and is reported by the handler below.
            alField.Add(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd"))
            alField.Add(clsDefine._intShoriNendo)
            ''1日当たりの件数で1から順番に設定する
            alField.Add(iSinseiNo)
            ''改訂№
            alField.Add(iModifyNo)

            ' ToArray copies the buffer into a new array, so clearing alField afterwards leaves
            ' the stored record intact.
            alData.Add(alField.ToArray)

            alField.Clear()

            ''設置者マスターから情報を取得
            Dim drSetti() As System.Data.DataRow
            ' The school master is looked up by prefecture, school type, school code and course.
            ' Only the first match is used, and no match makes drSetti(0) throw.
            drSetti = clsDefine._dtSchoolMaster.Select("TDFK_ID = '" & clsDefine._strTDFKCode & "' AND " & _
                                                       "SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' AND " & _
                                                       "SCHOOL_ID = '" & clsDefine._strSchoolCode & "' AND " & _
                                                       "COURSE = '" & clsDefine._strSchoolCource & "'")

            ' The founder type and ID found here are the keys for the founder-master lookup below.
            Dim SetteKbn As String = drSetti(0).Item("SETTISYA_KBN").ToString
            Dim SetteId As String = drSetti(0).Item("SETTISYA_ID").ToString

            '' 施設コードの取得
            Dim drSetti2() As System.Data.DataRow
            ' Founder lookup: values are concatenated into the filter without escaping, unlike the
            ' IDs in dataInsert.
            drSetti2 = clsDefine._dtSettishaMaster.Select("TDFK_ID = '" & clsDefine._strTDFKCode & "' AND " & _
                                                          "SETTISYA_KBN = '" & SetteKbn & "' AND " & _
                                                          "SETTISYA_ID = '" & SetteId & "'")

            ''２件目を出力
            ''データ種別
            alField.Add("0")
            ''TDFK_ID
            alField.Add(drSetti2(0).Item("TDFK_ID").ToString())
            ''SETTISYA_KBN
            alField.Add(drSetti2(0).Item("SETTISYA_KBN").ToString())
            ''SETTISYA_ID
            alField.Add(drSetti2(0).Item("SETTISYA_ID").ToString())
            ''設置者名
            alField.Add(drSetti2(0).Item("SETTISYA_NAME").ToString())
            ''代表者役職
            alField.Add(drSetti2(0).Item("DAIHYO_YAKU").ToString())
            ''代表者名
            alField.Add(drSetti2(0).Item("DAIHYO_NAME").ToString())
            ''郵便番号
            alField.Add(drSetti2(0).Item("POST_NUMBER").ToString())
            ''住所１
            alField.Add(drSetti2(0).Item("ADDRESS1").ToString())
            ''住所２
            alField.Add(drSetti2(0).Item("ADDRESS2").ToString())
            ''住所３
            alField.Add(drSetti2(0).Item("ADDRESS3").ToString())

            ''出力データエリア配列
            alData.Add(alField.ToArray)

            ' The third record carries school master fields, starting with the same record type
            ' "0" as the founder record.
            alField.Clear()

            '３件目を出力
            ''データ種別
            alField.Add("0")
            ''TDFK_ID
            alField.Add(drSetti(0).Item("TDFK_ID").ToString())
            ''SCHOOL_SYU
            alField.Add(drSetti(0).Item("SCHOOL_SYU").ToString())
            ''SCHOOL_ID
            alField.Add(drSetti(0).Item("SCHOOL_ID").ToString())
            ''COURSE
            alField.Add(drSetti(0).Item("COURSE").ToString())
            ''学校名
            alField.Add(drSetti(0).Item("SCHOOL_NAME").ToString())
            ''SETTISYA_KBN
            alField.Add(drSetti(0).Item("SETTISYA_KBN").ToString())
            ''SETTISYA_ID
            alField.Add(drSetti(0).Item("SETTISYA_ID").ToString())
            ''役職
            alField.Add(drSetti(0).Item("YAKUSYOKU").ToString())
            ''代表者名
            alField.Add(drSetti(0).Item("DAIHYOSYA").ToString())
            ''住所１
            alField.Add(drSetti(0).Item("ADDRESS1").ToString())
            ''住所2
            alField.Add(drSetti(0).Item("ADDRESS2").ToString())
            ''住所3
            alField.Add(drSetti(0).Item("ADDRESS3").ToString())
            ''月額学校納付金
            alField.Add(drSetti(0).Item("MONTH_FEES").ToString())
            ''月額納付金単価
            alField.Add(drSetti(0).Item("UNIT_FEES").ToString())
            ''学校印字
            alField.Add(drSetti(0).Item("SCHOOL_INJI").ToString())

            ''出力データエリア配列
            alData.Add(alField.ToArray)

            ' The applicant records start with the buffer empty.
            alField.Clear()

            ''申請情報の件数分ループ処理
            For Each drShinsei As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                ' For each base row, the income rows are scanned for a matching CERTIFICATION_ID.
                ' A base row with no match produces no CSV record, and the CSV keeps raw codes
                ' where the grid shows names.
                For Each drSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Rows
                    ''基本情報と世帯情報の受給資格認定事業者IDが一致する場合にデータを作成する
                    If drShinsei("CERTIFICATION_ID") = drSyunyu("CERTIFICATION_ID") Then

                        ''データ種別
                        alField.Add("1")
                        ''SCHOOL_ID
                        alField.Add(clsDefine._strSchoolCode)
                        ''受給資格認定事業者ID
                        alField.Add(drShinsei("CERTIFICATION_ID"))
                        ''登録者ID
                        alField.Add(drShinsei("REGISTER_ID"))
                        ''氏名
                        alField.Add(drShinsei("NAME"))
                        ''フリガナ
                        alField.Add(drShinsei("NAME_KANA"))
                        ''生年月日
                        alField.Add(clsCommon.cnvDateTime(CType(drShinsei("BIRTHDAY"), String)))
                        ''住所
                        alField.Add(drShinsei("ADDRESS"))
                        ''課程
                        alField.Add(drShinsei("COURSE"))
                        ''申請年月日
                        alField.Add(clsCommon.cnvDateTime(CType(drShinsei("APPLY_DAY"), String)))
                        ''授業料金
                        alField.Add(drShinsei("FEES"))
                        ''減額等の額
                        alField.Add(drShinsei("REDUCE_AMOUNT"))
                        ''加算要件に該当する場合の限度額
                        alField.Add(drGendoMaster(0).Item("MONTH_GENDO"))
                        ''就学支援金支給額
                        alField.Add(drShinsei("PLAN_PAY_AMOUNT"))
                        ''残期間
                        alField.Add(drShinsei("ZANKIKAN"))
                        ''　（以下、旧台帳世帯収入情報テーブル）
                        ''　申請しない人フラグ
                        alField.Add(drSyunyu("SHINSEI_SHINAI_FLG"))
                        ''保護者等1所得確認結果
                        alField.Add(drSyunyu("GUARDIAN_1_KAKUNIN"))
                        ''保護者等1年収
                        alField.Add(drSyunyu("GUARDIAN_1_INCOME"))
                        ''保護者等1年収２
                        alField.Add(drSyunyu("GUARDIAN_1_INCOME_2"))
                        ''保護者等2所得確認結果
                        alField.Add(drSyunyu("GUARDIAN_2_KAKUNIN"))
                        ''保護者等2年収
                        alField.Add(drSyunyu("GUARDIAN_2_INCOME"))
                        ''保護者等2年収２
                        alField.Add(drSyunyu("GUARDIAN_2_INCOME_2"))
                        ''加算区分
                        alField.Add(drSyunyu("KASAN_KBN"))
                        ''備考
                        alField.Add(drShinsei("BIKOU"))

                        ''出力データエリア配列
                        alData.Add(alField.ToArray)

                        alField.Clear()

                        ' Leaves only the inner loop, so each applicant is written at most once,
                        ' using the first matching income row.
                        Exit For

                    End If

                Next

            Next


            ''-----------------------------------------
            ''台帳ファイル（受給資格台帳ファイル）出力
            ''-----------------------------------------
            If clsCommon.funcCheckFolder(OutputPath) = False Then

                ' If the folder check fails, the method returns without writing a file; the
                ' Finally block still logs the end.
                Exit Sub

            End If

            ' Joins the output folder with strCSVFullFileName, while the header record carries
            ' strCSVFileName.
            Dim strOutFullPath As String = Path.Combine(OutputPath, strCSVFullFileName)

            ' Every collected record is written in one call, in the order the records were added.
            Call clsCsvCommon.OutputCSV(strOutFullPath, alData, False, True)

        Catch ex As Exception

            ' Errors here, such as no matching master row, are reported to the user but not
            ' rethrown, so the caller cannot tell that no file was written.
            Call clsCommon.subException(Me, ex)

        Finally

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]csvFileOut：終了")

        End Try

    End Sub

End Class
