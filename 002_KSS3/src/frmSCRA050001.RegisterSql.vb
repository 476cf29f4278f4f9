Imports System.Text
Imports KSS3.clsDefine
Imports KSS3.clsCommon
Imports KSS3.clsCalcCommon
Imports KSS3.clsDBCommon

Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

#Region "グローバル変数"
#End Region

#Region "ＳＱＬコマンド文字列生成部"

    ''' <summary>
    ''' グループ情報を参照するＳＱＬコマンドを生成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <history>
    '''     2016/05/17  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_SearchGroupInfo(iDispMode As Integer _
                                               , Optional pStrCertificationIdList As String = "") As String

        ' Builds one SELECT that returns each T_GROUP_INFO row joined to its base ledger row, with
        ' the base row's SQLite ROWID exposed as ROW_ID. The display mode decides which
        ' application and state tables are joined, so that the WHERE text from
        ' CreateSQL_SearchCommonCondition can refer to them.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("select ")
            stbSQL.AppendLine("  T_GROUP_INFO.* ")
            ' The join to T_GROUP_INFO below is inner and can match several rows, so the same
            ' ROW_ID repeats on each group row of one certification. Certifications with no group
            ' info are not returned at all.
            stbSQL.AppendLine(" ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE ")

            ' The joined tables must match what CreateSQL_SearchCommonCondition writes for the
            ' same mode. INS and MOD_SUP conditions touch only T_JKSDAITYO_BASE. UPD and MOD
            ' filter on T_STATE_MANAGE and T_SHINSEIINFO, and NEW filters on W_STATE_MANAGE.
            ' Dropping a join here makes the query name a table that is not in the FROM clause.
            Select Case iDispMode
                Case C_DispMode.INS, C_DispMode.MOD_SUP
                    '処理無し（SQL文を作成しない）
                Case C_DispMode.UPD, C_DispMode.MOD
                    stbSQL.AppendLine("INNER JOIN ")
                    stbSQL.AppendLine("  T_SHINSEIINFO ")
                    stbSQL.AppendLine("ON ")
                    ' The chain runs from the base ledger to the application row by certification
                    ' id, then to the state-management row whose SERIAL_NUMBER equals the
                    ' application's SCHOOL_SERIAL_NUMBER. CreateSQL_InsertSt and both
                    ' InsertSinseiInfo builders write that same value from g_intSinseiNo.
                    stbSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    stbSQL.AppendLine("INNER JOIN ")
                    stbSQL.AppendLine("  T_STATE_MANAGE ")
                    stbSQL.AppendLine("ON ")
                    stbSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                Case C_DispMode.NEW
                    'ワークテーブル参照用
                    stbSQL.AppendLine("      INNER JOIN ")
                    ' This is the same chain as the UPD/MOD branch but over the W_ tables. The
                    ' final T_GROUP_INFO join and the certificate-status filter still use the T_
                    ' tables.
                    stbSQL.AppendLine("      W_SHINSEIINFO ")
                    stbSQL.AppendLine("          ON ")
                    stbSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")
                    stbSQL.AppendLine("      INNER JOIN ")
                    stbSQL.AppendLine("      W_STATE_MANAGE ")
                    stbSQL.AppendLine("          ON ")
                    stbSQL.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            stbSQL.AppendLine("INNER JOIN T_GROUP_INFO ")
            stbSQL.AppendLine("ON ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            ' WHERE is always written, so the mode must be one for which
            ' CreateSQL_SearchCommonCondition emits a first predicate without a leading AND. For a
            ' mode outside the five handled cases, nothing follows WHERE.
            stbSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(stbSQL, iDispMode, pStrCertificationIdList)

            ' Ordering only by certification id leaves the order of several group rows for one
            ' certification up to the database.
            stbSQL.AppendLine("ORDER BY ")
            stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")


            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 事業所情報参照するＳＱＬコマンドを生成
    ''' </summary>
    ''' <param name="iDispMode">表示モード</param>
    ''' <history>
    '''     2016/05/17  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_SearchJksUnits(iDispMode As Integer _
                                               , Optional pStrCertificationIdList As String = "") As String

        ' This has the same shape as CreateSQL_SearchGroupInfo, but the last inner join and the
        ' selected columns are T_JKSDAITYO_UNITS, so it returns one row per unit record of each
        ' matching ledger entry. Keep the mode branches of both builders in step with
        ' CreateSQL_SearchCommonCondition.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("select ")
            stbSQL.AppendLine("  T_JKSDAITYO_UNITS.* ")
            stbSQL.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE ")

            Select Case iDispMode
                Case C_DispMode.INS, C_DispMode.MOD_SUP
                    '処理無し（SQL文を作成しない）
                Case C_DispMode.UPD, C_DispMode.MOD
                    stbSQL.AppendLine("INNER JOIN ")
                    stbSQL.AppendLine("  T_SHINSEIINFO ")
                    stbSQL.AppendLine("ON ")
                    stbSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                    stbSQL.AppendLine("INNER JOIN ")
                    stbSQL.AppendLine("  T_STATE_MANAGE ")
                    stbSQL.AppendLine("ON ")
                    stbSQL.AppendLine("  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
                Case C_DispMode.NEW
                    'ワークテーブル参照用
                    stbSQL.AppendLine("      INNER JOIN ")
                    stbSQL.AppendLine("      W_SHINSEIINFO ")
                    stbSQL.AppendLine("          ON ")
                    stbSQL.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID ")
                    stbSQL.AppendLine("      INNER JOIN ")
                    stbSQL.AppendLine("      W_STATE_MANAGE ")
                    stbSQL.AppendLine("          ON ")
                    stbSQL.AppendLine("            W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = W_STATE_MANAGE.SERIAL_NUMBER ")
            End Select

            ' Certifications without any unit row are dropped by this inner join.
            stbSQL.AppendLine("INNER JOIN T_JKSDAITYO_UNITS ")
            stbSQL.AppendLine("ON ")
            stbSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            stbSQL.AppendLine("WHERE ")

            CreateSQL_SearchCommonCondition(stbSQL, iDispMode, pStrCertificationIdList)

            stbSQL.AppendLine("ORDER BY ")
            stbSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 検索の共通条件をＳＱＬコマンドに付加
    ''' </summary>
    ''' <param name="pStbSQL">ＳＱＬコマンド</param>
    ''' <param name="piDispMode">表示モード</param>
    ''' <param name="pStrCertificationIdList">認定番号の一覧</param>
    ''' <history>
    '''     2016/05/17  作成
    ''' </history>
    Private Sub CreateSQL_SearchCommonCondition(ByRef pStbSQL As StringBuilder, piDispMode As Integer, pStrCertificationIdList As String)

        ' Appends predicates after a WHERE already written by the caller. The first Select emits
        ' the base predicate with no leading AND, and every predicate in the second Select begins
        ' with AND, so the two blocks must run in this order. The caller's builder is changed in
        ' place and nothing is returned.
        Try

            '------------------------------------------------------------------------------
            '基本SQL（処理年度と学校を約す）
            '------------------------------------------------------------------------------
            Select Case piDispMode
                Case C_DispMode.INS, C_DispMode.UPD, C_DispMode.MOD, C_DispMode.MOD_SUP

                    ' Keeps only ledger entries that have a T_JKSDAITYO_STATE row for the
                    ' processing year. _intShoriNendo is placed inside quotes, so a year of 2020
                    ' is compared as the text '2020'.
                    pStbSQL.AppendLine(" T_JKSDAITYO_BASE.CERTIFICATION_ID IN ( ")
                    pStbSQL.AppendLine("   SELECT ")
                    pStbSQL.AppendLine("     T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                    pStbSQL.AppendLine("   FROM ")
                    pStbSQL.AppendLine("     T_JKSDAITYO_STATE ")
                    pStbSQL.AppendLine("   WHERE ")
                    pStbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR = '" & _intShoriNendo & "' ")
                    pStbSQL.AppendLine(" ) ")

                    '資格状態が以下は除く
                    '1：申請中、70：取消登録中、81：取消登録済
                    pStbSQL.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS NOT IN ('1','70','81') ")

                ' In NEW mode the school and year come from the W_STATE_MANAGE work row joined by
                ' the caller, restricted to SYORI_KBN '04'. The first line has no AND because it
                ' directly follows WHERE.
                Case C_DispMode.NEW
                    'ワークテーブルＤＢ参照モードの時
                    pStbSQL.AppendLine("  W_STATE_MANAGE.SYORI_KBN = '04' ")

                    '対象年度と、処理年度をここでキーとしてワークテーブルから検索する
                    pStbSQL.AppendLine("  AND (W_STATE_MANAGE.TDFK_ID='" & RpKg(_strTDFKCode) & "'")
                    pStbSQL.AppendLine("        AND W_STATE_MANAGE.SCHOOL_SYU='" & RpKg(_strSchoolShu) & "'")
                    pStbSQL.AppendLine("        AND W_STATE_MANAGE.SCHOOL_ID='" & RpKg(_strSchoolCode) & "'")
                    pStbSQL.AppendLine("        AND W_STATE_MANAGE.COURSE='" & RpKg(_strSchoolCource) & "'")
                    ' Unlike the string keys above, the year is an Integer and is inserted without
                    ' going through RpKg.
                    pStbSQL.AppendLine("        AND W_STATE_MANAGE.TARGET_YEAR='" & _intShoriNendo & "'")
                    pStbSQL.AppendLine("      )")

                    '資格状態が以下は除く
                    '1：申請中、70：取消登録中、81：取消登録済
                    pStbSQL.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS NOT IN ('1','70','81') ")

            End Select

            '------------------------------------------------------------------------------
            '個別SQL（呼び出し元に依存）
            '------------------------------------------------------------------------------
            Select Case piDispMode
                ' Both search-control filters are optional. With an empty id box and the first
                ' combo entry selected, only the base predicates above apply.
                Case C_DispMode.INS
                    ' This is a prefix match: entering 12 adds LIKE '12%', which also matches 120,
                    ' 1299 and so on.
                    If txtCertificationId.Text.Length > 0 Then
                        '指定された認定こども園番号から始まる認定こども園
                        pStbSQL.AppendLine("    AND T_JKSDAITYO_BASE.CERTIFICATION_ID LIKE '" & RpKg(txtCertificationId.Text) & "%' ")
                    End If

                    ' Index 0 adds no filter. For a later index, the status code is read from the
                    ' combo's Tag at the same position, not from the displayed text. Tag is typed
                    ' Object, so the indexing is resolved at run time, and the Tag must hold a
                    ' list aligned with the items.
                    If cmbCertificateStatus.SelectedIndex > 0 Then
                        pStbSQL.AppendLine("    AND T_JKSDAITYO_BASE.CERTIFICATE_STATUS = '" & RpKg(cmbCertificateStatus.Tag(cmbCertificateStatus.SelectedIndex)) & "' ")
                    End If
                ' Pins the search to one state entry: the school key, the year, SERIAL_NUMBER
                ' g_intSinseiNo and SYORI_KBN '04', plus application rows with APPLY_KUBUN '04'
                ' and STATUS '1'. g_intSinseiNo must therefore already hold the serial of the
                ' entry being edited.
                Case C_DispMode.UPD

                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & RpKg(_strSchoolCource) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & _intShoriNendo & "' ")
                    ' The integer serial is converted to text and quoted, like the year.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SERIAL_NUMBER = '" & g_intSinseiNo.ToString() & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '04' ")

                    '処理区分４は入力している人が放置提言したかもしれない。
                    '状態が申請中の時だけ
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.APPLY_KUBUN = '04' ")
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '1' ")

                ' Matches by school key, year and SYORI_KBN '04', so any such entry of the school
                ' for the year qualifies whatever its serial.
                Case C_DispMode.MOD

                    '処理Noは修正されることがあるので使用しない
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" & RpKg(_strSchoolCource) & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & _intShoriNendo & "' ")
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '04' ")

                    ' This STATUS filter on T_STATE_MANAGE appears only in MOD, where there is no
                    ' serial to narrow the match. UPD relies on the exact serial instead.
                    pStbSQL.AppendLine("    AND T_STATE_MANAGE.STATUS = '1' ")

                    '処理区分４は入力している人が放置提言したかもしれない。
                    '状態が申請中の時だけ
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.APPLY_KUBUN = '04' ")
                    pStbSQL.AppendLine("    AND T_SHINSEIINFO.STATUS = '1' ")

                ' NEW adds nothing beyond the work-table predicates already written in the first
                ' block.
                Case C_DispMode.NEW

                Case C_DispMode.MOD_SUP

                    ' The list is inserted verbatim between the parentheses, so the caller must
                    ' pass it already quoted and comma-separated, for example 'A01','A02'. Unlike
                    ' the other values, it does not pass through RpKg.
                    pStbSQL.AppendLine("    AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & pStrCertificationIdList & ") ")

            End Select


        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Sub


    ''' <summary>
    ''' 状態管理の最大シリアル番号を取得するＳＱＬコマンドを生成（登録用）
    ''' </summary>
    ''' <history>
    '''     2016/04/07  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_GetJksStateMax() As String

        ' Returns one row whose SRL_MAX column holds the largest SERIAL_NUMBER for the school key
        ' across every year and processing kind. max over no rows is NULL and ifnull turns it into
        ' 0: serials 3 and 7 give 7, and a school with no rows gives 0.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SRL_MAX ")
            stbSQL.AppendLine("FROM   T_STATE_MANAGE  ")
            stbSQL.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(_strTDFKCode) & "' ")
            stbSQL.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(_strSchoolShu) & "' ")
            stbSQL.AppendLine("AND    SCHOOL_ID  = '" & clsDBCommon.RpKg(_strSchoolCode) & "' ")
            stbSQL.AppendLine("AND    COURSE  = '" & clsDBCommon.RpKg(_strSchoolCource) & "' ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function


    ''' <summary>
    ''' 状態管理の最大改定回数を取得するＳＱＬコマンドを生成（登録用）
    ''' </summary>
    ''' <history>
    '''     2016/04/07  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_GetModifyMax() As String

        ' Like CreateSQL_GetJksStateMax, but narrowed to the processing year and SYORI_KBN '04'
        ' and reading MODIFY_TIMES as MDFY_MAX. A school with no '04' rows for the year yields 0
        ' rather than NULL.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT ifnull(  max( MODIFY_TIMES ) , 0 ) as MDFY_MAX ")
            stbSQL.AppendLine("FROM   T_STATE_MANAGE  ")
            stbSQL.AppendLine("WHERE  TDFK_ID = '" & clsDBCommon.RpKg(_strTDFKCode) & "' ")
            stbSQL.AppendLine("AND    SCHOOL_SYU = '" & clsDBCommon.RpKg(_strSchoolShu) & "' ")
            stbSQL.AppendLine("AND    SCHOOL_ID  = '" & clsDBCommon.RpKg(_strSchoolCode) & "' ")
            stbSQL.AppendLine("AND    COURSE  = '" & clsDBCommon.RpKg(_strSchoolCource) & "' ")
            stbSQL.AppendLine("AND    TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            stbSQL.AppendLine("AND    SYORI_KBN = '04'")
            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 処理区分「08」「09」「10」の申請中の状態管理を取得するＳＱＬコマンドを生成
    ''' </summary>
    ''' <history>
    '''     2020/10/12  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_SelectStateManage_InKoufuShinsei() As String

        ' Returns every column of this school's state entries for the year whose STATUS is '1' and
        ' whose SYORI_KBN is '08', '09' or '10'. An empty result means no such entry exists.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT ")
            stbSQL.AppendLine("  * ")
            stbSQL.AppendLine("FROM ")
            stbSQL.AppendLine("  T_STATE_MANAGE ")
            stbSQL.AppendLine("WHERE ")
            stbSQL.AppendLine("      TDFK_ID     = '" & clsDBCommon.RpKg(_strTDFKCode) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(_strSchoolShu) & "' ")
            stbSQL.AppendLine("  AND SCHOOL_ID   = '" & clsDBCommon.RpKg(_strSchoolCode) & "' ")
            stbSQL.AppendLine("  AND COURSE      = '" & clsDBCommon.RpKg(_strSchoolCource) & "' ")
            stbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            stbSQL.AppendLine("  AND STATUS      = '1' ")
            stbSQL.AppendLine("  AND SYORI_KBN   IN ('08', ")
            stbSQL.AppendLine("                      '09', ")
            stbSQL.AppendLine("                      '10' ")
            stbSQL.AppendLine("                     ) ")
            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 申請情報の最大シリアル番号を取得するＳＱＬコマンドを生成（申請情報削除用）
    ''' </summary>
    ''' <history>
    '''     2016/04/08  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_GetShinseiInfoMax(dCertificationID As String) As String

        ' SERIAL_MAX is the highest application serial for one certification over all statuses, or
        ' 0 when the certification has no application rows.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            stbSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            stbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 申請情報ＤＢから登録対象を削除するＳＱＬコマンドを生成（登録用）
    ''' </summary>
    ''' <history>
    '''     2016/04/08  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_DeleteShinseiInfo(dtCretificationID As String) As String

        ' Removes every application row of the certification whose STATUS is 1, leaving rows with
        ' other statuses in place.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("DELETE ")
            stbSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            stbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtCretificationID) & "' ")
            stbSQL.AppendLine("AND    STATUS = 1 ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 状態管理にインサートするＳＱＬコマンドを生成（更新用）
    ''' </summary>
    ''' <history>
    '''     2016/04/08  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_InsertSt() As String

        ' Builds the state-management insert from the form's school key, year and user id and from
        ' the globals g_intSinseiNo, g_intModifyNo and g_strCSVFileName, which must be set before
        ' the call. The fifteen columns and fifteen values are matched by position.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("")
            stbSQL.AppendLine("INSERT INTO T_STATE_MANAGE ")
            stbSQL.AppendLine("(")
            stbSQL.AppendLine("  TDFK_ID ")
            stbSQL.AppendLine(" ,SCHOOL_SYU ")
            stbSQL.AppendLine(" ,SCHOOL_ID ")
            stbSQL.AppendLine(" ,COURSE ")
            stbSQL.AppendLine(" ,TARGET_YEAR ")
            stbSQL.AppendLine(" ,SERIAL_NUMBER ")
            stbSQL.AppendLine(" ,DELETE_FLG ")
            stbSQL.AppendLine(" ,SYORI_KBN ")
            stbSQL.AppendLine(" ,MODIFY_TIMES ")
            stbSQL.AppendLine(" ,STATUS ")
            stbSQL.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")
            stbSQL.AppendLine(" , CREATE_DATE ")
            stbSQL.AppendLine(" , CREATE_USER_ID ")
            stbSQL.AppendLine(" , UPDATE_DATE ")
            stbSQL.AppendLine(" , UPDATE_USER_ID ")
            stbSQL.AppendLine(" ) ")
            stbSQL.AppendLine("VALUES ")
            stbSQL.AppendLine(" ( ")
            stbSQL.AppendLine("  '" & clsDBCommon.RpKg(_strTDFKCode) & "' ")
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(_strSchoolShu) & "' ")
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(_strSchoolCode) & "' ")
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(_strSchoolCource) & "' ")
            stbSQL.AppendLine(" ,'" & _intShoriNendo.ToString() & "' ")
            ' SERIAL_NUMBER is the same g_intSinseiNo that the application inserts write to
            ' SCHOOL_SERIAL_NUMBER. The UPD/MOD search joins depend on those two being equal.
            stbSQL.AppendLine(" ," & g_intSinseiNo.ToString)
            ' The new entry has DELETE_FLG 0, SYORI_KBN '04' and STATUS '1', which is exactly what
            ' the UPD and MOD search conditions look for.
            stbSQL.AppendLine(" ,0 ")
            stbSQL.AppendLine(" ,'04' ")
            stbSQL.AppendLine(" ,'" & g_intModifyNo.ToString & "' ")
            stbSQL.AppendLine(" ,'1' ")
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strCSVFileName) & "'")
            ' SQLite's datetime('now','localtime') stamps both the creation and update columns
            ' with local time at execution.
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ) ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 申請情報ＤＢインサート用の申請情報取出し
    ''' </summary>
    ''' <param name="dtRow">申請情報DBへインサートする元となるデータ</param>
    ''' <param name="iSerialNo">登録するシリアル番号（申請情報DBへの）</param>
    ''' <history>
    '''     2016/04/08  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_InsertSinseiInfoSk(dtRow As DataRow, iSerialNo As Integer, strZanshikyuKikan As String) As String

        ' Builds one application insert with APPLY_KUBUN '01' from a ledger row. The fourteen
        ' columns and values pair by position, so reordering one list means reordering the other.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("")
            stbSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stbSQL.AppendLine("(")
            stbSQL.AppendLine("  CERTIFICATION_ID ")
            stbSQL.AppendLine(" ,SERIAL_NUMBER ")
            stbSQL.AppendLine(" ,DELETE_FLG ")
            stbSQL.AppendLine(" ,APPLY_KUBUN ")
            stbSQL.AppendLine(" ,START_YM ")
            stbSQL.AppendLine(" ,APPLY_DAY ")
            stbSQL.AppendLine(" ,SETVALUE2 ")
            stbSQL.AppendLine(" ,STATUS ")
            stbSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stbSQL.AppendLine(" ,BIKOU ")
            stbSQL.AppendLine(" , CREATE_DATE ")
            stbSQL.AppendLine(" , CREATE_USER_ID ")
            stbSQL.AppendLine(" , UPDATE_DATE ")
            stbSQL.AppendLine(" , UPDATE_USER_ID ")
            stbSQL.AppendLine(" ) ")
            stbSQL.AppendLine("VALUES ")
            stbSQL.AppendLine(" ( ")
            ' The DataRow field is handed to RpKg as an Object here, whereas
            ' CreateSQL_InsertSinseiInfoSy converts it with ToString first.
            stbSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            stbSQL.AppendLine(" , " & iSerialNo)
            stbSQL.AppendLine(" ,0 ")
            stbSQL.AppendLine(" ,'01' ")
            ' START_YM is parsed by CDate from its text and passed through funcStMonthFirst. The
            ' result of funcCnvDateToDBDate is appended without quotes, so that output must
            ' already be a complete SQL literal.
            stbSQL.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow("START_YM").ToString))))
            ' APPLY_DAY comes from the date picker, not from the row. CDate parses the picker text
            ' with the current culture, then it is reformatted as yyyy/MM/dd before conversion.
            stbSQL.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            stbSQL.AppendLine(" , '" & clsDBCommon.RpKg(strZanshikyuKikan) & "' ")
            stbSQL.AppendLine(" ,'1' ")
            ' SCHOOL_SERIAL_NUMBER ties this row to the state entry that CreateSQL_InsertSt
            ' creates with the same g_intSinseiNo.
            stbSQL.AppendLine(" , " & g_intSinseiNo.ToString())
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ) ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function

    ''' <summary>
    ''' 申請情報ＤＢインサート用の申請情報取出し
    ''' </summary>
    ''' <param name="dtRow">申請情報DBへインサートする元となるデータ</param>
    ''' <param name="iSerialNo">登録するシリアル番号（申請情報DBへの）</param>
    ''' <history>
    '''     2016/04/08  作成
    ''' </history>
    ''' <returns>ＳＱＬコマンド文字列</returns>
    Private Function CreateSQL_InsertSinseiInfoSy(dtRow As DataRow, iSerialNo As Integer, bJukyuSinsei As Boolean, strZanshikyuKikan As String) As String

        ' Builds the APPLY_KUBUN '04' application insert. When bJukyuSinsei is False, it adds
        ' SETVALUE6 to SETVALUE8 to the column list and three scalar subqueries to the value list,
        ' giving 18 columns instead of 15. Both If blocks test the same flag so the two lists stay
        ' the same length.
        Try
            Dim stbSQL As New StringBuilder

            stbSQL.AppendLine("")
            stbSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stbSQL.AppendLine("(")
            stbSQL.AppendLine("  CERTIFICATION_ID ")
            stbSQL.AppendLine(" ,SERIAL_NUMBER ")
            stbSQL.AppendLine(" ,DELETE_FLG ")
            stbSQL.AppendLine(" ,APPLY_KUBUN ")
            stbSQL.AppendLine(" ,START_YM ")
            stbSQL.AppendLine(" ,SETVALUE2 ")
            stbSQL.AppendLine(" ,STATUS ")
            stbSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stbSQL.AppendLine(" ,APPLY_DAY ")
            stbSQL.AppendLine(" ,BIKOU ")
            stbSQL.AppendLine(" , SETVALUE5 ")
            If Not bJukyuSinsei Then
                stbSQL.AppendLine(" , SETVALUE6 ")
                stbSQL.AppendLine(" , SETVALUE7 ")
                stbSQL.AppendLine(" , SETVALUE8 ")
            End If
            stbSQL.AppendLine(" , CREATE_DATE ")
            stbSQL.AppendLine(" , CREATE_USER_ID ")
            stbSQL.AppendLine(" , UPDATE_DATE ")
            stbSQL.AppendLine(" , UPDATE_USER_ID ")
            stbSQL.AppendLine(" ) ")
            stbSQL.AppendLine("VALUES ")
            stbSQL.AppendLine(" ( ")
            stbSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            stbSQL.AppendLine(" , " & iSerialNo)
            stbSQL.AppendLine(" ,0 ")
            stbSQL.AppendLine(" ,'04' ")
            stbSQL.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow("START_YM").ToString))))
            stbSQL.AppendLine(" , '" & clsDBCommon.RpKg(strZanshikyuKikan) & "' ")
            stbSQL.AppendLine(" ,'1' ")
            stbSQL.AppendLine(" , " & g_intSinseiNo.ToString())
            ' Here APPLY_DAY follows SCHOOL_SERIAL_NUMBER, matching this insert's own column
            ' order, which differs from CreateSQL_InsertSinseiInfoSk.
            stbSQL.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            stbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            ' SETVALUE5 of the new row is always '1'. The subquery below reads SETVALUE5 from an
            ' earlier application row of the same certification.
            stbSQL.AppendLine(" , '1' ")
            If Not bJukyuSinsei Then
                '就学時健診以外の申請は、処分により停止している可能性がある。
                '停止している場合は、同一、手帳の開始日、期間区分（手帳期間区分を算出する）、過算区分(2,3,4,5)の
                '開始の過算額、過算回数、過算月数を申請情報にセット
                stbSQL.AppendLine(" , (SELECT SETVALUE5 AS SETVALUE5_LAST ")
                ' SETVALUE6 takes SETVALUE5 from the T_SHINSEIINFO row whose SERIAL_NUMBER equals
                ' the highest T_JKSDAITYO_SYUNYU serial matching the certification, START_YM's
                ' year, the period from funcGetKikanKbn and KASAN_KBN 2 to 5. If no income row
                ' matches, max yields NULL, no application row matches, and SETVALUE6 becomes
                ' NULL.
                stbSQL.AppendLine("   FROM T_SHINSEIINFO  ")
                stbSQL.AppendLine("   WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
                stbSQL.AppendLine("   AND SERIAL_NUMBER = ")
                stbSQL.AppendLine("     (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX  ")
                stbSQL.AppendLine("      FROM   T_JKSDAITYO_SYUNYU    ")
                stbSQL.AppendLine("      WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
                ' The year and period are derived from START_YM through funcDate2year and
                ' funcGetKikanKbn and compared as quoted text.
                stbSQL.AppendLine("         AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow("START_YM").ToString())) & "' ")
                stbSQL.AppendLine("         AND KIKAN_KBN = '" & funcGetKikanKbn(CDate(dtRow("START_YM"))) & "' ")
                stbSQL.AppendLine("         AND (")
                stbSQL.AppendLine("              KASAN_KBN = '2' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '3' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '4' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '5' ")
                stbSQL.AppendLine("         ) ")
                stbSQL.AppendLine("      ) ")
                stbSQL.AppendLine("   ) ")
                ' SETVALUE7 stores that same highest income serial, filtered by year, period and
                ' KASAN_KBN 2 to 5, or NULL when none exists. It is the key the SETVALUE6 lookup
                ' used.
                stbSQL.AppendLine(" , (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX  ")
                stbSQL.AppendLine("      FROM   T_JKSDAITYO_SYUNYU    ")
                stbSQL.AppendLine("      WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
                stbSQL.AppendLine("         AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow("START_YM").ToString())) & "' ")
                stbSQL.AppendLine("         AND KIKAN_KBN = '" & funcGetKikanKbn(CDate(dtRow("START_YM"))) & "' ")
                stbSQL.AppendLine("         AND (")
                stbSQL.AppendLine("              KASAN_KBN = '2' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '3' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '4' ")
                stbSQL.AppendLine("           OR KASAN_KBN = '5' ")
                stbSQL.AppendLine("         ) ")
                stbSQL.AppendLine("   ) ")
                ' SETVALUE8 drops the period condition, so it is the highest such serial over the
                ' whole year. For example, with serial 4 in one period and 6 in another, SETVALUE7
                ' is 4 or 6 depending on START_YM's period, while SETVALUE8 is 6.
                stbSQL.AppendLine(" , (SELECT max( SERIAL_NUMBER ) AS SERIAL_MAX ")
                stbSQL.AppendLine("    FROM   T_JKSDAITYO_SYUNYU   ")
                stbSQL.AppendLine("    WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
                stbSQL.AppendLine("       AND TARGET_YEAR = '" & funcDate2year(CDate(dtRow("START_YM").ToString())) & "' ")
                stbSQL.AppendLine("       AND (")
                stbSQL.AppendLine("            KASAN_KBN = '2' ")
                stbSQL.AppendLine("         OR KASAN_KBN = '3' ")
                stbSQL.AppendLine("         OR KASAN_KBN = '4' ")
                stbSQL.AppendLine("         OR KASAN_KBN = '5' ")
                stbSQL.AppendLine("       ) ")
                stbSQL.AppendLine("   )")
            End If
            ' The four audit values come after the optional subqueries, matching the audit columns
            ' listed after the optional SETVALUE6 to SETVALUE8 columns.
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(_strUserID) & "' ")
            stbSQL.AppendLine(" ) ")

            Return stbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Function
#End Region

End Class
