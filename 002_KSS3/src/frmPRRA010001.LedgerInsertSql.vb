Imports System.Text

Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form


#Region "内部定数"


#End Region


    ''' <summary>
    ''' 新規状態取得テーブル登録用SQL文作成処理
    ''' </summary>
    ''' <param name="dtRow">状態取得処理テーブルの情報を返すDataRow</param>
    ''' <returns>insert文</returns>
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String
        
        ' Builds an INSERT for T_JKSDAITYO_STATE from one DataRow and only returns the text.
        ' Column names and VALUES are written in two separate passes, so both must keep the same
        ' order and count: 7 fixed columns plus 12 monthly ones, 19 in all.
        Try
            Dim strbuilder As New StringBuilder
            Dim i As Integer

            'SQLの作成
            'INSERT
            strbuilder.AppendLine("")
            ' The empty AppendLine before this puts a line break ahead of the statement, and every
            ' piece after it goes on its own line.
            strbuilder.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            strbuilder.AppendLine("(")
            strbuilder.AppendLine("   CERTIFICATION_ID ")
            strbuilder.AppendLine(" , TARGET_YEAR ")
            strbuilder.AppendLine(" , CREATE_DATE ")
            strbuilder.AppendLine(" , CREATE_USER_ID ")
            strbuilder.AppendLine(" , UPDATE_DATE ")
            strbuilder.AppendLine(" , UPDATE_USER_ID ")
            strbuilder.AppendLine(" , DELETE_FLG ")
            ' The month suffix runs from 1 to 12, giving JUKYU_STATE_1 through JUKYU_STATE_12. The
            ' values loop below must use the same range and order.
            For i = 1 To 12
                strbuilder.AppendLine(" , JUKYU_STATE_" & i.ToString)
            Next
            strbuilder.AppendLine(" ) ")
            strbuilder.AppendLine("VALUES ")
            strbuilder.AppendLine(" ( ")
            ' Each value is read with dtRow.Item(name), so a row without a column of exactly that
            ' name makes Item throw ArgumentException. The value is wrapped in single quotes after
            ' RpKg, so it enters the statement as a string literal whatever the column's type.
            strbuilder.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ") '証明ID
            strbuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ") '対象年度
            ' The SQLite engine evaluates datetime('now','localtime') when the statement runs, so
            ' CREATE_DATE and UPDATE_DATE come from the database side's local clock and not from
            ' dtRow.
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')登録日付(sysdate)
            ' The user ID comes from the shared clsDefine._strUserID and not from dtRow, so
            ' whatever it holds at call time is written as both creator and updater.
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '登録者ID
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')更新日付(sysdate)
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '更新者ID
            ' DELETE_FLG is always inserted as the bare literal 0, whatever the row holds.
            strbuilder.AppendLine(" , 0 ")
            ' This loop pairs with the column loop above, so the i-th value fills JUKYU_STATE_i.
            ' For example, i = 3 reads dtRow column "JUKYU_STATE_3" into JUKYU_STATE_3.
            For i = 1 To 12
                strbuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("JUKYU_STATE_" & i.ToString).ToString) & "' ") 'フォーマット
            Next
            strbuilder.AppendLine(" ) ")

            'SQLを返す
            Return strbuilder.ToString

        Catch ex As Exception
            ' Any exception raised while building goes back to the caller, so no partial SQL text
            ' is ever returned.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 新規加算情報取得テーブル登録用SQL文作成処理
    ''' </summary>
    ''' <param name="dtRow">加算情報処理テーブルの情報を返すDataRow</param>
    ''' <returns>insert文</returns>
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String

        ' Has the same shape as the state insert, but for T_JKSDAITYO_KASAN with KASAN_KBN_1..12.
        ' That gives 19 columns against 19 values, with DELETE_FLG again fixed at 0.
        Try
            Dim strbuilder As New StringBuilder
            Dim i As Integer
            'SQLの作成
            'INSERT
            strbuilder.AppendLine("")
            strbuilder.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            strbuilder.AppendLine("(")
            strbuilder.AppendLine("   CERTIFICATION_ID ")
            strbuilder.AppendLine(" , TARGET_YEAR ")
            strbuilder.AppendLine(" , CREATE_DATE ")
            strbuilder.AppendLine(" , CREATE_USER_ID ")
            strbuilder.AppendLine(" , UPDATE_DATE ")
            strbuilder.AppendLine(" , UPDATE_USER_ID ")
            strbuilder.AppendLine(" , DELETE_FLG ")
            For i = 1 To 12
                strbuilder.AppendLine(" , KASAN_KBN_" & i.ToString)
            Next
            strbuilder.AppendLine(" ) ")
            strbuilder.AppendLine("VALUES ")
            strbuilder.AppendLine(" ( ")
            strbuilder.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ") '証明ID
            strbuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ") '対象年度
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')登録日付(sysdate)
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '登録者ID
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')更新日付(sysdate)
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '更新者ID
            strbuilder.AppendLine(" ,0 ")
            ' Must mirror the column loop above, and dtRow must carry KASAN_KBN_1 through
            ' KASAN_KBN_12.
            For i = 1 To 12
                strbuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN_" & i.ToString).ToString) & "' ") 'フォーマット
            Next
            strbuilder.AppendLine(" ) ")

            'SQLを返す
            Return strbuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 新規受給額明細テーブル登録用SQL文作成処理
    ''' </summary>
    ''' <param name="dtRow">受給額明細処理テーブルの情報を返すDataRow</param>
    ''' <returns>insert文</returns>
    Private Function CreateSQL_IncJyuDtl(ByVal dtRow As DataRow) As String

        ' The detail insert has 72 columns: 7 fixed ones, 5 amounts for each of 12 months (60),
        ' and 5 totals. Amounts go through funcCnvToDBData and are appended without quotes, unlike
        ' the ID and user columns.
        Try
            Dim strbuilder As New StringBuilder
            Dim i As Integer
            'SQLの作成
            'INSERT
            strbuilder.AppendLine("")
            strbuilder.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strbuilder.AppendLine("(")
            strbuilder.AppendLine("   CERTIFICATION_ID ")
            strbuilder.AppendLine(" , TARGET_YEAR ")
            strbuilder.AppendLine(" , CREATE_DATE ")
            strbuilder.AppendLine(" , CREATE_USER_ID ")
            strbuilder.AppendLine(" , UPDATE_DATE ")
            strbuilder.AppendLine(" , UPDATE_USER_ID ")
            strbuilder.AppendLine(" , DELETE_FLG ")
            ' Columns are grouped by month, not by kind: FEES_AMOUNT_1, REDUCE_AMOUNT_1,
            ' PAY_AMOUNT_1, ADD_AMOUNT_1 and TOTAL_AMOUNT_1 come first, then FEES_AMOUNT_2, and so
            ' on. The values loop follows the same order, so reordering only one loop shifts every
            ' amount into the wrong column.
            For i = 1 To 12
                'SQLの作成
                strbuilder.AppendLine(" , FEES_AMOUNT_" & i.ToString)
                strbuilder.AppendLine(" , REDUCE_AMOUNT_" & i.ToString)
                strbuilder.AppendLine(" , PAY_AMOUNT_" & i.ToString)
                strbuilder.AppendLine(" , ADD_AMOUNT_" & i.ToString)
                strbuilder.AppendLine(" , TOTAL_AMOUNT_" & i.ToString)
            Next
            ' The five totals follow all 60 monthly columns. They are taken as stored in dtRow;
            ' this method neither computes them nor checks them against the monthly amounts.
            strbuilder.AppendLine(" , FEES_TOTAL ")
            strbuilder.AppendLine(" , REDUCE_TOTAL ")
            strbuilder.AppendLine(" , PAY_TOTAL ")
            strbuilder.AppendLine(" , ADD_TOTAL ")
            strbuilder.AppendLine(" , ALL_TOTAL ")
            strbuilder.AppendLine(" ) ")
            strbuilder.AppendLine("VALUES ")
            strbuilder.AppendLine(" ( ")
            strbuilder.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ") '証明ID
            strbuilder.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ") '対象年度
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')登録日付(sysdate)
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '登録者ID
            strbuilder.AppendLine(" ,  datetime('now' , 'localtime') ") ')更新日付(sysdate)
            strbuilder.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '更新者ID
            strbuilder.AppendLine(" ,0 ")
            For i = 1 To 12
                ' dtRow.Item returns an Object that is passed to funcCnvToDBData unchanged,
                ' without ToString. Its result is appended bare, so the text it returns becomes
                ' the SQL literal as it is.
                strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_" & i.ToString)))
                strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_" & i.ToString)))
                strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_" & i.ToString)))
                strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_" & i.ToString)))
                strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_" & i.ToString)))
            Next
            ' The totals are read in the same order as the total column names above: FEES, REDUCE,
            ' PAY, ADD, then ALL.
            strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_TOTAL")))
            strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_TOTAL")))
            strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_TOTAL")))
            strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_TOTAL")))
            strbuilder.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ALL_TOTAL")))
            strbuilder.AppendLine(" ) ")

            'SQLを返す
            Return strbuilder.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' M_SCL_SETTISYA 更新SQL作成
    ''' </summary>
    ''' <param name="objData">施設被保険者情報転送クラス</param>
    ''' <returns>SQL文</returns>
    ''' <remarks>通常対象の学校の更新をおこなうSQL作成</remarks>
    Private Function CreateSQL_SclSettisyaUpdate(ByRef objData As Object) As String

        '2016/09/02 市町村特例制度対応(非表示にするため追記) START
        Try
            ' The start trace is written before any work. The matching end entry in Finally is
            ' written both on success and when an exception leaves the method.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_SclSettisyaUpdate：開始", Nothing)

            ' objData is declared As Object, so every objData.strXxx access is late-bound and
            ' resolved at run time. A member missing on the passed object fails at run time, not
            ' at compile time. The ByRef parameter is never reassigned here.
            Dim strBuilder As New StringBuilder
            '更新文
            strBuilder.AppendLine(" UPDATE  M_SCL_SETTISYA ")
            '設定項目
            strBuilder.AppendLine(" SET     SETTISYA_NAME   = '" & clsDBCommon.RpKg(objData.strSettisyaName) & "'")
            strBuilder.AppendLine("  ,      DAIHYO_YAKU     = '" & clsDBCommon.RpKg(objData.strSettisyaDaihyoYaku) & "'")
            strBuilder.AppendLine("  ,      DAIHYO_NAME     = '" & clsDBCommon.RpKg(objData.strSettisyaDaihyoName) & "'")
            strBuilder.AppendLine("  ,      POST_NUMBER     = '" & clsDBCommon.RpKg(objData.strSettisyaPostNumber) & "'")
            strBuilder.AppendLine("  ,      ADDRESS1        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress1) & "'")
            strBuilder.AppendLine("  ,      ADDRESS2        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress2) & "'")
            strBuilder.AppendLine("  ,      ADDRESS3        = '" & clsDBCommon.RpKg(objData.strSettisyaAddress3) & "'")

            '条件項目
            strBuilder.AppendLine(" WHERE   TDFK_ID         = '" & clsDBCommon.RpKg(objData.strSettisyaTdkfId) & "'")             '都道府県ＩＤ
            ' Rows are matched on three keys, TDFK_ID, SETTISYA_KBN and SETTISYA_ID, each compared
            ' as a quoted string. If no row matches, the UPDATE changes zero rows and raises no
            ' error.
            strBuilder.AppendLine(" AND     SETTISYA_KBN    = '" & clsDBCommon.RpKg(objData.strSettisyaKbn) & "'")      '設置者区分
            strBuilder.AppendLine(" AND     SETTISYA_ID     = '" & clsDBCommon.RpKg(objData.strSettisyaId) & "'")       '設置者ＩＤ

            Return strBuilder.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_SclSettisyaUpdate：終了", Nothing)
        End Try
        '2016/09/02 市町村特例制度対応(非表示にするため追記) END

    End Function

    ''' <summary>
    ''' M_SCHOOL 更新SQL作成
    ''' </summary>
    ''' <param name="objData">施設被保険者情報転送クラス</param>
    ''' <returns>SQL文</returns>
    ''' <remarks>通常対象の学校の更新をおこなうSQL作成</remarks>
    Private Function CreateSQL_SchoolUpdate(ByRef objData As Object) As String

        '2016/09/02 市町村特例制度対応(非表示にするため追記) START
        Try
            ' Follows the same trace-and-build pattern as the M_SCL_SETTISYA update, but for
            ' M_SCHOOL.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_SchoolUpdate：開始", Nothing)

            Dim strBuilder As New StringBuilder
            '更新文
            strBuilder.AppendLine("UPDATE M_SCHOOL ")
            '設定項目
            strBuilder.AppendLine("SET     SCHOOL_NAME  = '" & clsDBCommon.RpKg(objData.strSchoolName) & "'")
            ' These values come from strSchoolSettisyaKbn and strSchoolSettisyaId. Those members
            ' are separate from strSettisyaKbn and strSettisyaId, which are used as keys in
            ' CreateSQL_SclSettisyaUpdate, and this code does not tie the two pairs together.
            strBuilder.AppendLine(" ,      SETTISYA_KBN = '" & clsDBCommon.RpKg(objData.strSchoolSettisyaKbn) & "'")
            strBuilder.AppendLine(" ,      SETTISYA_ID  = '" & clsDBCommon.RpKg(objData.strSchoolSettisyaId) & "'")
            strBuilder.AppendLine(" ,      YAKUSYOKU    = '" & clsDBCommon.RpKg(objData.strSchoolDaihyoYaku) & "'")
            strBuilder.AppendLine(" ,      DAIHYOSYA    = '" & clsDBCommon.RpKg(objData.strSchoolDaihyoName) & "'")
            strBuilder.AppendLine(" ,      ADDRESS1     = '" & clsDBCommon.RpKg(objData.strSchoolAddress1) & "'")
            strBuilder.AppendLine(" ,      ADDRESS2     = '" & clsDBCommon.RpKg(objData.strSchoolAddress2) & "'")
            strBuilder.AppendLine(" ,      ADDRESS3     = '" & clsDBCommon.RpKg(objData.strSchoolAddress3) & "'")
            ' MONTH_FEES and UNIT_FEES are the only unquoted values in this statement. Like the
            ' detail amounts, they go through funcCnvToDBData and are inserted exactly as it
            ' returns them.
            strBuilder.AppendLine(" ,      MONTH_FEES   = " & clsCommon.funcCnvToDBData(objData.strSchoolMonthFees))
            strBuilder.AppendLine(" ,      UNIT_FEES    = " & clsCommon.funcCnvToDBData(objData.strSchoolUnitFees))
            strBuilder.AppendLine(" ,      SCHOOL_INJI  = '" & clsDBCommon.RpKg(objData.strSchoolInji) & "'")

            '条件項目
            strBuilder.AppendLine(" WHERE  TDFK_ID      = '" & clsDBCommon.RpKg(objData.strSchoolTdkfId) & "'")
            ' The key has four parts: TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE. Because COURSE is
            ' part of it, only the row for that one course of the school is changed.
            strBuilder.AppendLine(" AND    SCHOOL_SYU   = '" & clsDBCommon.RpKg(objData.strSchoolSyu) & "'")
            strBuilder.AppendLine(" AND    SCHOOL_ID    = '" & clsDBCommon.RpKg(objData.strSchoolId) & "'")
            strBuilder.AppendLine(" AND    COURSE       = '" & clsDBCommon.RpKg(objData.strSchoolCourse) & "'")

            ' Only the SQL text is returned. Executing it, and ordering it against the
            ' M_SCL_SETTISYA update, is left to the caller.
            Return strBuilder.ToString()

        Catch ex As Exception
            Throw ex
        Finally
            ' The end trace runs in Finally, so a failed build still logs its end after the
            ' exception is rethrown.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_SchoolUpdate：終了", Nothing)
        End Try
        '2016/09/02 市町村特例制度対応(非表示にするため追記) END

    End Function

End Class
