' Checks whether one certification ID's loaded records qualify for aggregation, checks whether
' another application in progress blocks updating, and builds the SELECT text used to read the
' recipient ledger tables for each display mode. DataCheck does no database access. It reads rows
' already held in g_dstData for tables T_SHINSEIINFO, T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU, so
' those tables must be filled before it is called. Each CreateSQL_ builder starts from
' T_JKSDAITYO_BASE and adds joins chosen by display mode. It then appends a bare WHERE, lets
' CreateSQL_SearchCommonCondition write the condition into the same StringBuilder, and orders by
' certification ID. ChkKoufuShinsei is the only method here that opens a connection.
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' データチェック
    ''' </summary>
    ''' <param name="pStrCertificationId">認定ID</param>
    ''' <returns>チェック結果 1.正常,2.集計対象外,4.更新不可対象外</returns>
    ''' <remarks></remarks>
    Private Function DataCheck(ByVal pStrCertificationId As String) As Integer
        ' Result codes are checked in a fixed order. Code 4 is decided first and overrides every
        ' eligibility rule. After that, the first failing rule returns 2, and 1 is returned only
        ' when every rule passes. Moving the status check lower would let rows that cannot be
        ' updated come back as 2 instead of 4.
        Try

            '画面表示中の認定IDに該当する申請情報を一件取得
            Dim rowShinseiInfo As DataRow = Nothing
            ' This is a linear scan that matches column 0 as a string against the ID, and the
            ' first match wins. The method expects a matching row in each of the three tables; if
            ' none matches, the variable stays Nothing before it is used.
            For Each aryDr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                If aryDr(0).ToString().Equals(pStrCertificationId) Then
                    rowShinseiInfo = aryDr
                    Exit For
                End If
            Next

            '●申請情報の申請存在区分が1は更新不可対象
            If rowShinseiInfo("SHINSEI_EXISTS_STATUS").ToString.Equals("1") Then
                ' SHINSEI_EXISTS_STATUS comes from CreateSQL_SearchShinseiInfo, which sets it to
                ' '1' whenever an application with status '1' exists for the certification.
                Return 4
            End If

            '●申請情報に開始年月の存在チェック
            If Not clsCommon.CheckSetValue(rowShinseiInfo("START_YM").ToString()) Then
                ' Rejecting a blank START_YM here guarantees that the DateTime.Parse calls below
                ' always receive a set value.
                Return 2
            End If

            Dim datStartYM As DateTime = DateTime.Parse(rowShinseiInfo("START_YM").ToString())

            '●開始年月が、受給者の初回請求年月より前もしくは受給終了日より後の場合は集計対象外
            Dim rowJksDaityoBase As DataRow = Nothing
            ' The same first-match scan as above, run on the base ledger table. APPLY_DAY,
            ' CERTIFICATE_STATUS, DATE2, ZANKIKAN and CERTIFICATION_ID_FLG below are all read from
            ' this row.
            For Each aryDr As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                If aryDr(0).ToString().Equals(pStrCertificationId) Then
                    rowJksDaityoBase = aryDr
                    Exit For
                End If
            Next

            ' APPLY_DAY is the lower bound of the receiving period in the range check below.
            Dim datApplyDay As DateTime = DateTime.Parse(rowJksDaityoBase("APPLY_DAY"))

            ' The end bound depends on CERTIFICATE_STATUS. Statuses 11, 98, 22 and 24 take the end
            ' date from funcGetJukyuLastDate over g_dstCopy. Every other status computes it from
            ' DATE2, the apply day and ZANKIKAN.
            Dim datEndDate As DateTime

            '●状態による受給終了日の取得
            If rowJksDaityoBase("CERTIFICATE_STATUS") = "11" _
                OrElse rowJksDaityoBase("CERTIFICATE_STATUS") = "98" _
                OrElse rowJksDaityoBase("CERTIFICATE_STATUS") = "22" _
                OrElse rowJksDaityoBase("CERTIFICATE_STATUS") = "24" Then
                datEndDate = clsCalcCommon.funcGetJukyuLastDate(g_dstCopy, pStrCertificationId)
            Else
                datEndDate = clsCalcCommon.funcGetJukyuEndDate(rowJksDaityoBase("DATE2").ToString(), datApplyDay, rowJksDaityoBase("ZANKIKAN"))
            End If

            ' The lower bound compares fixed-width yyyyMM strings, so only year and month count: a
            ' start on the 1st of the same month as a mid-month apply day gives equal strings and
            ' passes. The upper bound compares full DateTime values against datEndDate.
            If (DateTime.Parse(datStartYM).ToString("yyyyMM") < datApplyDay.ToString("yyyyMM")) _
                OrElse (DateTime.Parse(datStartYM) > datEndDate) Then
                Return 2
            End If

            '・開始年月が、最新処理年度内
            datApplyDay = clsCommon.funcStartDay(clsDefine._intShoriNendo)
            datEndDate = clsCommon.funcEndDay(clsDefine._intShoriNendo)
            ' Both ends are inclusive: a start equal to the year's first or last day passes.
            If DateTime.Parse(datStartYM) < datApplyDay _
                OrElse DateTime.Parse(datStartYM) > datEndDate Then

                Return 2
            End If

            '●受給者集計一覧の確認必須項目の入力チェック

            Dim rowJksDaityoSyunyu As DataRow = Nothing
            ' A matching income row is also required, because its fields are read below without a
            ' null check on the row.
            For Each aryDr As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                If aryDr(0).ToString().Equals(pStrCertificationId) Then
                    rowJksDaityoSyunyu = aryDr
                    Exit For
                End If
            Next

            ' bolSkip is set only when CERTIFICATION_ID_FLG is 1 and SHINSEI_SHINAI_FLG is set. It
            ' bypasses every guardian and KASAN_KBN check below, but not the final
            ' CheckStartYmSeries call. When the flag is not 1, a set SHINSEI_SHINAI_FLG returns 2
            ' instead.
            Dim bolSkip As Boolean = False

            If rowJksDaityoBase("CERTIFICATION_ID_FLG") = 1 Then
                '●新規申請対象外フラグが設定済の場合、以降のチェック不要
                If clsCommon.CheckSetValue(rowJksDaityoSyunyu("SHINSEI_SHINAI_FLG")) = True Then
                    bolSkip = True
                End If
            Else
                '新規申請対象外フラグが設定済の場合は集計対象外
                If clsCommon.CheckSetValue(rowJksDaityoSyunyu("SHINSEI_SHINAI_FLG")) = True Then
                    Return 2
                End If
            End If

            '●保護者1職員確認がNULL
            If bolSkip = True Then
            ElseIf clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_1_KAKUNIN")) = False Then
                ' A KAKUNIN value must be present. Only the value "1" triggers the income checks
                ' that follow; any other set value passes with no income data.
                Return 2
            End If

            '●保護者1職員確認＝1(要)
            If bolSkip = True Then
            ElseIf rowJksDaityoSyunyu("GUARDIAN_1_KAKUNIN").ToString() = "1" Then

                '●保護者1課税所得(所得税)がNULL
                If clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_1_INCOME")) = False Then
                    ' The income-tax figure is required only when KAKUNIN is "1".
                    Return 2
                End If

                '●保護者1課税所得(所得税)の範囲チェック
                If clsCommon.CheckNumRange(rowJksDaityoSyunyu("GUARDIAN_1_INCOME"), 1, 99) = True Then
                    ' A True result from CheckNumRange with bounds 1 and 99 is treated as failure
                    ' and returns 2.
                    Return 2
                End If
            End If

            '●保護者1職員確認＝1(要)
            If bolSkip = True Then
            ElseIf rowJksDaityoSyunyu("GUARDIAN_1_KAKUNIN").ToString() = "1" Then

                '申請日時点で道府県民税対象年度の場合
                If clsCommon.IsDofukenminzeiUse(rowShinseiInfo("START_YM").ToString()) Then
                    ' INCOME_2 is required only when IsDofukenminzeiUse is true for START_YM. The
                    ' range check below still runs on INCOME_2 either way.
                    If clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_1_INCOME_2")) = False Then
                        Return 2
                    End If
                End If

                '●保護者1課税所得(道府県民税)の範囲チェック
                If clsCommon.CheckNumRange(rowJksDaityoSyunyu("GUARDIAN_1_INCOME_2"), 1, 99) = True Then
                    ' This range rule is the same one applied to the income-tax figure, now
                    ' applied to the second income field.
                    Return 2
                End If

            End If

            '●保護者2職員確認がNULL
            If bolSkip = True Then
            ElseIf clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_2_KAKUNIN")) = False Then
                ' Guardian 2 goes through the same four checks as guardian 1, in the same order,
                ' keyed by GUARDIAN_2_KAKUNIN.
                Return 2
            End If

            '●保護者2職員確認＝1(要)
            If bolSkip = True Then
            ElseIf rowJksDaityoSyunyu("GUARDIAN_2_KAKUNIN").ToString() = "1" Then

                '●保護者2課税所得(所得税)がNULL
                If clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_2_INCOME")) = False Then
                    ' Guardian 2's income-tax figure must be set when its KAKUNIN is "1".
                    Return 2
                End If

                '●保護者2課税所得(所得税)の範囲チェック
                If clsCommon.CheckNumRange(rowJksDaityoSyunyu("GUARDIAN_2_INCOME"), 1, 99) = True Then
                    ' As for guardian 1, a True from CheckNumRange(…, 1, 99) returns 2.
                    Return 2
                End If

            End If

            '●保護者2職員確認＝1(要)
            If bolSkip = True Then
            ElseIf rowJksDaityoSyunyu("GUARDIAN_2_KAKUNIN").ToString() = "1" Then

                '申請日時点で道府県民税対象年度の場合
                If clsCommon.IsDofukenminzeiUse(rowShinseiInfo("START_YM").ToString()) Then
                    '●保護者2課税所得(道府県民税)がNULL
                    If clsCommon.CheckSetValue(rowJksDaityoSyunyu("GUARDIAN_2_INCOME_2")) = False Then
                        ' Guardian 2's INCOME_2 presence depends on IsDofukenminzeiUse for the
                        ' same START_YM.
                        Return 2
                    End If
                End If

                '●保護者2課税所得(道府県民税)の範囲チェック
                If clsCommon.CheckNumRange(rowJksDaityoSyunyu("GUARDIAN_2_INCOME_2"), 1, 99) = True Then
                    ' This range check runs whether or not INCOME_2 was required above.
                    Return 2
                End If

            End If

            '●加算区分がNULL
            If bolSkip = True Then
            ElseIf rowJksDaityoSyunyu("KASAN_KBN").ToString() = "" Then
                ' An empty KASAN_KBN rejects only when CERTIFICATION_ID_FLG is 0. A row with any
                ' other flag value that reaches here passes with KASAN_KBN empty.
                If rowJksDaityoBase("CERTIFICATION_ID_FLG") = 0 Then
                    Return 2
                End If
            End If

            ' ●申請状況
            If CheckStartYmSeries(rowShinseiInfo("CERTIFICATION_ID").ToString(), datStartYM) = False Then
                ' CheckStartYmSeries runs for every row that got this far, including those with
                ' bolSkip set, and returns 2 when it reports False.
                Return 2
            End If

            ' Reached only after every date, guardian, KASAN_KBN and series check has passed.
            Return 1

        Catch ex As Exception

            '例外が発生した時
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 他申請状態により光ファイル情報が更新不可かをチェックする
    ''' </summary>
    ''' <param name="p_strMsg">他申請中のメッセージ</param>
    ''' <returns>True:更新処理可能　False:他申請中により更新処理不可</returns>
    ''' <remarks></remarks>
    Private Function ChkKoufuShinsei(ByRef p_strMsg As String) As Boolean

        ' This starts as False and is returned unchanged only on the path that builds the
        ' in-progress message.
        Dim bolRet As Boolean = False

        ' The connection opens on g_strSchoolFile and lives only inside this Using block.
        Using dbAccess As New clsDBCommon

            Try
                '他申請中チェックを行う
                dbAccess.Open(g_strSchoolFile)

                Dim dtTable As New DataTable
                ' Each row returned by this query is another application that blocks updating.
                ' Only the row count and the rows passed to the message builder are used.
                dbAccess.Fill(CreateSQL_SelectStateManage_InKoufuShinsei(), dtTable)

                '別の申請で光ファイルデータ出力中ではないことを確認
                If dtTable.Rows.Count = 0 Then
                    ' With no blocking rows the method returns True and leaves p_strMsg untouched.
                    ' The caller should read the message only after a False result.
                    bolRet = True
                    Return bolRet
                End If

                '他光ファイル出力中メッセージの作成
                p_strMsg = clsMsgCommon.getOtherApplyMessage(dtTable, False)

                '更新できないので、正常終了でFalse
                bolRet = False
            Catch ex As Exception
                Throw ex
            Finally
                ' Close runs on both the early return and the exception path, before the Using
                ' block disposes the object.
                dbAccess.Close()
            End Try
        End Using

        ' Reached only when rows were found; by then p_strMsg holds the text from
        ' getOtherApplyMessage.
        Return bolRet
    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳基本情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksBase(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        ' Each builder creates its own StringBuilder and returns plain text. The same instance is
        ' passed to CreateSQL_SearchCommonCondition so the WHERE clause is appended in place.
        Dim sb As New StringBuilder

        Try

            sb.AppendLine("SELECT ")
            ' 基本情報の検索
            sb.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' ROW_ID exposes the base table's row id under one alias. Every builder in this class
            ' selects it the same way.
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                ' INS and MOD_SUP add no join, so only the common condition filters the base
                ' table.
                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    ' UPD and MOD join the committed application and state tables with INNER JOIN.
                    ' Base rows without an application are dropped, and a certification with
                    ' several applications yields several rows.
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                ' NEW joins the W_ tables in place of the T_ application and state tables, using
                ' the same key columns.
                Case C_DispMode.NEW

                    '申請管理テーブルと施設管理テーブルに接続する
                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_SHINSEIINFO ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")

                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_STATE_MANAGE ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")


            End Select

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            ' Only a bare WHERE precedes this point, so CreateSQL_SearchCommonCondition must
            ' append a complete condition before ORDER BY.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            'SELECT SQL分返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳-収入状況等情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksSyunyu(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        Dim sb As New StringBuilder

        Try

            ' The column list depends on mode. INS and MOD_SUP return only the certification ID
            ' and ROW_ID, without income columns. UPD and MOD return every T_JKSDAITYO_SYUNYU
            ' column.
            sb.AppendLine("SELECT ")
            Select Case iDispMode

                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    sb.AppendLine("   T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

                Case C_DispMode.UPD, C_DispMode.MOD

                    '収入状況等情報の検索
                    sb.AppendLine("   T_JKSDAITYO_SYUNYU.* ")
                    sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")

            End Select

            ' Only INS, MOD_SUP, UPD and MOD are branched on here; no branch adds columns or joins
            ' for NEW.
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    ' The income table is matched on both certification ID and the application's
                    ' SERIAL_NUMBER. Each result row therefore carries the income data tied to
                    ' that one application.
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_JKSDAITYO_SYUNYU ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
                    sb.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER ")

            End Select

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            ' ORDER BY certification ID only; there is no year key here, unlike the state, kasan,
            ' teishi and detail builders.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            'SELECT SQL分返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳-状態情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksState(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        ' This builder's structure matches the base builder except for the extra state join and
        ' the two-key ordering.
        Dim sb As New StringBuilder

        Try

            sb.AppendLine("SELECT ")
            ' 状態情報の検索
            sb.AppendLine("  T_JKSDAITYO_STATE.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                ' As in the base builder, INS and MOD_SUP leave the base table unjoined.
                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    ' UPD and MOD inner-join the committed application and state-management
                    ' tables.
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                ' NEW uses the W_ work tables for the same two joins.
                Case C_DispMode.NEW

                    '申請管理テーブルと施設管理テーブルに接続する
                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_SHINSEIINFO ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")

                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_STATE_MANAGE ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")

            End Select

            ' LEFT JOIN keeps certifications that have no state rows; their T_JKSDAITYO_STATE
            ' columns come back null.
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("  T_JKSDAITYO_STATE ")
            sb.AppendLine("ON ")
            sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            sb.AppendLine("ORDER BY ")
            ' Rows are ordered by certification, then TARGET_YEAR, so each certification's yearly
            ' state rows are contiguous.
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            'SELECT SQL分返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳-加算状況情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksKasan(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        ' This builder follows the state builder's shape, with T_JKSDAITYO_KASAN as the joined
        ' detail table.
        Dim sb As New StringBuilder

        Try

            sb.AppendLine("SELECT ")
            ' 加算状況情報の検索
            sb.AppendLine("  T_JKSDAITYO_KASAN.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    ' UPD and MOD use the committed application tables; NEW uses the W_ ones
                    ' below.
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                Case C_DispMode.NEW

                    '申請管理テーブルと施設管理テーブルに接続する
                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_SHINSEIINFO ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")

                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_STATE_MANAGE ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")

            End Select

            ' LEFT JOIN keeps a certification with no kasan rows as a single row with null kasan
            ' columns.
            sb.AppendLine("LEFT JOIN  ")
            sb.AppendLine("  T_JKSDAITYO_KASAN ")
            sb.AppendLine("ON ")
            sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            sb.AppendLine("ORDER BY ")
            ' Rows are ordered by certification, then TARGET_YEAR, as in the state builder.
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            'SELECT SQL分返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳-停止状況情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksTeishi(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        ' This builder has the same layout as the other detail builders; it differs only in the
        ' final join type.
        Dim sb As New StringBuilder

        Try

            sb.AppendLine("SELECT ")
            ' 停止状況情報の検索
            sb.AppendLine("  T_JKSDAITYO_TEISHI.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    ' UPD and MOD inner-join the committed application and state-management
                    ' tables.
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                Case C_DispMode.NEW

                    '申請管理テーブルと施設管理テーブルに接続する
                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_SHINSEIINFO ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")

                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_STATE_MANAGE ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")

            End Select

            ' Unlike the state, kasan and detail builders, this is an INNER JOIN. Certifications
            ' with no T_JKSDAITYO_TEISHI row are left out of the result entirely.
            sb.AppendLine("INNER JOIN  ")
            sb.AppendLine("  T_JKSDAITYO_TEISHI ")
            sb.AppendLine("ON ")
            sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            sb.AppendLine("ORDER BY ")
            ' Rows are ordered by certification, then TARGET_YEAR.
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_TEISHI.TARGET_YEAR")

            'SELECT SQL文返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 受給者台帳-請求額内訳明細書情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchJksDetail(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        ' This builder repeats the mode-dependent joins of the other detail builders before adding
        ' the detail table.
        Dim sb As New StringBuilder

        Try

            sb.AppendLine("SELECT ")
            ' 請求額内訳明細書情報の検索
            sb.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_BASE ")

            ' 表示モードにより結合する表を変更()
            Select Case iDispMode

                Case C_DispMode.INS, C_DispMode.MOD_SUP

                    '条件なし

                Case C_DispMode.UPD, C_DispMode.MOD

                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                Case C_DispMode.NEW

                    '申請管理テーブルと施設管理テーブルに接続する
                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_SHINSEIINFO ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")

                    sb.AppendLine("      INNER JOIN ")
                    sb.AppendLine("      W_STATE_MANAGE ")
                    sb.AppendLine("          ON ")
                    sb.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")

            End Select

            ' LEFT JOIN keeps certifications that have no breakdown rows, with null detail
            ' columns.
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            sb.AppendLine("ON ")
            sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")
            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            sb.AppendLine("ORDER BY ")
            ' Rows are ordered by certification, then the detail's TARGET_YEAR.
            sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            'SELECT SQL分返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT SQL文作成<br></br>
    ''' 申請情報取得用SELECT SQL分作成
    ''' </summary>
    ''' <param name="iDispMode">検索条件</param>
    ''' <param name="pStrCertificationIdList">認定ID配列</param>
    ''' <returns>SELECT分格納StringBuilderオブジェクト</returns>
    ''' <remarks>SQL文を作成する</remarks>
    Private Function CreateSQL_SearchShinseiInfo(ByVal iDispMode As Integer, Optional ByVal pStrCertificationIdList As String = "") As String

        Dim sb As New StringBuilder


        Try

            ' Unlike the other builders, NEW shares the INS and MOD_SUP branch here and joins no
            ' W_ tables.
            Select Case iDispMode
                ' This branch returns one row per certification with constants for DGV_STATUS and
                ' JUKYU_SERIAL_NUMBER. SHINSEI_EXISTS_STATUS is '1' when any application with
                ' STATUS '1' exists, else '0' via ifnull. DISTINCT collapses the duplicates that
                ' several such applications would otherwise produce.
                Case C_DispMode.INS, C_DispMode.NEW, C_DispMode.MOD_SUP
                    ' 申請情報の検索
                    sb.AppendLine("SELECT DISTINCT ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    sb.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                    sb.AppendLine(" ,'1' AS DGV_STATUS ")
                    sb.AppendLine(" , 0 AS JUKYU_SERIAL_NUMBER ")
                    sb.AppendLine(" , ifnull(T_SHINSEIINFO_SHINSEI_EXISTS.STATUS,'0') AS SHINSEI_EXISTS_STATUS ")
                    sb.AppendLine("FROM ")
                    sb.AppendLine("  T_JKSDAITYO_BASE ")

                    sb.AppendLine("LEFT OUTER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO_SHINSEI_EXISTS ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO_SHINSEI_EXISTS.CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    sb.AppendLine("  AND T_SHINSEIINFO_SHINSEI_EXISTS.STATUS = '1' ")

                ' In UPD and MOD, SHINSEI_EXISTS_STATUS is the constant '1'. DataCheck treats that
                ' value as not updatable and returns 4.
                Case C_DispMode.UPD, C_DispMode.MOD
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("  T_SHINSEIINFO.* ")
                    sb.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                    sb.AppendLine(" ,'1' AS DGV_STATUS ")
                    ' JUKYU_SERIAL_NUMBER is the serial of a status-'1' application with
                    ' APPLY_KUBUN '01' under the same school serial, or 0 when none matches.
                    sb.AppendLine(" ,ifnull(T_SHINSEIINFO_JUKYUSHINSEI.SERIAL_NUMBER , 0 ) AS JUKYU_SERIAL_NUMBER ")
                    sb.AppendLine(" ,'1' AS SHINSEI_EXISTS_STATUS ")
                    sb.AppendLine("FROM ")
                    sb.AppendLine("  T_JKSDAITYO_BASE ")

                    ' 表示モードにより結合する表を変更()
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("  T_STATE_MANAGE ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                    sb.AppendLine("LEFT OUTER JOIN ")
                    sb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO_JUKYUSHINSEI ")
                    sb.AppendLine("ON ")
                    sb.AppendLine("  T_SHINSEIINFO_JUKYUSHINSEI.CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    sb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                    sb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.APPLY_KUBUN = '01' ")
                    sb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.STATUS = '1' ")

            End Select




            ' 表示モードにより認定ID条件結合をする
            sb.AppendLine("WHERE ")

            'WHERESQL文作成
            CreateSQL_SearchCommonCondition(sb, iDispMode, pStrCertificationIdList)

            ' The ordering differs by mode. INS, NEW and MOD_SUP sort by certification only; UPD
            ' and MOD sort by state-management serial first, then certification.
            Select Case iDispMode
                Case C_DispMode.INS, C_DispMode.NEW, C_DispMode.MOD_SUP

                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

                Case C_DispMode.UPD, C_DispMode.MOD

                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER")
                    sb.AppendLine("  , T_JKSDAITYO_BASE.CERTIFICATION_ID")

            End Select

            'SELECT SQL文返却
            Return sb.ToString

        Catch ex As Exception
            '呼び出し元にExceptionをthrowする
            Throw ex
        End Try

    End Function

End Class
