' Builds the SQL text this form runs against the certification ledger tables and returns it
' without executing anything. There is one UPDATE for a record's document numbers, one INSERT for
' the status-management row, and a family of SELECTs keyed by display mode. Each mode-driven
' SELECT starts from T_JKSDAITYO_BASE and adds the T_SHINSEIINFO and T_STATE_MANAGE joins only for
' eDecide and eDisp. It then appends "WHERE " and hands the same builder to
' CreateSQL_SearchCommonCondition, so those joins must come first because that method's conditions
' name those tables. Filter and insert values come from shared state in clsDefine and the g_
' fields, so these must be set before any builder is called.
Imports System.Text

Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Category key passed to clsCommon.ConvCodeMaster by GetCreditFlagName; changing it changes
    ''' which code-master entries the credit flag is looked up under.
    ''' </summary>
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

#Region "データベース操作関連"
    ''' <summary>
    ''' 文章番号をアップデートするSQL文を作成します。
    ''' </summary>
    ''' <param name="dCertificationID">学校ごとに発生する受給者ID</param>
    ''' <returns>文章番号をアップデートするSQL文</returns>
    Private Function CreateSQL_UpdateBunsyoBangou(ByVal dCertificationID As String, ByVal status As String) As String

        ' Builds one UPDATE for a single ledger row. It writes either the OK document number
        ' together with a certificate day, or the NG number with the day cleared. The number
        ' column of the branch not taken keeps its current value.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("UPDATE T_JKSDAITYO_BASE ")

            ' Only status "2" or "11" takes the OK path; any other value, an empty string
            ' included, takes the NG path. Example: "11" writes CBUNSYO_NO_OK, while "3" writes
            ' CBUNSYO_NO_NG.
            If status = "2" OrElse status = "11" Then
                dbSb.AppendLine("SET CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
                ' The picker text is parsed with CDate and reformatted to yyyy/MM/dd before
                ' clsCommon.funcCnvDateToDBDate. Its result is appended without added quotes, so
                ' whatever that helper returns must already be a usable SQL value. Unparseable
                ' text makes CDate throw, and no SQL is returned.
                dbSb.AppendLine(", CERTIFICATE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            Else
                dbSb.AppendLine("SET CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
                ' Setting the day to NULL means a row written on the NG path does not keep a
                ' certificate day left by an earlier OK update.
                dbSb.AppendLine(", CERTIFICATE_DAY = NULL")
            End If
            ' The WHERE limits the update to the one CERTIFICATION_ID passed in. The value is
            ' quoted after going through clsDBCommon.RpKg, as text values are throughout this
            ' file.
            dbSb.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")

            Return dbSb.ToString
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 単位制フラグを取得します。
    ''' </summary>
    ''' <param name="pStrCodeValue">テキストデータのコードフラグ</param>
    ''' <returns>名称</returns>
    Private Function GetCreditFlagName(ByVal pStrCodeValue As String) As String

        Dim strDataName As String = String.Empty

        Try

            ' Code "0" yields an empty name without consulting the code master. Every other code,
            ' an empty string included, is looked up through clsCommon.ConvCodeMaster under the
            ' credit-flag category.
            If pStrCodeValue = "0" Then
                strDataName = String.Empty
            Else
                strDataName = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, pStrCodeValue)
            End If

            Return strDataName

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 所定の条件となる未来の収入レコードを取得します。
    ''' </summary>
    ''' <param name="pStrCertificationId">家計推奨制度ID</param>
    Private Function CreateSQL_SearchFutureJksSyunyu(ByVal pStrCertificationId As String, _
                                                     ByVal pStrTargetYear As String, _
                                                     ByVal pStrKikanKbn As String) As String
        ' Selects the income rows of one certification that lie strictly after the given (year,
        ' period) pair. A row qualifies with a later TARGET_YEAR in any period, or with the same
        ' year and a later KIKAN_KBN.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("select ")
            ' Unlike the mode-driven builders below, this query returns only income columns, with
            ' no ROW_ID and no display-mode conditions.
            sbSQL.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            sbSQL.AppendLine("  AND ( ")
            ' Both values are compared as quoted text. Example: year '2023' with KIKAN_KBN '1'
            ' matches rows ('2024','0') and ('2023','2') but not ('2023','1') or ('2022','9'). The
            ' row equal to the pair itself is never included.
            sbSQL.AppendLine("       T_JKSDAITYO_SYUNYU.TARGET_YEAR > '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            sbSQL.AppendLine("       OR ( ")
            sbSQL.AppendLine("           T_JKSDAITYO_SYUNYU.TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            sbSQL.AppendLine("           AND T_JKSDAITYO_SYUNYU.KIKAN_KBN > '" & clsDBCommon.RpKg(pStrKikanKbn) & "' ")
            sbSQL.AppendLine("          ) ")
            sbSQL.AppendLine("      ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度基本テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度基本テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksBase(ByVal pIntDispMode As Integer, _
                                             Optional ByVal pStrCertificationIdList As String = "") As String

        ' In eCsvIn this returns one row per listed base record. In eDecide and eDisp the inner
        ' joins yield one row for each combination of base, application and status-management row
        ' that passes the filter.
        Try

            Dim dbSb As New StringBuilder
            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.* ")
            ' Each builder that takes a display mode aliases the base table's ROWID as ROW_ID, so
            ' all their result sets share that column.
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            ' eCsvIn adds no joins because its condition uses only
            ' T_JKSDAITYO_BASE.CERTIFICATION_ID. Any mode not listed here, such as eDefault, adds
            ' none either.
            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    ' These joins are needed for eDecide and eDisp, since
                    ' CreateSQL_SearchCommonCondition filters on T_STATE_MANAGE and T_SHINSEIINFO
                    ' columns in those modes. Without them the WHERE would name tables absent from
                    ' the FROM.
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            ' The builder is handed on right after "WHERE " so the common conditions follow it
            ' directly. ORDER BY is appended only after that call returns.
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度収入テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度収入テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksSyunyu(ByVal pIntDispMode As Integer, _
                                               Optional ByVal pStrCertificationIdList As String = "") As String
        ' In eCsvIn the query returns only the base ID and ROW_ID, with no income table joined.
        ' eDecide and eDisp return the income columns instead.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("SELECT ")
            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                    dbSb.AppendLine("   T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    ' Because the income table is outer joined below, its columns are NULL on rows
                    ' whose application has no income record, its own CERTIFICATION_ID included.
                    ' ROW_ID still identifies the base row.
                    dbSb.AppendLine("   T_JKSDAITYO_SYUNYU.* ")
                    dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            End Select


            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")
            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                    ' The income join matches on both CERTIFICATION_ID and the application's
                    ' SERIAL_NUMBER, so only income rows of that exact application attach.
                    ' Applications without one are still returned.
                    dbSb.AppendLine("LEFT OUTER JOIN ")
                    dbSb.AppendLine("  T_JKSDAITYO_SYUNYU ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
                    dbSb.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度状況テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度状況テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksState(ByVal pIntDispMode As Integer, _
                                              Optional ByVal pStrCertificationIdList As String = "") As String

        ' Returns base rows joined to their state rows. The LEFT JOIN keeps a base record with no
        ' state row as one row with NULL state columns.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_STATE.* ")
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            ' This join is added in every mode, after the mode joins, so eCsvIn results also carry
            ' state columns.
            dbSb.AppendLine("LEFT JOIN ")
            dbSb.AppendLine("  T_JKSDAITYO_STATE ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            dbSb.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            ' Sorting by TARGET_YEAR within each ID keeps one certification's state rows together
            ' in year order.
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度加算テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度加算テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksKasan(ByVal pIntDispMode As Integer, _
                                              Optional ByVal pStrCertificationIdList As String = "") As String
        ' Same shape as the state query but for T_JKSDAITYO_KASAN. Its LEFT JOIN means a base
        ' record with no such row still yields one row of NULL columns, ordered by ID and then
        ' TARGET_YEAR.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_KASAN.* ")
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("LEFT JOIN  ")
            dbSb.AppendLine("  T_JKSDAITYO_KASAN ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            dbSb.AppendLine(" ")
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_KASAN.TARGET_YEAR")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度停止テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度停止テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksTeishi(ByVal pIntDispMode As Integer, _
                                               Optional ByVal pStrCertificationIdList As String = "") As String
        ' Unlike the state, kasan and detail queries, this one uses an INNER JOIN. Base records
        ' without any T_JKSDAITYO_TEISHI row are therefore left out of the result entirely.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_TEISHI.* ")
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("INNER JOIN  ")
            dbSb.AppendLine("  T_JKSDAITYO_TEISHI ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            dbSb.AppendLine(" ")
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_TEISHI.TARGET_YEAR")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度詳細テーブルを検索します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度詳細テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksDetail(ByVal pIntDispMode As Integer, _
                                               Optional ByVal pStrCertificationIdList As String = "") As String

        ' LEFT JOIN to the detail table, as in the state query, so every base record that passes
        ' the filter appears at least once.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_DETAIL.* ")
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select


            dbSb.AppendLine("LEFT JOIN  ")
            dbSb.AppendLine("  T_JKSDAITYO_DETAIL ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            dbSb.AppendLine(" ")
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID,T_JKSDAITYO_DETAIL.TARGET_YEAR")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' グループ情報テーブルを検索するSQL文を生成します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>グループ情報テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchGroupInfo(ByVal pIntDispMode As Integer, _
                                               Optional ByVal pStrCertificationIdList As String = "") As String

        ' INNER JOIN, so only certifications with a T_GROUP_INFO row are returned, one row per
        ' group row. Results are ordered by ID alone.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("SELECT ")
            dbSb.AppendLine("  T_GROUP_INFO.* ")
            dbSb.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("INNER JOIN ")
            dbSb.AppendLine("  T_GROUP_INFO ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            dbSb.AppendLine(" ")
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度単位テーブルを検索するSQL文を生成します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>家計推奨制度単位テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchJksUnits(ByVal pIntDispMode As Integer, _
                                              Optional ByVal pStrCertificationIdList As String = "") As String

        ' INNER JOIN to T_JKSDAITYO_UNITS, so base records with no units row are left out. Rows
        ' sharing an ID have no further ordering.
        Try
            Dim dbSb As New StringBuilder

            dbSb.AppendLine("select ")
            dbSb.AppendLine("  T_JKSDAITYO_UNITS.* ")
            dbSb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")


            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("INNER JOIN  ")
            dbSb.AppendLine("  T_JKSDAITYO_UNITS ")
            dbSb.AppendLine("ON ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")
            dbSb.AppendLine(" ")
            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            dbSb.AppendLine("ORDER BY ")
            dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    '''  申請情報テーブルを検索するSQL文を生成します。
    ''' </summary>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    ''' <returns>申請情報テーブルを検索するSQL文</returns>
    Private Function CreateSQL_SearchSinseiInfo(ByVal pIntDispMode As Integer, _
                                                Optional ByVal pStrCertificationIdList As String = "") As String

        ' The two branches return different column sets. eCsvIn gives only the ID, ROW_ID and two
        ' constant columns, while eDecide and eDisp give every application column plus the same
        ' extras.
        Try
            Dim dbSb As New StringBuilder
            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                    dbSb.AppendLine("SELECT ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    dbSb.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                    ' DGV_STATUS is the constant '1' in both branches. JUKYU_SERIAL_NUMBER is
                    ' fixed at 0 in eCsvIn.
                    dbSb.AppendLine(" ,'1' AS DGV_STATUS ")
                    dbSb.AppendLine("  , 0 AS JUKYU_SERIAL_NUMBER ")
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("SELECT ")
                    dbSb.AppendLine("  T_SHINSEIINFO.* ")
                    dbSb.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                    dbSb.AppendLine(" ,'1' AS DGV_STATUS ")
                    ' ifnull turns a missing match from the outer join below into 0. Example: a
                    ' certification whose batch holds an APPLY_KUBUN '01', STATUS '2' application
                    ' with SERIAL_NUMBER 5 yields 5; with no such application it yields 0.
                    dbSb.AppendLine("  ,ifnull(T_SHINSEIINFO_JUKYUSHINSEI.SERIAL_NUMBER , 0 ) AS JUKYU_SERIAL_NUMBER ")
            End Select

            dbSb.AppendLine("FROM ")
            dbSb.AppendLine("  T_JKSDAITYO_BASE ")


            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_SHINSEIINFO ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    dbSb.AppendLine("INNER JOIN ")
                    dbSb.AppendLine("  T_STATE_MANAGE ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")

                    'LeftJoinの使用方法については、下記のとおり
                    '（表A）　LEFT　JOIN（表B）ON　A.CERTIFICATION_ID = B.CERTIFICATION_ID
                    '上記は、「LEFT JOIN の左側と右側の関数に」表Aから作成後、JOINにより表Bの必要データを結合する方法です。
                    dbSb.AppendLine("LEFT OUTER JOIN ")
                    ' T_SHINSEIINFO is joined a second time under an alias. This pairs each row's
                    ' own application (APPLY_KUBUN '04' per the common condition) with another
                    ' application of the same certification in the same status-management batch.
                    ' If several such rows match, the base row repeats once per match.
                    dbSb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO_JUKYUSHINSEI ")
                    dbSb.AppendLine("ON ")
                    dbSb.AppendLine("  T_SHINSEIINFO_JUKYUSHINSEI.CERTIFICATION_ID = T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                    dbSb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                    dbSb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.APPLY_KUBUN = '01' ")
                    dbSb.AppendLine("  AND T_SHINSEIINFO_JUKYUSHINSEI.STATUS = '2' ")
            End Select


            dbSb.AppendLine("WHERE ")
            CreateSQL_SearchCommonCondition(dbSb, pIntDispMode, pStrCertificationIdList)
            ' eCsvIn sorts by ID alone. The other modes sort by status-management serial number
            ' first, so the rows of each batch come together.
            Select Case pIntDispMode
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                    dbSb.AppendLine("ORDER BY ")
                    dbSb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
                Case enDispMode.eDecide, enDispMode.eDisp   '出力対象表示選択                　2:要件確認済のもの 3:要件確認していないもの
                    dbSb.AppendLine("ORDER BY ")
                    dbSb.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER")
                    dbSb.AppendLine("  , T_JKSDAITYO_BASE.CERTIFICATION_ID")

            End Select

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 家計推奨制度基本テーブルを検索する条件を生成します。
    ''' </summary>
    ''' <param name="pStbSQL">SQL文（追加対象）</param>
    ''' <param name="pIntDispMode">出力対象表示選択</param>
    ''' <param name="pStrCertificationIdList">認定調書の対象のID</param>
    Private Sub CreateSQL_SearchCommonCondition(ByRef pStbSQL As StringBuilder, _
                                                ByVal pIntDispMode As Integer, _
                                                ByVal pStrCertificationIdList As String)
        ' Appends mode-specific conditions to the caller's builder in place and returns nothing.
        ' It must be called right after "WHERE ", since the first condition it writes carries no
        ' AND.
        Try

            Select Case pIntDispMode
                ' eDefault adds no condition, and neither does any value outside the four modes
                ' listed here.
                Case enDispMode.eDefault      '出力対象表示選択                  0:（デバッグ用）
                    '何もしない
                Case enDispMode.eCsvIn      '出力対象表示選択                  1:承認済のもの
                    ' The ID list is inserted as given, without quoting or RpKg, so the caller
                    ' must pass text already formed as SQL list items, for example 'A1','A2'. The
                    ' list must also be non-empty for the IN to have members.
                    pStbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & pStrCertificationIdList & ") ")
                Case enDispMode.eDecide      '出力対象表示選択                　2:要件確認済のもの
                    ' Both school-scoped modes restrict to the prefecture, school type, school,
                    ' course and processing year held in clsDefine, so those shared values must be
                    ' loaded before any search is built.
                    pStbSQL.AppendLine("        T_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
                    ' Integer values skip RpKg; the year and serial are turned into text and
                    ' compared as quoted strings.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & CStr(clsDefine._intShoriNendo) & "' ")
                    ' eDecide ties the search to the single status-management row numbered
                    ' g_intSchoolSerialNo.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SERIAL_NUMBER = '" & g_intSchoolSerialNo.ToString & "' ")
                    ' Both modes require SYORI_KBN '04' on the batch, and APPLY_KUBUN '04' with
                    ' STATUS '2' on the application. CreateSQL_InsertStateManage writes SYORI_KBN
                    ' '04' and STATUS '2', so rows it creates satisfy the batch part of these
                    ' filters.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '04' ")               '処理区分
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.APPLY_KUBUN = '04' ")              '申請区分
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '2' ")                    'ステータス
                Case enDispMode.eDisp      '出力対象表示選択                　3:要件確認していないもの
                    pStbSQL.AppendLine("        T_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & CStr(clsDefine._intShoriNendo) & "' ")
                    ' eDisp does not fix the serial number. It accepts any status-management row
                    ' of the school and year whose STATUS is '2', so its results can span several
                    ' batches.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '04' ")

                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.STATUS = '2' ")

                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.APPLY_KUBUN = '04' ")              '申請区分
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '2' ")                    'ステータス
            End Select

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' ステータス管理テーブルに新規レコードを追加するより、SQLを生成する
    ''' </summary>
    ''' <returns>ステータス管理テーブルに新規レコードを追加するSQL文</returns>
    Private Function CreateSQL_InsertStateManage() As String

        ' Builds the INSERT for a new status-management row describing the current school, year
        ' and batch serial g_intSchoolSerialNo. Its SYORI_KBN '04' and STATUS '2' are the values
        ' the eDecide and eDisp searches filter on.
        Try
            Dim dbSb As New StringBuilder
            dbSb.AppendLine("")
            dbSb.AppendLine("INSERT INTO T_STATE_MANAGE ")
            ' The column list and the VALUES list each hold sixteen entries in the same order.
            ' Adding or moving a column means editing both lists at the same position.
            dbSb.AppendLine("(")
            dbSb.AppendLine("  TDFK_ID ")           '都道府県ID
            dbSb.AppendLine(" ,SCHOOL_SYU ")        '学校種別
            dbSb.AppendLine(" ,SCHOOL_ID ")         '学校ID
            dbSb.AppendLine(" ,COURSE ")            '課程
            dbSb.AppendLine(" ,TARGET_YEAR ")       '対象年度
            dbSb.AppendLine(" ,SERIAL_NUMBER ")     '連番
            dbSb.AppendLine(" ,DELETE_FLG ") 'DELETE FLG
            dbSb.AppendLine(" ,SYORI_KBN ")
            dbSb.AppendLine(" ,MODIFY_TIMES ")
            dbSb.AppendLine(" ,STATUS ")

            dbSb.AppendLine(" ,SHINSEI_CSV_FILE_NAME ") '申請データCSVファイル名
            dbSb.AppendLine(" ,SHINSA_CSV_FILE_NAME ") '審査データCSVファイル名

            dbSb.AppendLine(" , CREATE_DATE ")   '登録日時
            dbSb.AppendLine(" , CREATE_USER_ID ")   '登録ユーザID
            dbSb.AppendLine(" , UPDATE_DATE ")   '更新日時
            dbSb.AppendLine(" , UPDATE_USER_ID ")   '更新ユーザID
            dbSb.AppendLine(" ) ")
            dbSb.AppendLine("VALUES ")
            dbSb.AppendLine(" ( ")

            dbSb.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ") '都道府県ID
            dbSb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ") '学校種別
            dbSb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ") '学校ID
            dbSb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ") '課程
            dbSb.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ") '対象年度
            ' The serial number is appended as a bare integer, while the year and MODIFY_TIMES are
            ' written as quoted text.
            dbSb.AppendLine(" ," & g_intSchoolSerialNo.ToString) '連番

            ' DELETE_FLG starts at 0 for a new row.
            dbSb.AppendLine(" ,0 ")
            dbSb.AppendLine(" ,'04' ") '処理区分
            ' MODIFY_TIMES takes g_intModifyNo as it stands at the moment the SQL is built.
            dbSb.AppendLine(" ,'" & g_intModifyNo.ToString() & "' ") 'MODIFY_TIMES
            dbSb.AppendLine(" ,'2' ") 'ステータス

            ' The input CSV name goes into SHINSEI_CSV_FILE_NAME and the output name into
            ' SHINSA_CSV_FILE_NAME, following the column order above.
            dbSb.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvName) & "'")    '入力CSV
            dbSb.AppendLine(" ,'" & clsDBCommon.RpKg(g_strOutCsvName) & "'")   '出力CSV

            ' Creation and update times come from the database's datetime('now','localtime'). They
            ' are therefore set when the statement runs, not when this string is built.
            dbSb.AppendLine(" ,  datetime('now' , 'localtime') ")          '登録日時
            ' Both the creating and the updating user columns receive clsDefine._strUserID.
            dbSb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")          '登録ユーザID
            dbSb.AppendLine(" ,  datetime('now' , 'localtime') ")          '更新日時
            dbSb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")          '更新ユーザID
            dbSb.AppendLine(" ) ")

            Return dbSb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
