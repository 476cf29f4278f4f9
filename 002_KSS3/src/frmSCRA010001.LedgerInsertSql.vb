Option Explicit On
Imports System.Text
Imports GrapeCity.ActiveReports
Imports System.Data.SQLite

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''収入TBLの登録SQL作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSyunyu(ByVal dtRow As DataRow _
                                            , ByVal iSerialNo As Integer _
                                            ) As String

        ' Builds one INSERT for T_JKSDAITYO_SYUNYU from an income row. Every row value goes
        ' through clsDBCommon.RpKg and is wrapped in single quotes, so numeric columns such as the
        ' incomes and iSerialNo are written as quoted literals. The column list and the VALUES
        ' list are matched only by position, so adding or moving a column means editing both lists
        ' at the same point.
        CreateSQL_InsertSyunyu = ""

        Try
            Dim sbSQL As New StringBuilder()
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("  CERTIFICATION_ID ")                                      '// 認定ID
            sbSQL.AppendLine(" ,SERIAL_NUMBER ")                                         '// シリアルナンバー
            sbSQL.AppendLine(" ,DELETE_FLG ")                                            '// 削除フラグ
            sbSQL.AppendLine(" ,KIKAN_KBN ")                                             '// 収入確認区分
            sbSQL.AppendLine(" ,GUARDIAN_1_KAKUNIN ")                                    '// 保護者1確認
            sbSQL.AppendLine(" ,GUARDIAN_1_INCOME ")                                     '// 保護者1収入（前年度）
            sbSQL.AppendLine(" ,GUARDIAN_2_KAKUNIN ")                                    '// 保護者2確認
            sbSQL.AppendLine(" ,GUARDIAN_2_INCOME ")                                     '// 保護者2収入（前年度）
            sbSQL.AppendLine(" ,KASAN_KBN ")                                             '// 加算区分
            sbSQL.AppendLine(" ,TARGET_YEAR ")                                           '// 対象年度
            sbSQL.AppendLine(" ,INCOME_KIKAN ")                                          '前年度　収入集計期間
            sbSQL.AppendLine(" ,CREATE_DATE ")                                           '// 作成日時
            sbSQL.AppendLine(" ,CREATE_USER_ID ")                                        '// 作成者ID
            sbSQL.AppendLine(" ,UPDATE_DATE ")                                           '// 更新日時
            sbSQL.AppendLine(" ,UPDATE_USER_ID ")                                        '// 更新者ID
            sbSQL.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            sbSQL.AppendLine(" ,GUARDIAN_1_INCOME_2 ")                                   '// 加算後収入額
            sbSQL.AppendLine(" ,GUARDIAN_2_INCOME_2 ")                                   '// 加算後収入額
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' The row must hold every column read below. DataRow.Item throws ArgumentException for
            ' an unknown column name, and the Catch passes it on to the caller.
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")     'CERTIFICATION_ID
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")                              'SERIAL_NUMBER
            ' Each new row starts with DELETE_FLG 0. The audit timestamps below are computed by
            ' SQLite in local time when the statement runs.
            sbSQL.AppendLine(" , 0 ")                                                                  'DELETE_FLG
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) & "' ")                'KIKAN_KBN
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) & "' ")         'GUARDIAN_1_KAKUNIN
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) & "' ")         'GUARDIAN_1_INCOME
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) & "' ")         'GUARDIAN_2_KAKUNIN
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) & "' ")     'GUARDIAN_2_INCOME
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) & "' ")         'KASAN_KBN
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")         'TARGET_YEAR
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("INCOME_KIKAN")) & "' ")         '前年度　収入集計期間
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                    '// 作成日時
            ' Creator and updater both take the user ID held in clsDefine._strUserID, inserted as
            ' it is.
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                          '// 作成者ID
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                    '// 更新日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                          '// 更新者ID
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) & "' ")         'SHINSEI_SHINAI_FLG
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) & "' ")         'GUARDIAN_1_INCOME_2
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) & "' ")         'GUARDIAN_2_INCOME_2
            sbSQL.AppendLine(" ) ")

            CreateSQL_InsertSyunyu = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds one INSERT for T_JKSDAITYO_BASE from a base row. Dates go through funcCnvDateToDBDate
    ''' and amounts through funcCnvToDBData, which supply the whole literal, so no quotes are added
    ''' around them here. Text columns are quoted after RpKg.
    ''' </summary>
    Private Function CreateSQL_InsertDaityouBase(ByVal dtRow As DataRow) As String

        CreateSQL_InsertDaityouBase = ""
        Dim sbSql As StringBuilder

        Try
            ' Finds this certification ID's income rows in the in-memory dataset. Single quotes
            ' are doubled because DataTable.Select parses the filter as an expression, where a
            ' lone quote would end the string literal.
            Dim drSyunyu() As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow.Item("CERTIFICATION_ID").ToString().Replace("'", "''") & "'")
            ' Only the first matching income row supplies KASAN_KBN, which feeds the three plan
            ' amounts below. If the dataset holds no income row for this ID, drSyunyu(0) throws
            ' IndexOutOfRangeException and no SQL is returned.
            Dim strKasanKBN As String = drSyunyu(0).Item("KASAN_KBN").ToString '加算区分

            sbSql = New StringBuilder

            sbSql.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            sbSql.AppendLine("(")
            sbSql.AppendLine(" CERTIFICATION_ID ")                                   '// 認定ID
            sbSql.AppendLine(" ,NAME ")                                              '// 利用者名
            sbSql.AppendLine(" ,NAME_KANA ")                                         '// 利用者名かな
            sbSql.AppendLine(" ,BIRTHDAY ")                                          '// 生年月日
            sbSql.AppendLine(" ,ADDRESS ")                                           '// 現住所
            sbSql.AppendLine(" ,COURSE ")                                            '// コース名
            sbSql.AppendLine(" ,APPLY_DAY ")                                         '// 利用計画適用開始年月日
            sbSql.AppendLine(" ,FEES ")                                              '// 包括利用料設定額
            sbSql.AppendLine(" ,REDUCE_AMOUNT ")                                     '// 減免額
            sbSql.AppendLine(" ,PLAN_PAY_AMOUNT ")                                   '// 計画時負担額
            sbSql.AppendLine(" ,ZANKIKAN ")                                          '// 利用者負担による残額
            sbSql.AppendLine(" ,BIKOU ")                                             '// 備考
            sbSql.AppendLine(" ,SCHOOL_SYU ")                                        '// 施設種類
            sbSql.AppendLine(" ,SCHOOL_ID ")                                         '// 施設ID
            sbSql.AppendLine(" ,DELETE_FLG ")                                        '// 削除フラグ
            sbSql.AppendLine(" ,CREDIT_FLAG ")                                       '// 与信フラグ
            sbSql.AppendLine(" ,REGISTER_ID ")                                       '// 登録者ID
            sbSql.AppendLine(" ,CERTIFICATE_STATUS ")                                '// 証明書書式
            sbSql.AppendLine(" , CREATE_DATE ")                                      '// 作成日時
            sbSql.AppendLine(" , CREATE_USER_ID ")                                   '// 作成者ID
            sbSql.AppendLine(" , UPDATE_DATE ")                                      '// 更新日時
            sbSql.AppendLine(" , UPDATE_USER_ID ")                                   '// 更新者ID
            sbSql.AppendLine(" , PLAN_BASE_AMOUNT ")                                 '// 内訳基礎項目額
            sbSql.AppendLine(" , PLAN_ADD_AMOUNT ")                                  '// 内訳その他項目額
            sbSql.AppendLine(" , START_DT ")
            sbSql.AppendLine(" , CERTIFICATION_ID_FLG ")
            sbSql.AppendLine(" ) ")
            sbSql.AppendLine("VALUES ")
            sbSql.AppendLine(" ( ")
            sbSql.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")     'CERTIFICATION_ID
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("NAME")) & "' ")                     'NAME
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("NAME_KANA")) & "' ")                'NAME_KANA
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow.Item("BIRTHDAY").ToString))   'BIRTHDAY
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("ADDRESS")) & "' ")                  'ADDRESS
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("COURSE")) & "' ")                   'COURSE
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow.Item("APPLY_DAY").ToString))  'APPLY_DAY
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("FEES")))                    'FEES
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT")))           'REDUCE_AMOUNT
            ' PLAN_PAY_AMOUNT and PLAN_BASE_AMOUNT pass 0 as the third argument of
            ' ConvAllowDBData, while PLAN_ADD_AMOUNT passes 1. All three pass the same KASAN_KBN,
            ' and funcCnvToDBData then formats the result.
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_PAY_AMOUNT").ToString, strKasanKBN, 0, "")))  'PLAN_PAY_AMOUNT
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("ZANKIKAN")))                'ZANKIKAN
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")                    'BIKOU
            ' SCHOOL_SYU and SCHOOL_ID come from clsDefine, not from the row, so every base row
            ' built while those fields are unchanged shares the same school values.
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                'SCHOOL_SYU
            sbSql.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")               'SCHOOL_ID
            ' DELETE_FLG and CREDIT_FLAG start at 0 and CERTIFICATE_STATUS at 1 for every new base
            ' record, whatever the row contains.
            sbSql.AppendLine(" ,0 ")                                                  'DELETE_FLG
            sbSql.AppendLine(" ,0 ")                                                  'CREDIT_FLAG
            sbSql.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("REGISTER_ID")) & "' ")              'REGISTER_ID
            sbSql.AppendLine(" ,1 ")                                                  'CERTIFICATE_STATUS
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")                   '// 作成日時
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                  '// 作成者ID
            sbSql.AppendLine(" ,  datetime('now' , 'localtime') ")                   '// 更新日時
            sbSql.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                  '// 更新者ID
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_BASE_AMOUNT").ToString, strKasanKBN, 0, ""))) 'PLAN_BASE_AMOUNT
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_ADD_AMOUNT").ToString, strKasanKBN, 1, ""))) 'PLAN_ADD_AMOUNT
            ' START_DT text is converted with CDate, which throws InvalidCastException for empty
            ' or unparseable text. The date is then passed through funcStMonthFirst before being
            ' formatted as a DB date.
            sbSql.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow.Item("START_DT").ToString()))))  'START_DT
            ' CERTIFICATION_ID_FLG is formatted by funcCnvToDBData like the amounts, so it is not
            ' quoted here.
            sbSql.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("CERTIFICATION_ID_FLG").ToString))
            sbSql.AppendLine(" ) ")

            CreateSQL_InsertDaityouBase = sbSql.ToString()

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '給付状況TBLへ登録
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String

        ' Builds one INSERT for T_JKSDAITYO_STATE holding twelve JUKYU_STATE values for a
        ' certification ID and TARGET_YEAR, with the same audit and DELETE_FLG handling as the
        ' other inserts.
        CreateSQL_IncJyuState = ""

        Try
            Dim sbSQL As New StringBuilder()
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Generates the column names JUKYU_STATE_1 through JUKYU_STATE_12. The value loop
            ' below walks the same 1 to 12 range, so the nth column receives the row's
            ' JUKYU_STATE_n.
            For iCnt As Integer = 1 To 12
                sbSQL.AppendLine(" , JUKYU_STATE_" & iCnt.ToString())
            Next
            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 作成日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")              '// 作成者ID
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 更新日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")              '// 更新者ID
            sbSQL.AppendLine(" , 0 ")
            For iCnt As Integer = 1 To 12
                ' ToString turns a DBNull cell into an empty string before RpKg, so every month is
                ' written as a quoted literal rather than NULL.
                sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("JUKYU_STATE_" & iCnt.ToString()).ToString()) & "' ")
            Next
            sbSQL.AppendLine(" ) ")

            CreateSQL_IncJyuState = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '給付状況加算TBLへ登録
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String

        ' Works like CreateSQL_IncJyuState but targets T_JKSDAITYO_KASAN, writing the row's twelve
        ' KASAN_KBN_n values in place of the state values.
        CreateSQL_IncJyuKasan = ""

        Try
            Dim sbSQL As New StringBuilder()
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' KASAN_KBN_1 to KASAN_KBN_12 must also exist as columns of the source row, because
            ' the value loop reads them by the same generated names.
            For iCnt As Integer = 1 To 12
                sbSQL.AppendLine(" , KASAN_KBN_" & iCnt.ToString())
            Next
            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 作成日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")               '// 作成者ID
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 更新日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")               '// 更新者ID
            sbSQL.AppendLine(" ,0 ")
            For iCnt As Integer = 1 To 12
                sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN_" & iCnt.ToString()).ToString()) & "' ")
            Next
            sbSQL.AppendLine(" ) ")

            CreateSQL_IncJyuKasan = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '給付金額/自己負担額登録
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String

        ' Builds one INSERT for T_JKSDAITYO_DETAIL: seven header columns, five amounts per month
        ' for twelve months, and five yearly totals, 72 columns in all. Amounts go through
        ' funcCnvToDBData and are not quoted.
        CreateSQL_IncJyuDtl = ""

        Try
            Dim iCnt As Integer

            Dim sbSQL As New StringBuilder()
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Columns are emitted month by month: FEES, REDUCE, PAY, ADD and TOTAL for month 1,
            ' then the same five for month 2, and so on. The value loop below uses identical
            ' nesting, so reordering either loop alone would shift amounts into the wrong columns.
            For iCnt = 1 To 12
                sbSQL.AppendLine(" , FEES_AMOUNT_" & iCnt.ToString())
                sbSQL.AppendLine(" , REDUCE_AMOUNT_" & iCnt.ToString())
                sbSQL.AppendLine(" , PAY_AMOUNT_" & iCnt.ToString())
                sbSQL.AppendLine(" , ADD_AMOUNT_" & iCnt.ToString())
                sbSQL.AppendLine(" , TOTAL_AMOUNT_" & iCnt.ToString())
            Next
            sbSQL.AppendLine(" , FEES_TOTAL ")
            sbSQL.AppendLine(" , REDUCE_TOTAL ")
            sbSQL.AppendLine(" , PAY_TOTAL ")
            sbSQL.AppendLine(" , ADD_TOTAL ")
            sbSQL.AppendLine(" , ALL_TOTAL ")
            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 作成日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")               '// 作成者ID
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")               '// 更新日時
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")               '// 更新者ID
            sbSQL.AppendLine(" ,0 ")
            ' The For statement resets the reused iCnt to 1, so this pass walks months 1 to 12
            ' again. For example, the thirteenth value, after seven header values and month 1's
            ' five, is FEES_AMOUNT_2.
            For iCnt = 1 To 12
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_" & iCnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_" & iCnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_" & iCnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_" & iCnt.ToString())))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_" & iCnt.ToString())))
            Next
            ' The five yearly totals are copied from the row as stored; they are not recomputed
            ' from the monthly amounts here.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ALL_TOTAL")))
            sbSQL.AppendLine(" ) ")

            CreateSQL_IncJyuDtl = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' チェック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function chkWorkData() As Boolean

        ' Validates the loaded data before it is written. It shows a warning and returns False at
        ' the first failing check, in this order: no base rows (MSG_020), any base row with STATUS
        ' 2 (MSG_019), then DuplicateDBCheck reporting a duplicate (MSG_022). True is returned
        ' only when all three checks pass.
        Try
            If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            'エラーデータの場合
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & 2).Length > 0 Then
                ' The filter text becomes STATUS=2; a single such row anywhere in the base table
                ' blocks the whole registration.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' DuplicateDBCheck runs only after both in-memory checks pass. When it returns True,
            ' the grid is rebuilt through setDataGridView after the warning and before False is
            ' returned.
            If DuplicateDBCheck() = True Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Call setDataGridView()
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' DB登録処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function workDataInsert() As Boolean

        'Workデータにデータを登録します。
        workDataInsert = False

        ' Writes every loaded certification into the W_ work tables of strSchoolFile inside one
        ' transaction begun after Open. Commit is reached only after every statement has run. Any
        ' exception is logged and rolled back, leaving the result False, and Finally closes the
        ' connection in both cases.
        Using db As New clsDBCommon

            Try
                db.Open(strSchoolFile)

                'TRAN START
                db.BeginTransaction()

                '基本Tblのシリアルナンバーの最大値を取得
                Dim dtSerial As New DataTable
                Dim iSCMLCRL As Integer
                ' The school-wide serial is read once, before the loop, so every certification
                ' written in this call shares the same iSCMLCRL. The query yields a padded
                ' six-character maximum or 0, and one is added. For example, '000041' gives 42,
                ' and two empty tables give 1.
                db.Fill(CreateSQL_GetWorkJksStateMax(), dtSerial)
                iSCMLCRL = dtSerial.Rows(0)("SRL_MAX") + 1

                For Each dtRow As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                    ' Assigning the cell to a String converts it implicitly; a DBNull
                    ' certification ID throws here and rolls back the whole batch.
                    Dim strCertiID As String = dtRow.Item("CERTIFICATION_ID")
                    Dim dtDaityoSerial As New DataTable
                    Dim iSerial As Integer

                    '申請情報ワークテーブルの削除
                    db.Execute("DELETE FROM W_SHINSEIINFO WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")

                    ' The statement just above removed every W_SHINSEIINFO row of this ID within
                    ' the same transaction, so the STATUS = 1 maximum finds no row. ifnull then
                    ' yields 0, making iSerial 1.
                    db.Fill(CreateSQL_WorkShinseiInfoMaxGet(strCertiID), dtDaityoSerial)
                    iSerial = dtDaityoSerial.Rows(0)("SERIAL_MAX") + 1

                    'ワークテーブルのデータを削除
                    db.Execute(CreateSQL_WorkShinseiInfoDelete(strCertiID))

                    'ワークテーブルへ登録処理-----------------------------------------------------
                    ' 請求情報申請情報テーブルへ登録処理 
                    db.Execute(CreateSQL_InsertWorkSinseiInfoSk(dtRow, iSerial, iSCMLCRL))

                    ' 請求情報収入情報明細テーブルへ登録処理
                    db.Execute(CreateSQL_InsertWorkSinseiInfoSy(dtRow, iSerial + 1, iSCMLCRL))

                    '入力情報Tblの削除処理　請求情報収入情報明細テーブルへ削除処理
                    db.Execute("DELETE FROM W_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")

                    ' Each income row of this ID is copied with serial iSerial + 1, the same
                    ' number given to the income-detail record inserted above. With iSerial 1, the
                    ' application record gets 1, and the income record and these rows get 2.
                    For Each dtSyunyu As DataRow In dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & strCertiID.Replace("'", "''") & "'")
                        db.Execute(CreateSQL_InsertWorkSyunyu(dtSyunyu, iSerial + 1))
                    Next

                    '個人情報Tblの削除処理
                    db.Execute("DELETE FROM W_JKSDAITYO_BASE WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")

                    ' Every work table follows the same pattern for this ID: delete its existing
                    ' rows, then insert each matching dataset row. Rerunning the registration
                    ' therefore replaces the ID's work data instead of adding to it. Base rows are
                    ' re-read by filter, so all rows sharing the ID are copied.
                    For Each dtBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID= '" & strCertiID.Replace("'", "''") & "'")
                        db.Execute(CreateSQL_InsertWorkDaityouBase(dtBase))
                    Next

                    '給付状況Tblの削除処理
                    db.Execute("DELETE FROM W_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")

                    For Each dtState As DataRow In dstData.Tables(T_JKSDAITYO_STATE).Select("CERTIFICATION_ID= '" & strCertiID.Replace("'", "''") & "'")
                        db.Execute(CreateSQL_IncWorkJyuState(dtState))
                    Next
                    '給付状況加算Tblの削除処理
                    db.Execute("DELETE FROM W_JKSDAITYO_KASAN WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")
                    ' State, addition and detail rows are cleared and refilled in that order. An
                    ' ID absent from one of these dataset tables leaves that work table without
                    ' rows for it.
                    For Each dtKasan As DataRow In dstData.Tables(T_JKSDAITYO_KASAN).Select("CERTIFICATION_ID= '" & strCertiID.Replace("'", "''") & "'")
                        db.Execute(CreateSQL_IncWorkJyuKasan(dtKasan))
                    Next

                    '給付金額/自己負担額Tblの削除処理
                    db.Execute("DELETE FROM W_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertiID) & "'")
                    For Each dtDetail As DataRow In dstData.Tables(T_JKSDAITYO_DETAIL).Select("CERTIFICATION_ID= '" & strCertiID.Replace("'", "''") & "'")
                        db.Execute(CreateSQL_IncWorkJyuDtl(dtDetail))
                    Next
                Next

                'TRAN END
                db.Commit()
                ' True is set only after Commit returns. An exception anywhere, including one from
                ' a SQL-building helper over a missing row column, skips this line, so the
                ' function returns False after the rollback.
                workDataInsert = True

            Catch ex As Exception
                ' The error is only logged here and not rethrown, so the caller learns of the
                ' failure solely from the False result.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)

                db.Rollback()

            Finally
                ' Close runs after either Commit or Rollback; leaving the Using block then
                ' disposes db.
                db.Close()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Builds the query for the highest SERIAL_NUMBER among this certification ID's W_SHINSEIINFO
    ''' rows with STATUS = 1. ifnull turns the NULL from no match into 0, so the caller can always
    ''' add 1. Trace entries are written on entry and, through Finally, on exit, even if building
    ''' fails.
    ''' </summary>
    Private Function CreateSQL_WorkShinseiInfoMaxGet(ByVal dCertificationID As String) As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]CreateSQL_CorrectMaxGet：開始", Nothing)
            Dim sbSQL As New StringBuilder()
            sbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sbSQL.AppendLine("FROM   W_SHINSEIINFO  ")
            sbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")
            sbSQL.AppendLine("AND    STATUS = 1 ")    '//確定者のみ対象にする
            CreateSQL_WorkShinseiInfoMaxGet = sbSQL.ToString()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]CreateSQL_CorrectMaxGet：終了", Nothing)
        End Try

    End Function

    '-----------------------------------------------------------------------------
    '機能　　　　：　Workデータのシリアルナンバーの最大値を取得するSQL文を返します。
    '-----------------------------------------------------------------------------
    Private Function CreateSQL_GetWorkJksStateMax() As String

        ' Returns the highest serial across W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER and
        ' W_STATE_MANAGE.SERIAL_NUMBER. Each inner query yields one table's maximum, UNION ALL
        ' stacks the two values, and the outer max picks the larger.
        Try
            Dim sbSql As New StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("  max( SRL_MAX ) as SRL_MAX ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("( ")
            ' Prefixing '000000' and keeping the last six characters makes text order match
            ' numeric order. For example, 9 becomes '000009' and 12 becomes '000012', so 12 wins,
            ' whereas plain '9' would sort above '12'. Longer values keep only their last six
            ' digits.
            sbSql.AppendLine("  SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            sbSql.AppendLine("  FROM   W_SHINSEIINFO ")
            sbSql.AppendLine("  UNION ALL ")
            ' An empty table yields the integer 0 from ifnull. SQLite orders integers below text,
            ' so the outer max still prefers a padded value from the other table, and returns 0
            ' only when both tables are empty.
            sbSql.AppendLine("  SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            sbSql.AppendLine("  FROM   W_STATE_MANAGE ")
            sbSql.AppendLine(") ")

            '戻り値セット
            CreateSQL_GetWorkJksStateMax = sbSql.ToString

        Catch ex As Exception
            Throw ex

        End Try
    End Function
End Class
