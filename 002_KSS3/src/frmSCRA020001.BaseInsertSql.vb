' Builds SQL text for the certification notice confirmation form: an INSERT that copies one
' certified person's row into T_JKSDAITYO_BASE, and a SELECT for the highest application serial
' number. The insert draws on four sources: the passed DataRow, the add-on category looked up in
' the form's dstData income ledger table, shared values in clsDefine, and the notice date and
' document-number controls on the form. The certificate status drives two branches, one in the
' column list and one in the value list, and these must stay in step so the column and value
' counts match. Neither function runs the SQL; each only returns the text.
Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

#Region "テーブル名"
#End Region


    'DataSetデータ定義

#Region " SQL文生成関数 "

    ''' <summary>
    ''' 資格台帳基本へのデータインサートSQL文生成
    ''' </summary>
    ''' <param name="dtRow">対象データ行</param>
    ''' <returns>SQL生成文字列（Insert文）</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertDaityouBase(ByVal dtRow As DataRow) As String
        Try
            '収入台帳データより、当該認定IDの加算区分を取得する
            Dim dr As DataRow() = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")
            ' Only the first matching income row is used; if the ID has no income row, indexing
            ' dr(0) throws and the exception propagates to the caller.
            Dim KasanKbn As String = dr(0).Item("KASAN_KBN").ToString

            Dim sb As New Text.StringBuilder
            sb.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            sb.AppendLine("(")
            sb.AppendLine(" CERTIFICATION_ID ")
            sb.AppendLine(" ,NAME ")
            sb.AppendLine(" ,NAME_KANA ")
            sb.AppendLine(" ,BIRTHDAY ")
            sb.AppendLine(" ,ADDRESS ")
            sb.AppendLine(" ,COURSE ")
            sb.AppendLine(" ,APPLY_DAY ")
            sb.AppendLine(" ,FEES ")
            sb.AppendLine(" ,REDUCE_AMOUNT ")
            sb.AppendLine(" ,PLAN_PAY_AMOUNT ")
            sb.AppendLine(" ,ZANKIKAN ")
            sb.AppendLine(" ,BIKOU ")
            sb.AppendLine(" ,SCHOOL_SYU ")
            sb.AppendLine(" ,SCHOOL_ID ")
            sb.AppendLine(" ,DELETE_FLG ")
            sb.AppendLine(" ,CREDIT_FLAG ")
            sb.AppendLine(" ,REGISTER_ID ")
            sb.AppendLine(" ,CERTIFICATE_STATUS ")
            sb.AppendLine(" ,REASON ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , PLAN_BASE_AMOUNT ")
            sb.AppendLine(" , PLAN_ADD_AMOUNT ")
            sb.AppendLine(" , START_DT ")
            sb.AppendLine(" , CERTIFICATION_ID_FLG ")
            sb.AppendLine(" ,CERTIFICATE_DAY ")
            ' Status "2" writes the document number into CBUNSYO_NO_OK and any other status writes
            ' it into CBUNSYO_NO_NG; the value branch further down must pick the same side.
            If dtRow.Item("CERTIFICATE_STATUS") = "2" Then
                sb.AppendLine(" ,CBUNSYO_NO_OK ")
            Else
                sb.AppendLine(" ,CBUNSYO_NO_NG ")
            End If
            sb.AppendLine(" ) ")

            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")           '認定ID
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("NAME")) & "' ")                       '氏名
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("NAME_KANA")) & "' ")                  '氏名フリガナ

            sb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow.Item("BIRTHDAY").ToString))     '生年月日
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("ADDRESS")) & "' ")                    '住所
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("COURSE")) & "' ")                     'コース

            sb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow.Item("APPLY_DAY").ToString))    '申請日
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("FEES")))    '標準授業料
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT")))    '減免額

            ' The planned amount goes through ConvAllowDBData together with the add-on category,
            ' mode 0 and the status before it is formatted for SQL; the add amount below uses mode
            ' 1 instead.
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData _
                         (clsCommon.ConvAllowDBData _
                         (dtRow.Item("PLAN_PAY_AMOUNT").ToString, KasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))    '計上予定金額
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow.Item("ZANKIKAN")))    '残期間
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("BIKOU")) & "' ")                      '備考
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                  '専門学校種別

            sb.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")                                    '学校ID
            sb.AppendLine(" ,0 ")                                                                     '削除フラグ　０：有効
            sb.AppendLine(" ,0 ")                                                                     '確定フラグ　初期化＝０
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("REGISTER_ID").ToString) & "' ")      '登録者
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS")) & "' ")

            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            ' SQLite's datetime('now','localtime') stamps the database's local clock rather than a
            ' client-side value, and the same expression is used for the update date.
            sb.AppendLine(" ,  datetime('now' , 'localtime') ") 'CREATE_DATE
            sb.AppendLine(" ,  '" + clsDefine._strUserID + "' ") 'CREATE_USER_ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ") 'UPDATE_DATE
            sb.AppendLine(" ,  '" + clsDefine._strUserID + "' ") 'UPDATE_USER_ID
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData _
                         (dtRow.Item("PLAN_BASE_AMOUNT").ToString, KasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))    '計上予定（初期）金額
            sb.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData _
                         (dtRow.Item("PLAN_ADD_AMOUNT").ToString, KasanKbn, 1, dtRow.Item("CERTIFICATE_STATUS").ToString)))    '計上予定（加算修正）金額

            ' START_DT is parsed with CDate, passed to funcStMonthFirst, then turned back into a
            ' string for date conversion, so an unparsable value throws here.
            sb.AppendLine(" ," + clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStMonthFirst(CDate(dtRow.Item("START_DT").ToString)))))    '開始日（月初）

            If dtRow.Item("CERTIFICATE_STATUS") = "2" Then
                ' CERTIFICATION_ID_FLG gets 0 for status "2" and 1 otherwise, with the matching OK
                ' or NG document-number text box.
                sb.AppendLine(" ," & 0)
                '認定通知書が作成された日付
                sb.AppendLine(" ," + clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
                sb.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                sb.AppendLine(" ," & 1)
                '認定通知書が作成された日付
                sb.AppendLine(" ," + clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
                sb.AppendLine(" ,'" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            sb.AppendLine(" ) ")

            '-------------------登録文作成

            Return sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns a query for the largest SERIAL_NUMBER recorded for one certification ID; ifnull
    ''' turns the NULL that max gives on no rows into 0.
    ''' </summary>
    Private Function CreateSQL_ShinseiInfoMaxGet(ByVal dCertificationID As String) As String
        Try
            ' A trace entry is written at the start, and the Finally block writes the closing
            ' entry even when building the string fails.
            clsLogCommon.WriteLog( _
                            clsDefine.enmLogType.LOG_TRACE _
                            , "[frmSCRA020001][資格認定通知確認画面]CreateSQL_CorrectMaxGet：開始" _
                            , Nothing _
                            )
            Dim sb As New Text.StringBuilder
            '最新のシーケンスナンバーを取得する

            sb.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sb.AppendLine("FROM   T_SHINSEIINFO  ")
            sb.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            Return sb.ToString
        Catch ex As Exception
            Throw ex
        Finally
            '★★★　DBログ：Trace：終了
            clsLogCommon.WriteLog( _
                            clsDefine.enmLogType.LOG_TRACE _
                            , "[frmSCRA020001][資格認定通知確認画面]CreateSQL_CorrectMaxGet：終了" _
                            , Nothing _
                            )
        End Try
    End Function
#End Region

End Class
