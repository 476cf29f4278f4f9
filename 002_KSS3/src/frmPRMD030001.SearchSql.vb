Option Strict On
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form


#Region "メンバー変数"

#End Region

#Region "プライベート関数"

    ''' <summary>受給資格審査（次世代法人）のSELECT(基本情報)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Detail(ByVal p_intDispMode As Integer,
                                                     Optional ByVal p_strCertificationIdList As String _
                                                    = "") As String

        ' Builds and returns SELECT text only and executes nothing. The query always starts from
        ' T_JKSDAITYO_BASE. It adds the T_SHINSEIINFO and T_STATE_MANAGE joins only in eDecide and
        ' eDisp, left joins the detail rows, and then picks a WHERE clause by mode. Any other
        ' mode, eDefault included, gets neither the inner joins nor a WHERE clause, so every base
        ' row is selected.
        Try

            ' AppendLine ends each fragment with a line break, so two fragments never run together
            ' even where one has no trailing space. The lone " " fragments add only whitespace
            ' lines.
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            ' ROW_ID is the row identifier of the base row, not of the detail row, so all detail
            ' rows of one certification carry the same ROW_ID. The alias matches the Decimal
            ' ROW_ID column that InitMakeTable adds to every dataset table.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.11.13 #3340
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
                'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
                strSQL.AppendLine(" ")
                ' These inner joins drop any base row that has no application row, or whose
                ' application points to no state management row. A certification whose application
                ' rows pass the WHERE clause twice has each of its rows returned twice.
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' The state management row is reached through the application's
                ' SCHOOL_SERIAL_NUMBER, not through the certification ID. The T_STATE_MANAGE
                ' conditions below therefore select applications by the state management record
                ' they point to.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine(" ")
            ' LEFT JOIN keeps a base row that has no detail row. Its detail columns come back
            ' null, while ROW_ID is still filled from the base row.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            ' eCsvIn filters on certification ID alone. T_SHINSEIINFO and T_STATE_MANAGE are not
            ' joined in this mode, so no condition on them may be added here.
            If p_intDispMode = enDispMode.eCsvIn Then   '単票


                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The list is inserted verbatim between the parentheses, so the caller must pass
                ' it comma-separated with its quotes already in place. For example, "'A01','A02'"
                ' gives IN ('A01','A02'). The default "" produces the text IN ().
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then   '一覧（理由入力で処理済を処理対象にするため）

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                ' eDecide narrows the rows to one state management record: the school keys and
                ' processing year from clsDefine, plus SERIAL_NUMBER equal to whatever
                ' g_intStateSerialNo holds when this text is built.
                strSQL.AppendLine("WHERE ")
                ' Every value is written as literal text inside single quotes, the numeric year
                ' and serial number included. For example, a year of 27 and a serial number of 12
                ' give TARGET_YEAR = '27' and SERIAL_NUMBER = '12'.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                ' The year is an Integer turned into text by ToString, so no leading zero is
                ' added. A year of 7 becomes '7', not '07'.
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                ' Only application rows with APPLY_KUBUN '03' and STATUS '2' survive. Other
                ' application rows of the same certification therefore do not multiply the joined
                ' rows.
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                ' eDisp uses the same conditions as eDecide without the SERIAL_NUMBER test. It
                ' returns rows for every state management record of this school, course and
                ' processing year.
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                    'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                        'MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine("ORDER BY ")
            ' Rows arrive grouped by certification ID and, within one certification, ordered by
            ' the detail row's TARGET_YEAR.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_DETAIL.TARGET_YEAR")

            ' Assigning to the function name sets the return value, which the caller receives once
            ' End Try is passed.
            CreateSQL_SelectJksDaityo_Detail = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(基本情報:廃止)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Teishi(ByVal p_intDispMode As Integer,
                                                     Optional ByVal p_strCertificationIdList As String _
                                                    = "") As String

        ' This query has the same shape as the detail query, but T_JKSDAITYO_TEISHI is joined with
        ' INNER JOIN. Only certifications that have at least one TEISHI row are returned, and a
        ' certification without one yields no row at all.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            ' ROW_ID again comes from the base row, so every TEISHI row of one certification
            ' shares it.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.11.13 #3340
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
                'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                ' In eDecide and eDisp these joins limit the TEISHI rows to certifications with an
                ' application row that passes the WHERE clause below.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' The link runs through SCHOOL_SERIAL_NUMBER, as in the detail query. The state
                ' management conditions below act on this joined row.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            ' This fragment has no " " line before it. The line break left by the previous
            ' AppendLine still keeps INNER JOIN apart from the preceding text.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI ")
            strSQL.AppendLine(" ON ")
            ' Because this is an inner join, a base row with no TEISHI row is dropped, unlike the
            ' LEFT JOIN used for the detail and KASAN rows.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then   '単票

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The list is spliced in verbatim, so its quoting rules are the same as in the
                ' detail query. An empty list gives IN ().
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then   '一覧（理由入力で処理済を処理対象にするため）

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDecide keys on the school, the year and the single record numbered
                ' g_intStateSerialNo, so only the rows tied to that record come back.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                ' CStr turns the Integer serial number into plain digits. A value of 12 gives
                ' SERIAL_NUMBER = '12'.
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDisp drops the serial number test and lists TEISHI rows for every state
                ' management record of the school and year.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                    'MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine("ORDER BY ")
            ' TEISHI rows are ordered by certification, then by their own TARGET_YEAR.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_TEISHI.TARGET_YEAR")

            ' The text returned is the whole statement. This function never runs it.
            CreateSQL_SelectJksDaityo_Teishi = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(基本情報:加算)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Kasan(ByVal p_intDispMode As Integer,
                                                     Optional ByVal p_strCertificationIdList As String _
                                                    = "") As String

        ' This query has the same shape as the detail query, with T_JKSDAITYO_KASAN left joined.
        ' Every base row that passes the mode's conditions appears, with null KASAN columns where
        ' none exists.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_KASAN.* ")
            ' ROW_ID is taken from the base row, so it is shared by all KASAN rows of a
            ' certification and is still set when the KASAN columns are null.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.11.13 #3340
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
                'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                ' The inner joins exist only in eDecide and eDisp. eCsvIn reads base rows directly
                ' by ID.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' The state management link uses SCHOOL_SERIAL_NUMBER of the application, as in
                ' the other queries.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine(" ")
            strSQL.AppendLine("LEFT JOIN ")
            ' LEFT JOIN keeps base rows that have no KASAN row.
            strSQL.AppendLine("     T_JKSDAITYO_KASAN ")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then   '単票

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The caller's ID list is inserted as written. For example, "'A01'" gives IN
                ' ('A01').
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then   '一覧（理由入力で処理済を処理対象にするため）

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDecide narrows the rows to the school, the processing year and the current
                ' g_intStateSerialNo.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                ' Here the rows are tied to the state management record whose number
                ' g_intStateSerialNo holds at build time.
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                ' eDisp uses the school and year conditions only, so every state management record
                ' of the year is included.
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                    'MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine("ORDER BY ")
            ' KASAN rows are ordered by certification ID, then by their TARGET_YEAR.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Kasan = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(申請情報)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo(ByVal p_intDispMode As Integer,
                                                Optional ByVal p_strCertificationIdList As String _
                                               = "") As String

        ' Both the column list and the joins depend on the mode. eCsvIn reads only the
        ' certification ID and ROW_ID from the base table, while eDecide and eDisp read every
        ' T_SHINSEIINFO column through the two inner joins.
        Try

            Dim strSQL As New System.Text.StringBuilder

            If p_intDispMode = enDispMode.eCsvIn Then   '単票
                ' In eCsvIn there is one row per base row in the ID list, whether or not that
                ' certification has any application row.
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            ElseIf p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '再送の起案一覧、起案書出力にT_SHINSEIINFOが必要のためJOIN。
                '起案出力日は更新されているので、申請回数、起案書ステータスがT_SHINSEIINFOに反映されている。
                strSQL.AppendLine("SELECT ")
                ' T_SHINSEIINFO.* yields one row per application row that passes the WHERE clause,
                ' so a certification can appear more than once.
                strSQL.AppendLine("     T_SHINSEIINFO.* ")
                strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                ' Joining on certification ID ties each application to its base row. The second
                ' join then reaches its state management record.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' Only application rows whose SCHOOL_SERIAL_NUMBER matches a state management
                ' record are kept.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            ' This chain repeats the mode tests of the column chain above, and the two must change
            ' together. A WHERE clause that names T_STATE_MANAGE is valid only where the joins
            ' above were added.
            If p_intDispMode = enDispMode.eCsvIn Then   '単票
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The ID list is spliced in verbatim. "'A01','A02'" gives IN ('A01','A02').
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                ' eDecide keeps the applications of one state management record: the school keys,
                ' the year and the serial number below.
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                ' The serial number is whatever g_intStateSerialNo holds when this text is built.
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                ' eDisp keeps the applications of every state management record for the school and
                ' year.
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                    'MOD 2015.09.14 #3177

            End If

            ' eDisp orders by state management SERIAL_NUMBER first. Applications come grouped by
            ' record, each group in certification ID order. For example, serials 3 and 5 list all
            ' applications of record 3 before those of record 5. Other modes order by
            ' certification ID only.
            If p_intDispMode = enDispMode.eDisp Then
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID")
            Else
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            End If


            ' The ORDER BY is the last fragment appended, so the text ends there.
            CreateSQL_SelectShinseiInfo = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(申請時金額情報)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_BefKingaku(ByVal p_intDispMode As Integer,
                                                            Optional ByVal p_strCertificationIdList As String _
                                                           = "") As String

        ' Both parameters are ignored here. The joins and the WHERE clause are the same in every
        ' mode and always include SERIAL_NUMBER = g_intStateSerialNo, so the result covers one
        ' state management record even in eDisp.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU.* ")
            ' ROW_ID is the base row's identifier, shared by every earlier-amount row of that
            ' certification.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
            '#2688 週初リリース対象  一覧の申請済が選択されないのを修正対応
            'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
            'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
            strSQL.AppendLine(" ")
            ' The joins are unconditional: a certification with no qualifying application, state
            ' management row or earlier-amount row gives no row.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_SHINSEIINFO ")
            strSQL.AppendLine(" ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

            strSQL.AppendLine(" ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_STATE_MANAGE ")
            '2015.12.9 #3426
            strSQL.AppendLine(" ON ")
            ' The state management record is reached through the application's
            ' SCHOOL_SERIAL_NUMBER, as in the other queries.
            strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")

            strSQL.AppendLine(" ")
            strSQL.AppendLine("INNER JOIN ")
            ' Each application row is matched with the earlier-amount rows that share its
            ' certification ID and its SERIAL_NUMBER.
            strSQL.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU ")
            strSQL.AppendLine(" ON ")

            '2015.12.9 #3426
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            ' These are the two key values that setShinseiInfo_BefKingaku writes into each new
            ' row, CERTIFICATION_ID and SERIAL_NUMBER. A row written there is found here only
            ' through an application carrying the same serial number.
            strSQL.AppendLine(" AND T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER ")
            'END MOD 2015.09.14 #3177

            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            ' The school keys and the processing year are quoted literals from clsDefine, as in
            ' the other queries.
            strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
            '2015.12.7 #3406
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
            strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
            ' Unlike the other queries, the serial number test applies in every mode.
            strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
            strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
            strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177

            strSQL.AppendLine("ORDER BY ")
            ' Rows are ordered by certification ID only, so rows of one certification keep no
            ' defined order among themselves.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            CreateSQL_SelectShinseiInfo_BefKingaku = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(グループ情報)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectGroupInfo(ByVal p_intDispMode As Integer,
                                               Optional ByVal p_strCertificationIdList As String _
                                              = "") As String

        ' This query has the same shape as the detail query, with T_GROUP_INFO inner joined. Only
        ' certifications that have at least one group row are returned, with one row per group
        ' row.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_GROUP_INFO.* ")
            ' ROW_ID comes from the base row, so every group row of a certification carries the
            ' same value.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.11.13 #3340
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
                'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                ' The application and state management joins appear only in eDecide and eDisp,
                ' where the WHERE clause needs them.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' The link to state management runs through SCHOOL_SERIAL_NUMBER of the
                ' application.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine(" ")
            ' This fragment has no trailing space, but the line break from AppendLine separates it
            ' from the table name.
            strSQL.AppendLine("INNER JOIN")
            strSQL.AppendLine("     T_GROUP_INFO ")
            strSQL.AppendLine(" ON ")
            ' Because this is an inner join, a certification with no group row drops out of the
            ' result.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then   '単票

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The caller's ID list is spliced into IN (...) exactly as given. An empty list
                ' gives IN ().
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then   '一覧（理由入力で処理済を処理対象にするため）

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDecide restricts the rows to the school, the year and the single state
                ' management record numbered g_intStateSerialNo.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                ' CStr of the Integer serial number gives digits only. A value of 12 gives '12'.
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDisp has no serial number test and covers every state management record of the
                ' school and year.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                    'MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine("ORDER BY ")
            ' Group rows are ordered by certification ID, then by GROUP_ID.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")

            CreateSQL_SelectGroupInfo = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>受給資格審査（次世代法人）のSELECT(単位時間情報)</summary>
    ''' <param name="p_intDispMode">処理モード（1:単票、2:一覧 (申請状態管理)</param>
    ''' <param name="p_strCertificationIdList">対象 認定ID一覧</param>
    ''' <returns>選択SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Tanni(ByVal p_intDispMode As Integer,
                                                    Optional ByVal p_strCertificationIdList As String _
                                                   = "") As String

        ' This query has the same shape as the detail query, with T_JKSDAITYO_UNITS left joined. A
        ' base row with no UNITS row still appears once, with null UNITS columns.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_UNITS.* ")
            ' ROW_ID is taken from the base row, so it is present even when the UNITS columns are
            ' null.
            strSQL.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")

            'MOD 2015.11.13 #3340
            If p_intDispMode = enDispMode.eDecide _
            OrElse p_intDispMode = enDispMode.eDisp Then

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                'SELECT対象のT_STATE_MANAGEがあるレコードを抽出する。
                'SELECT対象のT_SHINSEIINFO（申請区分が起案(03)かつ申請状態が申請済(2)）のレコードがあるデータとする。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_SHINSEIINFO ")
                strSQL.AppendLine(" ON ")
                ' In eDecide and eDisp, certifications without a qualifying application row are
                ' removed by these joins before the UNITS rows are attached.
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

                strSQL.AppendLine(" ")
                strSQL.AppendLine("INNER JOIN ")
                strSQL.AppendLine("     T_STATE_MANAGE ")
                '2015.12.9 #3426
                strSQL.AppendLine(" ON ")
                ' The state management row is found through the application's
                ' SCHOOL_SERIAL_NUMBER.
                strSQL.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
                'END MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine(" ")
            ' The fragment has no trailing space, and the following line break keeps it apart from
            ' the table name.
            strSQL.AppendLine("LEFT JOIN")
            strSQL.AppendLine("     T_JKSDAITYO_UNITS ")
            strSQL.AppendLine(" ON ")
            ' LEFT JOIN on certification ID keeps base rows that have no UNITS row.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then   '単票

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' The ID list is inserted verbatim. "'A01'" gives IN ('A01').
                strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" + p_strCertificationIdList + ")")

            ElseIf p_intDispMode = enDispMode.eDecide Then   '一覧（理由入力で処理済を処理対象にするため）

                'MOD 2015.09.14 #3177_【KSS】再送起案（未済）と（済）が1枚の起案書で出力されている（障害要望一覧No22の不具合の再度の確認）
                '申請状態管理テーブルのシリアル番号は一覧の単票No.を表し、認定ID、申請回数、起案書ステータス、理由入力者 ”は一覧のデータを表す。

                '指定された条件（判定項目フラグ#06）
                '（学校マスタから）都道府県ID、学校種、学校ID、課程、処理年度 を指定する。
                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDecide keeps the rows tied to the school, the year and the current
                ' g_intStateSerialNo.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString() + "'")		'ADD 2015.11.30 #3426
                ' The serial number is read when the text is built, so a later change to
                ' g_intStateSerialNo does not affect a string already returned.
                strSQL.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")	                'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '03'")	                                            'ADD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")	                                                'ADD 2015.09.14 #3177
                'END MOD 2015.09.14 #3177

            ElseIf p_intDispMode = enDispMode.eDisp Then   '一括

                strSQL.AppendLine(" ")
                strSQL.AppendLine("WHERE ")
                ' eDisp uses the school and year only and returns UNITS rows for every state
                ' management record of the year.
                strSQL.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")	'ADD 2015.11.30 #3426
                '2015.12.7 #3406
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                strSQL.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString() + "'")	'ADD 2015.11.30 #3426
                strSQL.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '03'")	                                'MOD 2015.09.14 #3177
                strSQL.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")	                                    'MOD 2015.09.14 #3177

            End If

            strSQL.AppendLine("ORDER BY ")
            ' UNITS rows are ordered by certification, then GROUP_ID, then TARGET_YEAR. The rows
            ' of one group come together, year by year.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_UNITS.GROUP_ID, T_JKSDAITYO_UNITS.TARGET_YEAR")

            ' The returned text is the whole statement, ready for the caller to run against the
            ' school database.
            CreateSQL_SelectJksDaityo_Tanni = strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
