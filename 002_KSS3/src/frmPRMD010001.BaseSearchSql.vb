Imports System.Text
Imports GrapeCity.ActiveReports.Export.Excel.Section


Partial Public Class frmPRMD010001
	Inherits System.Windows.Forms.Form

#Region "メンバー変数"
#End Region

#Region "SQL作成"
	''' <summary>
	''' (SQL作成)受給対象者団体SQL作成
	''' </summary>
	''' <param name="p_drRow">qekg084データセット</param>
	''' <returns>SQL文</returns>
	Private Function CreateSQL_InsertGroupInfo(ByVal p_drRow As DataRow) As String

		' Builds a single INSERT into T_GROUP_INFO from one DataRow. The column list and the
		' VALUES list are written in the same order and must stay aligned one-to-one, 19 entries
		' each, so a new column has to be added at the same position in both lists.
		Try
			Dim sb As New StringBuilder

			sb.AppendLine("")
			sb.AppendLine("INSERT INTO T_GROUP_INFO ")
			sb.AppendLine("(")
			sb.AppendLine("   CERTIFICATION_ID ")
			sb.AppendLine(" , GROUP_ID ")
			sb.AppendLine(" , CREATE_DATE ")
			sb.AppendLine(" , CREATE_USER_ID ")
			sb.AppendLine(" , UPDATE_DATE ")
			sb.AppendLine(" , UPDATE_USER_ID ")
			sb.AppendLine(" , DELETE_FLG ")
			sb.AppendLine(" , GROUP_NAME ")
			sb.AppendLine(" , UNITS ")
			sb.AppendLine(" , START_YM ")
			sb.AppendLine(" , REGISTER_KIKAN ")
			sb.AppendLine(" , CREDIT_REGISTER_UNITS ")
			sb.AppendLine(" , PLAN_BASE_AMOUNT ")
			sb.AppendLine(" , FEES ")
			sb.AppendLine(" , REDUCE_MONTH ")
			sb.AppendLine(" , YEAR_UNITS_KIKANSTART ")
			sb.AppendLine(" , YEAR_UNITS_KIKANEND ")
			sb.AppendLine(" , RUISEKI_UNITS ")
			sb.AppendLine(" , BIKOU ")
			sb.AppendLine(" ) ")
			sb.AppendLine("VALUES ")
			sb.AppendLine(" ( ")
			' Text values are passed through clsDBCommon.RpKg and then wrapped in single quotes
			' here. Numeric values from clsCommon.funcCnvToDBData are appended without quotes, so
			' that helper's output goes into the statement as it stands. Reading a column the
			' DataRow lacks raises an ArgumentException, which the Catch rethrows to the caller.
			sb.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("GROUP_ID")))
			' SQLite's datetime('now','localtime') stamps both the creation and update times from
			' the database's local clock. The current user from clsDefine._strUserID fills both
			' user columns, so a freshly inserted row has identical create and update audit
			' values.
			sb.AppendLine(" ,  datetime('now' , 'localtime') ")
			sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
			sb.AppendLine(" ,  datetime('now' , 'localtime') ")
			sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
			' New rows are always written with DELETE_FLG 0.
			sb.AppendLine(" ,0 ")
			sb.AppendLine(" ,'" & clsDBCommon.RpKg(p_drRow("GROUP_NAME")) & "' ")
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("UNITS")))
			' Date-like columns go through clsCommon.funcCnvDateToDBDate on the string form of the
			' field, and its result is appended without extra quotes.
			sb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("START_YM").ToString) & "")
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REGISTER_KIKAN")))
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS")))
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PLAN_BASE_AMOUNT")))
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES")))
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_MONTH")))
			sb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANSTART").ToString) & "")
			sb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANEND").ToString) & "")
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("RUISEKI_UNITS")))
			sb.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU")) & "' ")
			sb.AppendLine(" ) ")

			Return sb.ToString()
		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' (SQL作成)受給対象者団体各年度単位数SQL作成
	''' </summary>
	''' <param name="p_drRow">qekg084データセット</param>
	''' <returns>SQL文</returns>
	Private Function CreateSQL_InsertJksDaityo_Tanni(ByVal p_drRow As DataRow) As String

		' Builds an INSERT for T_JKSDAITYO_UNITS with eight fixed columns, thirty-six monthly
		' columns and BIKOU, 45 columns in all. The column loop and the value loop must emit their
		' entries in the same order.
		Try
			Dim sb As New StringBuilder
			Dim intCnt As Integer

			sb.AppendLine("")
			sb.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
			sb.AppendLine("(")
			sb.AppendLine("   CERTIFICATION_ID ")
			sb.AppendLine(" , GROUP_ID ")
			sb.AppendLine(" , TARGET_YEAR ")
			sb.AppendLine(" , CREATE_DATE ")
			sb.AppendLine(" , CREATE_USER_ID ")
			sb.AppendLine(" , UPDATE_DATE ")
			sb.AppendLine(" , UPDATE_USER_ID ")
			sb.AppendLine(" , DELETE_FLG ")
			' For each month index from 1 to 12, the three columns FEES_AMOUNT_n, REDUCE_AMOUNT_n
			' and PAY_AMOUNT_n are listed together. For example, n=1 gives FEES_AMOUNT_1,
			' REDUCE_AMOUNT_1, PAY_AMOUNT_1, then n=2 follows, and so on up to 12.
			For intCnt = 1 To 12
				sb.AppendLine(" , FEES_AMOUNT_" & intCnt.ToString)
				sb.AppendLine(" , REDUCE_AMOUNT_" & intCnt.ToString)
				sb.AppendLine(" , PAY_AMOUNT_" & intCnt.ToString)
			Next
			sb.AppendLine(" , BIKOU ")
			sb.AppendLine(" ) ")
			sb.AppendLine("VALUES ")
			sb.AppendLine(" ( ")
			sb.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
			sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("GROUP_ID")))
			' TARGET_YEAR is written as a quoted text value, not through the numeric helper.
			sb.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR")) & "' ")
			sb.AppendLine(" ,  datetime('now' , 'localtime') ")
			sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
			sb.AppendLine(" ,  datetime('now' , 'localtime') ")
			sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
			sb.AppendLine(" ,0 ")
			' This loop mirrors the column loop above, reading the same-named fields from the
			' DataRow in the same FEES, REDUCE, PAY order for each month. The DataRow must
			' therefore contain all 36 of those columns.
			For intCnt = 1 To 12
				sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & intCnt.ToString)))
				sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & intCnt.ToString)))
				sb.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & intCnt.ToString)))
			Next
			sb.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")
			sb.AppendLine(" ) ")

			Return sb.ToString()
		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' (SQL作成)設置者インタフェース設置者データ更新用SQL
	''' </summary>
	''' <param name="p_objData">設置者データ</param>
	Private Function CreateSQL_SclSettisyaUpdate(ByRef p_objData As Object) As String

		' p_objData is typed Object, so each member such as strSettisyaName is bound late, at run
		' time. An object lacking one of these members raises MissingMemberException while the
		' statement is being built, not at compile time.
		Dim SQL As New StringBuilder

		Try
			SQL.AppendLine(" UPDATE  M_SCL_SETTISYA ")
			SQL.AppendLine(" SET     SETTISYA_NAME   = '" & clsDBCommon.RpKg(p_objData.strSettisyaName) & "'")
			SQL.AppendLine("  ,      DAIHYO_YAKU     = '" & clsDBCommon.RpKg(p_objData.strSettisyaDaihyoYaku) & "'")
			SQL.AppendLine("  ,      DAIHYO_NAME     = '" & clsDBCommon.RpKg(p_objData.strSettisyaDaihyoName) & "'")
			SQL.AppendLine("  ,      POST_NUMBER     = '" & clsDBCommon.RpKg(p_objData.strSettisyaPostNumber) & "'")
			SQL.AppendLine("  ,      ADDRESS1        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress1) & "'")
			SQL.AppendLine("  ,      ADDRESS2        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress2) & "'")
			SQL.AppendLine("  ,      ADDRESS3        = '" & clsDBCommon.RpKg(p_objData.strSettisyaAddress3) & "'")
			' The row is matched on TDFK_ID, SETTISYA_KBN and SETTISYA_ID, all taken from the same
			' object. If no row matches, the UPDATE affects zero rows and raises no error.
			SQL.AppendLine(" WHERE   TDFK_ID         = '" & clsDBCommon.RpKg(p_objData.strSettisyaTdkfId) & "'")
			SQL.AppendLine(" AND     SETTISYA_KBN    = '" & clsDBCommon.RpKg(p_objData.strSettisyaKbn) & "'")
			SQL.AppendLine(" AND     SETTISYA_ID     = '" & clsDBCommon.RpKg(p_objData.strSettisyaId) & "'")

			Return SQL.ToString

		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' (SQL作成)学校インタフェース学校マスタ更新SQL
	''' </summary>
	Private Function CreateSQL_SchoolUpdate(ByRef p_objData As Object) As String

		' Like the settisya update, this reads members from a late-bound object. Its WHERE key has
		' four parts, TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE, and all of them must match for a
		' row to change.
		Dim SQL As New StringBuilder

		Try
			SQL.AppendLine("UPDATE M_SCHOOL ")
			SQL.AppendLine("SET     SCHOOL_NAME  = '" & clsDBCommon.RpKg(p_objData.strSchoolName) & "'")
			SQL.AppendLine(" ,      SETTISYA_KBN = '" & clsDBCommon.RpKg(p_objData.strSchoolSettisyaKbn) & "'")
			SQL.AppendLine(" ,      SETTISYA_ID  = '" & clsDBCommon.RpKg(p_objData.strSchoolSettisyaId) & "'")
			SQL.AppendLine(" ,      YAKUSYOKU    = '" & clsDBCommon.RpKg(p_objData.strSchoolDaihyoYaku) & "'")
			SQL.AppendLine(" ,      DAIHYOSYA    = '" & clsDBCommon.RpKg(p_objData.strSchoolDaihyoName) & "'")
			SQL.AppendLine(" ,      ADDRESS1     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress1) & "'")
			SQL.AppendLine(" ,      ADDRESS2     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress2) & "'")
			SQL.AppendLine(" ,      ADDRESS3     = '" & clsDBCommon.RpKg(p_objData.strSchoolAddress3) & "'")
			' MONTH_FEES and UNIT_FEES are numeric and go through clsCommon.funcCnvToDBData
			' unquoted, unlike the text columns around them.
			SQL.AppendLine(" ,      MONTH_FEES   = " & clsCommon.funcCnvToDBData(p_objData.strSchoolMonthFees))
			SQL.AppendLine(" ,      UNIT_FEES    = " & clsCommon.funcCnvToDBData(p_objData.strSchoolUnitFees))
			SQL.AppendLine(" ,      SCHOOL_INJI  = '" & clsDBCommon.RpKg(p_objData.strSchoolInji) & "'")
			SQL.AppendLine(" WHERE  TDFK_ID      = '" & clsDBCommon.RpKg(p_objData.strSchoolTdkfId) & "'")
			SQL.AppendLine(" AND    SCHOOL_SYU   = '" & clsDBCommon.RpKg(p_objData.strSchoolSyu) & "'")
			SQL.AppendLine(" AND    SCHOOL_ID    = '" & clsDBCommon.RpKg(p_objData.strSchoolId) & "'")
			SQL.AppendLine(" AND    COURSE       = '" & clsDBCommon.RpKg(p_objData.strSchoolCourse) & "'")

			Return SQL.ToString

		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' (SQL作成)	実績報告関係データファイル出力
	''' </summary>
	Private Function CreateSQL_UpdateShinseiInfo_FileOut(ByVal p_drRow As DataRow) As String

		' Only SETVALUE9 and SETVALUE10 are changed. Their values come from the form's controls
		' rather than from p_drRow, which supplies only the CERTIFICATION_ID and SERIAL_NUMBER
		' key.
		Try
			Dim sb As New StringBuilder

			'申請管理
			sb.AppendLine("UPDATE T_SHINSEIINFO ")
			sb.AppendLine(" SET ")
			' CDate parses the date picker's text and Format writes it as yyyy/MM/dd, padding a
			' single-digit month or day to two digits. Text that CDate cannot parse raises
			' InvalidCastException, which is rethrown.
			sb.AppendLine("     SETVALUE9           = '" & Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd") & "' ")
			sb.AppendLine("   , SETVALUE10          = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
			sb.AppendLine(" ")
			sb.AppendLine(" WHERE ")
			sb.AppendLine("     CERTIFICATION_ID    = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
			sb.AppendLine(" AND SERIAL_NUMBER       = '" & clsDBCommon.RpKg(p_drRow("SERIAL_NUMBER")) & "' ")

			Return sb.ToString

		Catch ex As Exception
			Throw ex
		End Try

	End Function


	''' <summary>
	''' (SQL作成)受給対象者団体基本表抽出
	''' </summary>
	''' <param name="p_intDispMode">画面表示モード</param>
	''' <param name="p_strCertificationIdList">認定ＩＤ</param>
	''' <returns>SQL文</returns>
	Private Function CreateSQL_SelectJksDaityo_Base(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

		' Three modes add filters. eCsvIn selects by the given certification IDs, while eDecide
		' and eDisp join T_SHINSEIINFO and T_STATE_MANAGE and filter on the school context held in
		' clsDefine. Any other mode value adds no join and no WHERE, so every T_JKSDAITYO_BASE row
		' is returned.
		Try
			Dim sb As New StringBuilder
			sb.AppendLine("SELECT ")
			sb.AppendLine("     T_JKSDAITYO_BASE.* ")
			' SQLite's ROWID is returned as ROW_ID alongside every base column.
			sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
			' Concatenating the integer 1 between quotes yields the constant text '1' as a STATUS
			' column on every row.
			sb.AppendLine("    ,'" & 1 & "' AS STATUS ")
			sb.AppendLine("FROM ")
			sb.AppendLine("     T_JKSDAITYO_BASE ")

			' The joins are added only for the two modes whose WHERE clauses reference
			' T_STATE_MANAGE and T_SHINSEIINFO; the eCsvIn WHERE uses only T_JKSDAITYO_BASE.
			' Because these are inner joins, a base row is returned only when it has both a
			' matching application row and a matching state row.
			If p_intDispMode = enDispMode.eDecide OrElse _
				p_intDispMode = enDispMode.eDisp Then

				sb.AppendLine(" ")
				sb.AppendLine("INNER JOIN ")
				sb.AppendLine("     T_SHINSEIINFO ")
				sb.AppendLine(" ON ")
				sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

				sb.AppendLine(" ")
				sb.AppendLine("INNER JOIN ")
				sb.AppendLine("     T_STATE_MANAGE ")
				sb.AppendLine(" ON ")
				sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")

			End If

			If p_intDispMode = enDispMode.eCsvIn Then
				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				' p_strCertificationIdList is inserted as it stands, without RpKg or quoting. The
				' caller must pass a list already written as SQL literals; for example, 'A','B'
				' produces IN ('A','B').
				sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

			ElseIf p_intDispMode = enDispMode.eDecide Then

				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
				' eDecide differs from eDisp only by this line, which narrows the result to the
				' state record whose SERIAL_NUMBER equals g_intStateSerialNo, compared as quoted
				' text.
				sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
				' Both joined modes keep only applications with APPLY_KUBUN '06' and STATUS '2'.
				sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
				sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

			ElseIf p_intDispMode = enDispMode.eDisp Then
				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
				sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
				sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")

			End If

			' Every mode sorts by CERTIFICATION_ID, so callers receive rows in certification
			' order.
			sb.AppendLine("ORDER BY ")
			sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

			Return sb.ToString()

		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' (SQL作成)受給対象者団体ステータス表抽出
	''' </summary>
	''' <param name="p_intDispMode">画面表示モード</param>
	''' <param name="p_strCertificationIdList">認定ＩＤ</param>
	''' <returns>SQL文</returns>
	Private Function CreateSQL_SelectJksDaityo_State(ByVal p_intDispMode As Integer, Optional ByVal p_strCertificationIdList As String = "") As String

		' Uses the same modes, joins and filters as CreateSQL_SelectJksDaityo_Base. A change to
		' either method's WHERE clauses must be mirrored in the other so that both result sets
		' cover the same certifications.
		Try
			Dim sb As New StringBuilder
			sb.AppendLine("SELECT ")
			sb.AppendLine("     T_JKSDAITYO_STATE.* ")
			' ROW_ID comes from T_JKSDAITYO_BASE, not from the state table, so it equals the
			' ROW_ID the base query returns for the same certification.
			sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
			sb.AppendLine("FROM ")
			sb.AppendLine("     T_JKSDAITYO_BASE ")

			If p_intDispMode = enDispMode.eDecide OrElse _
				p_intDispMode = enDispMode.eDisp Then

				sb.AppendLine(" ")
				sb.AppendLine("INNER JOIN ")
				sb.AppendLine("     T_SHINSEIINFO ")
				sb.AppendLine(" ON ")
				sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")

				sb.AppendLine(" ")
				sb.AppendLine("INNER JOIN ")
				sb.AppendLine("     T_STATE_MANAGE ")
				sb.AppendLine(" ON ")
				sb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")

			End If

			' The LEFT JOIN keeps a base row even when it has no T_JKSDAITYO_STATE rows; such a
			' row appears once, with all T_JKSDAITYO_STATE columns null. A certification with
			' three state rows appears three times.
			sb.AppendLine(" ")
			sb.AppendLine("LEFT JOIN ")
			sb.AppendLine("     T_JKSDAITYO_STATE ")
			sb.AppendLine(" ON ")
			sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

			If p_intDispMode = enDispMode.eCsvIn Then
				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")

			ElseIf p_intDispMode = enDispMode.eDecide Then

				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				sb.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
				sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
				sb.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")

			ElseIf p_intDispMode = enDispMode.eDisp Then
				sb.AppendLine(" ")
				sb.AppendLine("WHERE ")
				sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
				sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString & "'")
				sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
				sb.AppendLine(" AND T_SHINSEIINFO.STATUS        = '2'")

			End If

			' Ordering by certification and then TARGET_YEAR keeps each certification's yearly
			' state rows together, in year order.
			sb.AppendLine("ORDER BY ")
			sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR")

			Return sb.ToString()

		Catch ex As Exception
			Throw ex
		End Try

	End Function

#End Region

End Class
