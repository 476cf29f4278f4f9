' Supports the income-status notice confirmation form: it sets each application row's display
' status, writes notice dates and document numbers back to the school database, and builds the SQL
' text for the list queries. setStatus and UpdatePrintData both walk the T_SHINSEIINFO table of
' the shared dataset g_dstData. Rows whose CURRENT_APPLY_KUBUN equals C_REPORT_KBN are judged by
' their own SETVALUE, while other rows look up their T_JKSDAITYO_SYUNYU row and use its KASAN_KBN.
' UpdatePrintData reads the notice date from dtpNoticeDay and the document numbers from
' txtCBunSyoNoOk and txtCBunSyoNoNg, so these must be filled first; setDisplayMode clears them in
' every mode except eDecide. Each CreateSQL_Search* builder joins T_JKSDAITYO_BASE, T_SHINSEIINFO
' and T_STATE_MANAGE, writes WHERE, and leaves the conditions to CreateSQL_SearchCommonCondition.
Option Explicit On

Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports

Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

#Region "定数宣言"
#End Region

#Region "変数定義"
    '学校DBデータセット

    '学校DBファイル(フルパス)
#End Region

#Region "コントロール"
#End Region

#Region "Private Function"
    ''' <summary>
    ''' 表示状態設定処理
    ''' </summary>
    Private Sub setStatus()
        ' Sets DGV_STATUS on each T_SHINSEIINFO row in g_dstData; rows that fall into a "do
        ' nothing" case keep whatever DGV_STATUS they already held, so the result depends on
        ' values set before this call.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setStatus：開始", Nothing)

            ' objRows is declared As Object, so Item and the comparisons below are late-bound and
            ' use VB's loose value comparison rather than typed column access.
            Dim objRows As Object
            For Each objRows In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' Report-kind rows are decided by their own SETVALUE; all other rows are decided
                ' by KASAN_KBN from the matching income row.
                If objRows.Item("CURRENT_APPLY_KUBUN") = C_REPORT_KBN Then
                    ' Both "99" and Case Else set status 4, so only SETVALUE "2" leaves the status
                    ' unchanged; for example "2" keeps the old value while "1" becomes 4.
                    Select Case objRows.item("SETVALUE")
                        Case "2"
                            '何もしない
                        Case "99"
                            objRows.Item("DGV_STATUS") = 4
                        Case Else
                            objRows.Item("DGV_STATUS") = 4
                    End Select
                Else
                    ' The filter quotes CERTIFICATION_ID but not SERIAL_NUMBER, which is compared
                    ' as a number; tmpRow(0) is read without a count check, so at least one match
                    ' is expected, and with several matches only the first one counts.
                    Dim tmpRow() As DataRow = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & objRows.Item("CERTIFICATION_ID").ToString & "' AND SERIAL_NUMBER = " & objRows.Item("SERIAL_NUMBER").ToString)
                    ' KASAN_KBN "1" or any unlisted code gives 4, "99" gives 2, and "2" to "5"
                    ' keep the current status; for example "99" becomes 2 while "3" stays
                    ' unchanged. The same "2" to "5" and "99" group picks the approval document
                    ' number in CreateSQL_UpdateNoticeDayForShinseiInfo.
                    Select Case tmpRow(0).Item("KASAN_KBN")
                        Case "1"
                            objRows.Item("DGV_STATUS") = 4
                        Case "2", "3", "4", "5"
                            '何もしない
                        Case "99"
                            objRows.Item("DGV_STATUS") = 2
                        Case Else
                            objRows.Item("DGV_STATUS") = 4
                    End Select
                End If
            Next

        Catch ex As Exception
            ' The exception goes back to the caller unchanged, and the end-of-method log line in
            ' Finally is still written.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setStatus：終了", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' 通知日更新処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdatePrintData() As Boolean
        ' Starts False and is set True only after Commit; any failure rethrows instead of
        ' returning, so the caller sees True or an exception.
        Dim blnResult As Boolean = False
        Using objDBAccess As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]UpdatePrintData：開始", Nothing)

                ' All statements run on one connection inside one transaction, so a failure on any
                ' row leaves none of this run's updates in the database.
                objDBAccess.Open(g_strSchoolFile)
                objDBAccess.BeginTransaction()
                Dim objRow As DataRow
                For Each objRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' Report-kind rows get two UPDATEs, the notice day keyed by
                    ' SCHOOL_SERIAL_NUMBER and the document number keyed by the certification ID,
                    ' both using SETVALUE. Other rows get a single T_SHINSEIINFO update keyed by
                    ' SERIAL_NUMBER, whose document number depends on KASAN_KBN.
                    If objRow("CURRENT_APPLY_KUBUN") = C_REPORT_KBN Then
                        '収入状況通知の場合

                        '通知日を更新する
                        objDBAccess.Execute(CreateSQL_UpdateNoticeDay(CStr(objRow("CERTIFICATION_ID")), CInt(objRow("SCHOOL_SERIAL_NUMBER")), CStr(objRow("SETVALUE"))))
                        '文書番号を更新する
                        objDBAccess.Execute(CreateSQL_UpdateBunsyoBangou(CStr(objRow("CERTIFICATION_ID")), CStr(objRow("SETVALUE"))))
                    Else
                        '収入状況確認データを取得(変数は使い回し)
                        Dim tmpRow() As DataRow = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & objRow("CERTIFICATION_ID").ToString & "' AND SERIAL_NUMBER = " & objRow("SERIAL_NUMBER").ToString)
                        '収入状況通知でない場合
                        objDBAccess.Execute(CreateSQL_UpdateNoticeDayForShinseiInfo(CStr(objRow("CERTIFICATION_ID")), CInt(objRow("SERIAL_NUMBER")), CStr(tmpRow(0).Item("KASAN_KBN"))))
                    End If
                Next

                ' Commit is reached only after every row's statements have executed; an exception
                ' from any Execute, lookup or conversion jumps to the Catch first.
                objDBAccess.Commit()

                blnResult = True

            Catch ex As Exception
                ' Undoes every statement already executed in this run before the exception is
                ' passed on.
                objDBAccess.Rollback()
                Throw ex

            Finally

                ' Runs on both success and failure, after Commit or Rollback, so the connection is
                ' closed before the Using block disposes the object.
                objDBAccess.Close()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]UpdatePrintData：終了", Nothing)

            End Try
        End Using

        ' Reached only when no exception occurred, so the value here is always True.
        Return blnResult
    End Function

    ''' <summary>
    ''' 画面表示設定処理
    ''' </summary>
    ''' <param name="iDispMode"></param>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(ByVal iDispMode As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setDisplayMode：開始", Nothing)

            ' eDefault hides both buttons, eCsvIn shows only btnDecide, and eDecide and eDisp show
            ' only btnPrint; any other value matches no case and changes nothing.
            Select Case iDispMode
                Case enDispMode.eDefault
                    Me.btnDecide.Hide()
                    Me.btnPrint.Hide()
                    '文書番号をクリア(承認)
                    Me.txtCBunSyoNoOk.Clear()
                    '文書番号をクリア(不承認)
                    Me.txtCBunSyoNoNg.Clear()
                    ' CreateSQL_UpdateNoticeDayForShinseiInfo runs CDate on this text, so a new
                    ' notice date must be entered before an update after this reset, because CDate
                    ' on an empty string throws.
                    Me.dtpNoticeDay.Text = ""
                Case enDispMode.eCsvIn
                    Me.btnDecide.Show()
                    Me.btnPrint.Hide()
                    '文書番号をクリア(承認)
                    Me.txtCBunSyoNoOk.Clear()
                    '文書番号をクリア(不承認)
                    Me.txtCBunSyoNoNg.Clear()
                    Me.dtpNoticeDay.Text = ""
                ' Unlike the other modes, eDecide keeps the document numbers and the notice date
                ' on screen as they were entered.
                Case enDispMode.eDecide
                    Me.btnDecide.Hide()
                    Me.btnPrint.Show()
                    '文書番号は更新しない
                Case enDispMode.eDisp
                    Me.btnDecide.Hide()
                    Me.btnPrint.Show()
                    '文書番号をクリア(承認)
                    Me.txtCBunSyoNoOk.Clear()
                    '文書番号をクリア(不承認)
                    Me.txtCBunSyoNoNg.Clear()
                    Me.dtpNoticeDay.Text = ""
            End Select
        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA060001][収入状況通知確認画面]setDisplayMode：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 指定された年度以降に収入状況データが存在するかをチェックする
    ''' </summary>
    ''' <param name="pStrCertificationId">"証明書ID"</param>
    ''' <param name="pStrTargetYear">"対象年度"</param>
    ''' <returns>1:存在する / 0:存在しない</returns>
    ''' <remarks></remarks>
    Private Function CheckFutureJksSyunyuExistFlg(ByVal pStrCertificationId As String, ByVal pStrTargetYear As String, ByVal pStrKikanKbn As String) As Integer
        Dim iReturnCode As Integer = 0
        Try
            iReturnCode = 0


            Return iReturnCode
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 単位制フラグの場合に名称を取得する
    ''' </summary>
    ''' <param name="pStrCodeValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCreditFlagName(ByVal pStrCodeValue As String) As String
        Dim strResult As String = String.Empty
        Try
            ' Code "0" maps to an empty name without a lookup; any other code is converted through
            ' ConvCodeMaster with category C_CATEGORY_CREDIT_FLAG, so "0" gives "" while "1" gives
            ' whatever the code master holds for it.
            If pStrCodeValue = "0" Then
                strResult = String.Empty
            Else
                strResult = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, pStrCodeValue)
            End If
            Return strResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "SQL生成Function"
    ''' <summary>
    ''' T_SHINSEIINFO更新用SQL生成処理
    ''' </summary>
    ''' <param name="pStrCertId">[IN]証書ID</param>
    ''' <param name="pIntSerialNo">[IN]連番</param>
    ''' <param name="pStrKasanKbn">[IN]加算区分</param>
    ''' <returns>生成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDayForShinseiInfo(ByVal pStrCertId As String, ByVal pIntSerialNo As Integer, ByVal pStrKasanKbn As String) As String
        ' Builds one UPDATE that writes the notice date into SETVALUE9 and a document number into
        ' SETVALUE10 for a single application row identified by certification ID and serial
        ' number.
        Try
            Dim objSQL As New Text.StringBuilder
            objSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            objSQL.AppendLine("SET ")
            ' The picker text is parsed by CDate, reformatted as "yyyy/MM/dd" and then turned into
            ' the database date form by funcCnvDateToDBDate; text that CDate cannot parse throws
            ' here and rolls back UpdatePrintData.
            objSQL.AppendLine("  SETVALUE9 = " & clsCommon.funcCnvDateToDBDate(Format(CDate(Me.dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' KASAN_KBN "2" to "5" or "99" takes the approval number from txtCBunSyoNoOk; every
            ' other value, such as "1", takes the non-approval number from txtCBunSyoNoNg. For
            ' example "4" writes the OK box and "1" writes the NG box.
            If pStrKasanKbn = "2" OrElse
                pStrKasanKbn = "3" OrElse
                pStrKasanKbn = "4" OrElse
                pStrKasanKbn = "5" OrElse
                pStrKasanKbn = "99" Then
                'OK
                objSQL.AppendLine(" ,SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoOk.Text) & "' ")
            Else
                'NG
                objSQL.AppendLine(" ,SETVALUE10 = '" & clsDBCommon.RpKg(Me.txtCBunSyoNoNg.Text) & "' ")
            End If
            ' The builder always ends with this WHERE clause, so each call targets only rows with
            ' this certification ID and serial number.
            objSQL.AppendLine("WHERE CERTIFICATION_ID = '" & pStrCertId & "'")
            objSQL.AppendLine(" AND SERIAL_NUMBER = '" & pIntSerialNo & "'")
            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 収入状況データの存在チェック用SQL生成処理
    ''' </summary>
    ''' <param name="pStrCertificationId">[IN]証明書ID</param>
    ''' <param name="pStrTargetYear">[IN]対象年度</param>
    ''' <param name="pStrKikanKbn">[IN]期間区分</param>
    ''' <returns>生成したSQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchFutureJksSyunyu(ByVal pStrCertificationId As String, ByVal pStrTargetYear As String, ByVal pStrKikanKbn As String) As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' Selects income rows for one certification that come after a given year and period:
            ' any row with a later TARGET_YEAR, or a row in the same year with a greater
            ' KIKAN_KBN. For example, with period "2", a same-year row with "3" matches while one
            ' with "1" does not.
            objSQL.AppendLine("select ")
            objSQL.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_SYUNYU ")
            objSQL.AppendLine("WHERE ")
            objSQL.AppendLine("  T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & pStrCertificationId & "' ")
            objSQL.AppendLine("  AND ( ")
            ' Both columns are compared with quoted string literals, so the ordering follows how
            ' the database compares these values as text.
            objSQL.AppendLine("       T_JKSDAITYO_SYUNYU.TARGET_YEAR > '" & pStrTargetYear & "' ")
            objSQL.AppendLine("       OR ( ")
            objSQL.AppendLine("           T_JKSDAITYO_SYUNYU.TARGET_YEAR = '" & pStrTargetYear & "' ")
            objSQL.AppendLine("           AND T_JKSDAITYO_SYUNYU.KIKAN_KBN > '" & pStrKikanKbn & "' ")
            objSQL.AppendLine("          ) ")
            objSQL.AppendLine("      ) ")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 一覧表示SQLを生成する(基本台帳)
    ''' </summary>
    ''' <param name="pIntDispMode">表示パターン引数</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksBase(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder
            objSQL = New Text.StringBuilder

            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' ROWID of the base record is aliased as ROW_ID in every list builder here, so rows
            ' from the different lists can be matched back to the same base record.
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")

            ' The inner joins keep only base records that have an application row whose
            ' SCHOOL_SERIAL_NUMBER exists in T_STATE_MANAGE; a certification with several
            ' applications appears once per application.
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            objSQL.AppendLine("WHERE ")

            ' The builder already ends with WHERE, so the conditions appended by
            ' CreateSQL_SearchCommonCondition complete that clause before ORDER BY is added.
            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 収入状況一覧表示SQLを生成する
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksSyunyu(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' Because the income rows are joined by certification ID and serial number together,
            ' each application matches only its own income row, and applications without one are
            ' excluded.
            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_JKSDAITYO_SYUNYU ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            objSQL.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 受給状況一覧SQL生成処理
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksState(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' Only T_JKSDAITYO_STATE columns and ROW_ID are selected, so a base record with no
            ' state rows still yields one row with all state columns null.
            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_STATE.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            ' The LEFT JOIN keeps base records without state rows; ordering by certification ID
            ' and then TARGET_YEAR groups each certification's years together.
            objSQL.AppendLine("LEFT JOIN ")
            objSQL.AppendLine("  T_JKSDAITYO_STATE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 加算状況一覧SQL生成処理
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksKasan(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' As with the state list, a base record with no rows in the joined table still yields
            ' one row with null columns and only ROW_ID set.
            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_KASAN.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            ' The LEFT JOIN on certification ID alone returns every addition row of the
            ' certification for each matching application row.
            objSQL.AppendLine("LEFT JOIN  ")
            objSQL.AppendLine("  T_JKSDAITYO_KASAN ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 支給停止状況一覧SQL生成処理
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksTeishi(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' Unlike the state and addition lists, this one uses an INNER JOIN, so only
            ' certifications with at least one stop row appear.
            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            objSQL.AppendLine("INNER JOIN  ")
            objSQL.AppendLine("  T_JKSDAITYO_TEISHI ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            ' Rows are sorted by certification ID and then TARGET_YEAR, so each certification's
            ' stop rows come out in year order.
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_TEISHI.TARGET_YEAR")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 詳細一覧表示SQLを生成する
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksDetail(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' The LEFT JOIN keeps base records with no detail rows, which yield detail columns of
            ' null next to ROW_ID, sorted by certification ID and then year.
            objSQL.AppendLine("SELECT ")
            objSQL.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")

            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            objSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            ' Sorting on the joined TARGET_YEAR puts each certification's detail rows in year
            ' order, and the null rows from unmatched base records sort with their certification.
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 一覧表示SQLを生成する(グループ情報)
    ''' </summary>
    ''' <param name="pIntDispMode">表示パターン引数</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchGroupInfo(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' The INNER JOIN drops certifications with no group rows, and the result is sorted by
            ' certification ID only, with no secondary key.
            objSQL.AppendLine("select ")
            objSQL.AppendLine("  T_GROUP_INFO.* ")
            objSQL.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            ' T_GROUP_INFO is matched by certification ID alone, so a certification with several
            ' group rows produces one result row for each.
            objSQL.AppendLine("INNER JOIN T_GROUP_INFO ")

            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 単位一覧SQL生成処理
    ''' </summary>
    ''' <param name="pIntDispMode">[IN]表示パターン引数</param>
    ''' <param name="pStrCertificationIdList">[IN]デフォルト証明書ID</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchJksUnits(ByVal pIntDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String
        Try
            Dim objSQL As New Text.StringBuilder

            ' The INNER JOIN returns units only for certifications that have unit rows, sorted by
            ' certification ID with no secondary key.
            objSQL.AppendLine("select ")
            objSQL.AppendLine("  T_JKSDAITYO_UNITS.* ")
            objSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            objSQL.AppendLine("FROM ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_SHINSEIINFO ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            objSQL.AppendLine("INNER JOIN ")
            objSQL.AppendLine("  T_STATE_MANAGE ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

            ' Units are joined by certification ID alone, so every unit row of the certification
            ' appears once for each matching application row.
            objSQL.AppendLine("INNER JOIN T_JKSDAITYO_UNITS ")
            objSQL.AppendLine("ON ")
            objSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            objSQL.AppendLine("WHERE ")


            CreateSQL_SearchCommonCondition(objSQL, pIntDispMode, pStrCertificationIdList)

            objSQL.AppendLine("ORDER BY ")
            objSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return objSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
