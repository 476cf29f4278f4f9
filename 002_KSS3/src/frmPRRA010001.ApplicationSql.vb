' Builds the SQL text that this form runs against SQLite tables: T_SHINSEIINFO application rows,
' the T_JKSDAITYO_BASE ledger, its T_JKSDAITYO_SYUNYU income rows and the T_STATE_MANAGE record.
' Each function only concatenates one statement in a StringBuilder and returns the string; none of
' them opens a connection or executes anything. Values come from the ID or DataRow passed in, from
' form controls such as dtpNoticeDay, dtpCertificateDay and the txtCBunSyoNoOk/Ng boxes, and from
' shared state in form fields (iSinseiNo, iModifyNo, the CSV names, dstData) and in clsDefine
' (school keys, processing year, user ID), so that state must be filled before a builder is
' called. iSinseiNo ties the tables together: it becomes T_STATE_MANAGE.SERIAL_NUMBER and the
' SCHOOL_SERIAL_NUMBER of the inserted T_SHINSEIINFO rows, and CreateSQL_UpdateNoticeDay joins on
' that link.
Imports System.Data.SQLite
Imports System.Text

Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

#Region "定数"
#End Region

#Region "変数"
#End Region

#Region "通知日更新SQL生成"
    ''' <summary>
    ''' 通知日更新
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDay(ByVal dCertificationID As String) As String
        ' Returns an UPDATE that writes the dtpNoticeDay date into DECIDE_DAY, but only on this
        ' certification's T_SHINSEIINFO rows whose SCHOOL_SERIAL_NUMBER belongs to a
        ' T_STATE_MANAGE record of the current prefecture, school type, school, course and
        ' processing year with SYORI_KBN '01'; the certification's rows linked to other schools or
        ' years keep their date.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_UpdateNoticeDay：開始")
            Dim objSQL As New StringBuilder

            '-----------------------------------------------------------------
            ' T_SHINSEIINFO DECIDE_DAYを更新する「承認情報」更新SQL文の生成
            '-----------------------------------------------------------------
            objSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            ' CDate parses the picker text and throws InvalidCastException if it is not a date;
            ' reformatting to yyyy/MM/dd hands funcCnvDateToDBDate one fixed layout whatever the
            ' display format, and its result is appended without quotes, so it lands in the SQL
            ' exactly as returned.
            objSQL.AppendLine("SET DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' The certification ID is filtered twice, here and inside the subquery; both copies
            ' come from the same argument and must stay identical, or the IN list would be drawn
            ' from another certification's rows.
            objSQL.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")
            objSQL.AppendLine("AND SCHOOL_SERIAL_NUMBER IN ")
            objSQL.AppendLine("( ")
            objSQL.AppendLine("  SELECT ")
            objSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            objSQL.AppendLine("  FROM ")
            objSQL.AppendLine("    T_SHINSEIINFO ")
            objSQL.AppendLine("  INNER JOIN ")
            objSQL.AppendLine("    T_STATE_MANAGE ")
            objSQL.AppendLine("  ON ")
            objSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            objSQL.AppendLine("  WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")
            ' These clsDefine values are concatenated as held, without RpKg, and compared as
            ' quoted text, so they must equal what CreateSQL_InsertSt stored from the same fields.
            objSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            objSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            objSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            objSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            ' _intShoriNendo is turned into text by & and quoted, the same shape
            ' CreateSQL_InsertSt gives TARGET_YEAR with ToString inside quotes, so a year value n
            ' is 'n' on both sides.
            objSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' '01' is the SYORI_KBN literal CreateSQL_InsertSt writes, so the state records that
            ' builder inserts are the ones this update can reach.
            objSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '01' ")
            objSQL.AppendLine(") ")

            ' SQL文設定
            CreateSQL_UpdateNoticeDay = objSQL.ToString

        Catch ex As Exception
            ' Any failure while building, such as an unreadable date in the picker, reaches the
            ' caller; no partial SQL is returned.
            Throw ex

        Finally
            ' Runs whether the build succeeded or threw, so each start trace line gets its
            ' matching end line.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_UpdateNoticeDay：終了")
        End Try
    End Function
#End Region

#Region "文書番号更新SQL生成"
    ''' <summary>
    ''' 文書番号更新
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <param name="status"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateBunsyoBangou(ByVal dCertificationID As String, ByVal status As String) As String
        ' Returns an UPDATE of the ledger's document number, with status choosing the columns: "2"
        ' writes txtCBunSyoNoOk into CBUNSYO_NO_OK and sets CERTIFICATE_DAY from
        ' dtpCertificateDay; any other value, including an empty string or Nothing, writes
        ' txtCBunSyoNoNg into CBUNSYO_NO_NG and sets CERTIFICATE_DAY to NULL. The number column
        ' not chosen keeps its stored value.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_UpdateBunsyoBangou：開始")
            Dim objSQL As New StringBuilder

            '-----------------------------------------------------------------
            ' T_JKSDAITYO_BASE 文書番号を更新する「承認情報」更新SQL文の生成
            '-----------------------------------------------------------------
            objSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")

            ' Exact text comparison, so "02" or " 2" takes the NG branch.
            If status = "2" Then
                objSQL.AppendLine("SET CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                ' dtpCertificateDay is read only in this branch, so it needs a parsable date only
                ' when the status is "2".
                objSQL.AppendLine(", CERTIFICATE_DAY = " & clsCommon.funcCnvDateToDBDate((Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd"))))
            Else
                objSQL.AppendLine("SET CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                ' Because the day is cleared here, moving a ledger from status "2" to another
                ' status drops the certificate day recorded earlier.
                objSQL.AppendLine(", CERTIFICATE_DAY = NULL")
            End If

            ' Only the certification ID limits the update, so every T_JKSDAITYO_BASE row carrying
            ' that ID is changed.
            objSQL.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")

            ' SQL文設定
            CreateSQL_UpdateBunsyoBangou = objSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_UpdateBunsyoBangou：終了")
        End Try
    End Function
#End Region

#Region "申請書番号取得SQL生成"
    ''' <summary>
    ''' 申請書連番の最大値を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoMaxGet(ByVal dCertificationID As String) As String
        ' Returns a SELECT of the highest T_SHINSEIINFO SERIAL_NUMBER for the certification, in
        ' column SERIAL_MAX; ifnull turns the NULL that max gives over no rows into 0. For rows
        ' numbered 1, 2 and 5 the result is 5; for none it is 0.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_CorrectMaxGet：開始")
            Dim objSQL As New StringBuilder

            '申請書連番の最大値を取得するSQL発行------------------------------------------------------------------
            objSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            objSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            ' DELETE_FLG is not tested, so rows whatever their flag count toward the maximum.
            objSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")
            ' SQL文設定
            CreateSQL_ShinseiInfoMaxGet = objSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_CorrectMaxGet：終了")
        End Try
    End Function
#End Region

#Region "T_SHINSEIINFO承認情報を削除するSQL生成"
    ''' <summary>
    ''' 「承認情報」削除SQL文を生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoDelete(ByVal dtCretificationID As String) As String
        ' Returns a DELETE that physically removes every T_SHINSEIINFO row of the certification
        ' whose STATUS is 2, the status both T_SHINSEIINFO insert builders in this class write;
        ' run ahead of those inserts, it clears earlier rows of that status instead of leaving new
        ' ones beside them.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_ShinseiInfoDelete：開始")
            Dim objSQL As New StringBuilder

            ' This removes rows outright rather than setting DELETE_FLG, and rows of other
            ' statuses for the same certification stay.
            objSQL.AppendLine("DELETE ")
            objSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            objSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtCretificationID) & "' ")
            objSQL.AppendLine("AND    STATUS = 2 ")

            ' SQL文設定
            CreateSQL_ShinseiInfoDelete = objSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]CreateSQL_ShinseiInfoDelete：終了")
        End Try
    End Function
#End Region

#Region "ST挿入SQL生成"
    ''' <summary>
    ''' ST挿入SQLを生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSt() As String
        ' Returns an INSERT of one T_STATE_MANAGE record for the current prefecture, school type,
        ' school, course and processing year, keyed by the form's iSinseiNo as SERIAL_NUMBER.
        ' SYORI_KBN '01', STATUS '2' and DELETE_FLG 0 are fixed; MODIFY_TIMES comes from iModifyNo
        ' and the two CSV name columns from strInCsvName and strOutCsvName.
        Try
            Dim objSQL As New StringBuilder
            objSQL.AppendLine("")
            objSQL.AppendLine("INSERT INTO T_STATE_MANAGE ")
            objSQL.AppendLine("(")
            ' The column list and the VALUES list are paired by position, so any column added here
            ' needs its value at the same place below.
            objSQL.AppendLine("  TDFK_ID ")
            objSQL.AppendLine(" ,SCHOOL_SYU ")
            objSQL.AppendLine(" ,SCHOOL_ID ")
            objSQL.AppendLine(" ,COURSE ")
            objSQL.AppendLine(" ,TARGET_YEAR ")
            objSQL.AppendLine(" ,SERIAL_NUMBER ")
            objSQL.AppendLine(" ,DELETE_FLG ")
            objSQL.AppendLine(" ,SYORI_KBN ")
            objSQL.AppendLine(" ,MODIFY_TIMES ")
            objSQL.AppendLine(" ,STATUS ")
            objSQL.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")
            objSQL.AppendLine(" ,SHINSA_CSV_FILE_NAME ")
            objSQL.AppendLine(" , CREATE_DATE ")                  '作成日時
            objSQL.AppendLine(" , CREATE_USER_ID ")                  '作成ユーザーID
            objSQL.AppendLine(" , UPDATE_DATE ")                  '更新日時
            objSQL.AppendLine(" , UPDATE_USER_ID ")                  '更新ユーザーID	
            objSQL.AppendLine(" ) ")
            objSQL.AppendLine("VALUES ")
            objSQL.AppendLine(" ( ")
            objSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            ' School code and course go in as held, without RpKg, in the same form
            ' CreateSQL_UpdateNoticeDay compares them.
            objSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            objSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            objSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            ' SERIAL_NUMBER is written as a bare number; it is the value CreateSQL_UpdateNoticeDay
            ' later matches against SCHOOL_SERIAL_NUMBER.
            objSQL.AppendLine(" ," & iSinseiNo.ToString())
            objSQL.AppendLine(" ,0 ")
            ' This '01' must stay equal to the SYORI_KBN literal in CreateSQL_UpdateNoticeDay, or
            ' that update stops finding these records.
            objSQL.AppendLine(" ,'01' ")
            ' MODIFY_TIMES is written quoted as text, while the serial above is a bare number.
            objSQL.AppendLine(" ,'" & iModifyNo.ToString() & "' ")
            objSQL.AppendLine(" ,'2' ")
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(strInCsvName) & "'")
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(strOutCsvName) & "'")
            ' datetime('now','localtime') is evaluated by SQLite when the statement runs, so both
            ' timestamps give the local clock at execution, not the moment this text was built.
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" ) ")

            ' SQL文設定
            CreateSQL_InsertSt = objSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "審査情報挿入SQL生成"
    ''' <summary>
    ''' 審査情報挿入SQLを生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSk(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Returns an INSERT of one T_SHINSEIINFO row with APPLY_KUBUN '01' and STATUS '2' for
        ' dtRow's certification, using iSerialNo as its SERIAL_NUMBER and the form field iSinseiNo
        ' as SCHOOL_SERIAL_NUMBER. dtRow must carry CERTIFICATION_ID, APPLY_DAY,
        ' CERTIFICATE_STATUS and REASON; a missing column makes the DataRow indexer throw
        ' ArgumentException, which is passed on.
        Try
            Dim objSQL As New StringBuilder
            objSQL.AppendLine("")
            objSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            objSQL.AppendLine("(")
            ' In this builder APPLY_DAY is listed before DECIDE_DAY and the audit columns come
            ' last; CreateSQL_InsertSinseiInfoSy uses a different order, so values must be checked
            ' against each builder's own list.
            objSQL.AppendLine("  CERTIFICATION_ID ")
            objSQL.AppendLine(" ,SERIAL_NUMBER ")
            objSQL.AppendLine(" ,DELETE_FLG ")
            objSQL.AppendLine(" ,APPLY_KUBUN ")
            objSQL.AppendLine(" ,START_YM ")
            objSQL.AppendLine(" ,APPLY_DAY ")
            objSQL.AppendLine(" ,DECIDE_DAY ")
            objSQL.AppendLine(" ,STATUS ")
            objSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            objSQL.AppendLine(" , SETVALUE ")
            objSQL.AppendLine(" , REASON ")
            objSQL.AppendLine(" , CREATE_DATE ")                  '作成日時
            objSQL.AppendLine(" , CREATE_USER_ID ")                  '作成ユーザーID
            objSQL.AppendLine(" , UPDATE_DATE ")                  '更新日時
            objSQL.AppendLine(" , UPDATE_USER_ID ")                  '更新ユーザーID	
            objSQL.AppendLine(" ) ")
            objSQL.AppendLine("VALUES ")
            objSQL.AppendLine(" ( ")
            objSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            objSQL.AppendLine(" , " & iSerialNo)
            objSQL.AppendLine(" ,0 ")
            objSQL.AppendLine(" ,'01' ")
            ' START_YM is derived from the row's APPLY_DAY text, passed through funcStMonthFirst
            ' and then funcCnvDateToDBDate, and appended unquoted.
            objSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(dtRow("APPLY_DAY").ToString)))
            objSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpSinseibi.ToString), "yyyy/MM/dd")))
            ' DECIDE_DAY receives the same notice-day value CreateSQL_UpdateNoticeDay writes, so a
            ' new row already holds the current date from the picker.
            objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            objSQL.AppendLine(" ,'2' ")
            ' iSinseiNo links this row to the T_STATE_MANAGE record built by CreateSQL_InsertSt;
            ' both must be built while the field holds the same value.
            objSQL.AppendLine(" , " & iSinseiNo)
            ' SETVALUE stores the row's CERTIFICATE_STATUS text.
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" ) ")

            ' SQL文設定
            CreateSQL_InsertSinseiInfoSk = objSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "承認情報挿入SQL生成"
    ''' <summary>
    ''' 承認情報挿入SQLを生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSy(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Returns an INSERT of a second kind of T_SHINSEIINFO row: APPLY_KUBUN '04' instead of
        ' '01', with SETVALUE5 fixed to '1' besides the fields CreateSQL_InsertSinseiInfoSk fills.
        ' Its SERIAL_NUMBER is whatever iSerialNo the caller passes; nothing here keeps it apart
        ' from the serial given to the '01' row.
        Try
            Dim objSQL As New StringBuilder
            objSQL.AppendLine("")
            objSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            objSQL.AppendLine("(")
            ' Columns run in a different order from the Sk builder, with DECIDE_DAY before the
            ' audit columns and APPLY_DAY after them; each VALUES entry below pairs with this list
            ' by position.
            objSQL.AppendLine("  CERTIFICATION_ID ")
            objSQL.AppendLine(" ,SERIAL_NUMBER ")
            objSQL.AppendLine(" ,DELETE_FLG ")
            objSQL.AppendLine(" ,APPLY_KUBUN ")
            objSQL.AppendLine(" ,START_YM ")
            objSQL.AppendLine(" ,STATUS ")
            objSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            objSQL.AppendLine(" ,DECIDE_DAY ")
            objSQL.AppendLine(" , CREATE_DATE ")                  '作成日時
            objSQL.AppendLine(" , CREATE_USER_ID ")                  '作成ユーザーID
            objSQL.AppendLine(" , UPDATE_DATE ")                  '更新日時
            objSQL.AppendLine(" , UPDATE_USER_ID ")                  '更新ユーザーID
            objSQL.AppendLine(" , APPLY_DAY ")                  '申請日
            objSQL.AppendLine(" , SETVALUE ")
            objSQL.AppendLine(" , SETVALUE5 ")
            objSQL.AppendLine(" , REASON ")
            objSQL.AppendLine(" ) ")
            objSQL.AppendLine("VALUES ")
            objSQL.AppendLine(" ( ")
            objSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            objSQL.AppendLine(" , " & iSerialNo)
            objSQL.AppendLine(" ,0 ")
            ' '04' sets this row apart from the '01' row of CreateSQL_InsertSinseiInfoSk;
            ' START_YM, STATUS and SCHOOL_SERIAL_NUMBER are computed the same way in both.
            objSQL.AppendLine(" ,'04' ")
            objSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(dtRow("APPLY_DAY").ToString)))
            objSQL.AppendLine(" ,'2' ")
            objSQL.AppendLine(" , " & iSinseiNo)
            ' DECIDE_DAY again comes from dtpNoticeDay, matching CreateSQL_UpdateNoticeDay.
            objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            objSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpSinseibi.ToString), "yyyy/MM/dd")))
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")
            ' '1' fills SETVALUE5, a column the Sk builder leaves out.
            objSQL.AppendLine(" , '1' ")
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")
            objSQL.AppendLine(" ) ")

            ' SQL文設定
            CreateSQL_InsertSinseiInfoSy = objSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "収入状況挿入SQL生成"
    ''' <summary>
    ''' 収入状況挿入SQLを生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSyunyu(ByVal dtRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Returns an INSERT copying one income row from dtRow into T_JKSDAITYO_SYUNYU under serial
        ' iSerialNo. Every value, including the serial and the income amounts, is written as a
        ' quoted literal after RpKg; only DELETE_FLG and the two timestamps are unquoted, and the
        ' user IDs go in without RpKg. dtRow must hold every column read below, or the indexer
        ' throws ArgumentException.
        Try
            Dim objSQL As New StringBuilder
            '収入状況挿入SQL生成
            objSQL.AppendLine("")
            ' Column and value lists are paired by position; the trailing comments on both sides
            ' name each pair, so keep them aligned when adding a column.
            objSQL.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            objSQL.AppendLine("(")
            objSQL.AppendLine("  CERTIFICATION_ID ")                                                       '認定ID
            objSQL.AppendLine(" ,SERIAL_NUMBER ")                                                          '連番
            objSQL.AppendLine(" ,DELETE_FLG ")                                                             '削除フラグ
            objSQL.AppendLine(" ,KIKAN_KBN ")                                                              '年収算定期間区分
            objSQL.AppendLine(" ,GUARDIAN_1_KAKUNIN ")                                                     '主たる家計支持者確認結果
            objSQL.AppendLine(" ,GUARDIAN_1_INCOME ")                                                      '主たる家計支持者収入額
            objSQL.AppendLine(" ,GUARDIAN_2_KAKUNIN ")                                                     '第二家計支持者確認結果
            objSQL.AppendLine(" ,GUARDIAN_2_INCOME ")                                                      '第二家計支持者区収入額
            objSQL.AppendLine(" ,KASAN_KBN ")                                                              '加算区分
            objSQL.AppendLine(" ,TARGET_YEAR ")                                                            '対象年度
            objSQL.AppendLine(" ,INCOME_KIKAN ")                                                           '収入期間
            objSQL.AppendLine(" ,CREATE_DATE ")                                                            '作成日時
            objSQL.AppendLine(" ,CREATE_USER_ID ")                                                         '作成ユーザーID
            objSQL.AppendLine(" ,UPDATE_DATE ")                                                            '更新日時
            objSQL.AppendLine(" ,UPDATE_USER_ID ")                                                         '更新ユーザーID
            objSQL.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            objSQL.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            objSQL.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            objSQL.AppendLine(" ) ")
            objSQL.AppendLine("VALUES ")
            objSQL.AppendLine(" ( ")
            objSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                  '認定ID
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")                                  '連番
            objSQL.AppendLine(" , 0 ")                                                                     '削除フラグ
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")                       '収入期間区分
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")               '主たる家計支持者の確認結果
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")                '主たる家計支持者の収入額
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")               '第2家計支持者の確認結果
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")                '第2家計支持者の収入額
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")                        '加算区分
            ' TARGET_YEAR is copied from the row, not taken from clsDefine._intShoriNendo as in
            ' the state record, so income rows can carry a year other than the processing year.
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")                      '対象年度
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")                     '収入期間
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        ' 作成日時
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                       ' 作成ユーザーID
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")                                        ' 更新日時
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                       '更新ユーザーID
            ' SHINSEI_SHINAI_FLG and the two _2 income amounts are copied from the row like the
            ' other values.
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")               '主たる家計支持者収入額2
            objSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")               '第二家計支持者収入額2
            objSQL.AppendLine(" ) ")

            ' SQL文設定
            CreateSQL_InsertSyunyu = objSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "台帳挿入SQL生成"
    ''' <summary>
    ''' 台帳挿入SQLを生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertDaityouBase(ByVal dtRow As DataRow) As String
        ' Returns an INSERT of one T_JKSDAITYO_BASE ledger row built from dtRow plus form state.
        ' It first finds the matching income rows in dstData to read KASAN_KBN, which, together
        ' with CERTIFICATE_STATUS, is passed to clsCommon.ConvAllowDBData for the three
        ' planned-amount columns. The status then picks the OK or NG document-number column and
        ' whether CERTIFICATE_DAY gets the dtpCertificateDay date or NULL, the same split
        ' CreateSQL_UpdateBunsyoBangou makes.
        Try
            Dim objSQL As StringBuilder

            ' Doubling single quotes keeps an ID such as a'b from closing the DataTable.Select
            ' filter literal early; it becomes 'a''b'. dstData must already hold the income table
            ' filled for this certification.
            Dim objSYUNYURows() As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString().Replace("'", "''") & "'")

            ' Only the first matching income row is read; with several matches the rest are
            ' ignored, and with none objSYUNYURows(0) throws IndexOutOfRangeException and no SQL
            ' is produced.
            Dim KASAN_KBN As String = objSYUNYURows(0).Item("KASAN_KBN").ToString()

            objSQL = New StringBuilder
            objSQL.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            objSQL.AppendLine("(")
            objSQL.AppendLine(" CERTIFICATION_ID ")
            objSQL.AppendLine(" ,NAME ")
            objSQL.AppendLine(" ,NAME_KANA ")
            objSQL.AppendLine(" ,BIRTHDAY ")
            objSQL.AppendLine(" ,ADDRESS ")
            objSQL.AppendLine(" ,COURSE ")
            objSQL.AppendLine(" ,APPLY_DAY ")
            objSQL.AppendLine(" ,FEES ")
            objSQL.AppendLine(" ,REDUCE_AMOUNT ")
            objSQL.AppendLine(" ,PLAN_PAY_AMOUNT ")
            objSQL.AppendLine(" ,ZANKIKAN ")
            objSQL.AppendLine(" ,BIKOU ")
            objSQL.AppendLine(" ,SCHOOL_SYU ")
            objSQL.AppendLine(" ,SCHOOL_ID ")
            objSQL.AppendLine(" ,DELETE_FLG ")
            objSQL.AppendLine(" ,CREDIT_FLAG ")
            objSQL.AppendLine(" ,REGISTER_ID ")
            objSQL.AppendLine(" ,CERTIFICATE_STATUS ")
            objSQL.AppendLine(" ,REASON ")
            objSQL.AppendLine(" , CREATE_DATE ")                  '作成日時
            objSQL.AppendLine(" , CREATE_USER_ID ")                  '作成ユーザーID
            objSQL.AppendLine(" , UPDATE_DATE ")                  '更新日時
            objSQL.AppendLine(" , UPDATE_USER_ID ")                  '更新ユーザーID	
            objSQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            objSQL.AppendLine(" , PLAN_ADD_AMOUNT ")
            objSQL.AppendLine(" , START_DT ")
            objSQL.AppendLine(" , CERTIFICATION_ID_FLG ")
            objSQL.AppendLine(" ,CERTIFICATE_DAY ")

            ' The column list here and the VALUES branch below both test CERTIFICATE_STATUS and
            ' must stay in step, or the document number lands under the wrong column. dtRow
            ' returns Object, so the comparison is late-bound and a DBNull status throws
            ' InvalidCastException instead of choosing a branch.
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                objSQL.AppendLine(" ,CBUNSYO_NO_OK ")
            Else
                objSQL.AppendLine(" ,CBUNSYO_NO_NG ")
            End If

            objSQL.AppendLine(" ) ")
            objSQL.AppendLine("VALUES ")
            objSQL.AppendLine(" ( ")
            objSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")        'CERTIFICATION_ID
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")        'NAME
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")        'NAME_KANA
            ' BIRTHDAY and APPLY_DAY pass the row text straight to funcCnvDateToDBDate, whose
            ' result goes in unquoted.
            objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString))        'BIRTHDAY
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")        'ADDRESS
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")        'COURSE
            objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString))        'APPLY_DAY
            ' FEES, REDUCE_AMOUNT and ZANKIKAN go through funcCnvToDBData and are appended without
            ' quotes, unlike the text columns wrapped in quotes after RpKg.
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("FEES")))        'FEES
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")))        'REDUCE_AMOUNT
            ' PLAN_PAY_AMOUNT and PLAN_BASE_AMOUNT pass 0 as the third ConvAllowDBData argument
            ' and PLAN_ADD_AMOUNT passes 1; all three share the row's KASAN_KBN and
            ' CERTIFICATE_STATUS.
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString(), KASAN_KBN, 0, dtRow("CERTIFICATE_STATUS").ToString())))          'PLAN_PAY_AMOUNT
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")))        'ZANKIKAN
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")        'BIKOU
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")        'SCHOOL_SYU
            ' School type and school come from clsDefine, not from dtRow, so the ledger is filed
            ' under the school the program is set to.
            objSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")        'SCHOOL_ID
            objSQL.AppendLine(" ,0 ")        '削除フラグ
            objSQL.AppendLine(" ,0 ")        'クレジットフラグ
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID")) & "' ")        'REGISTER_ID
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("CERTIFICATE_STATUS")) & "' ")        'CERTIFICATE_STATUS
            objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REASON")) & "' ")        'REASON
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")     ' 作成日時
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")   ' 作成ユーザーID
            objSQL.AppendLine(" ,  datetime('now' , 'localtime') ")     ' 更新日時
            objSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")   ' 更新ユーザーID
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString(), KASAN_KBN, 0, dtRow("CERTIFICATE_STATUS").ToString())))
            objSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString(), KASAN_KBN, 1, dtRow("CERTIFICATE_STATUS").ToString())))
            ' START_DT goes through funcStMonthFirst before conversion, the same treatment
            ' START_YM gets in the T_SHINSEIINFO inserts.
            objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(dtRow("START_DT").ToString)))
            If dtRow("CERTIFICATE_STATUS") = "2" Then
                ' CERTIFICATION_ID_FLG is 0 when the status is "2" and 1 otherwise: status "2"
                ' yields 0, the certificate day and txtCBunSyoNoOk, while status "1" yields 1,
                ' NULL and txtCBunSyoNoNg.
                objSQL.AppendLine(" ," & 0)
                objSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
                objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                objSQL.AppendLine(" ," & 1)
                objSQL.AppendLine(" , NULL")
                objSQL.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            objSQL.AppendLine(" ) ")

            ' SQL文設定
            CreateSQL_InsertDaityouBase = objSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
