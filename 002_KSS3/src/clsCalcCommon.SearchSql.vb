' Builds SQL text that reads three yearly tables of twelve numbered columns each (state, stop
' flags, addition categories) and the application records table, plus one helper that runs a query
' to fetch a stop notice's period and stop month. Each id-based builder joins fragments with
' StringBuilder.AppendLine, places the certification id between single quotes after passing it
' through clsDBCommon.RpKg, and returns the string without executing it.
' funcGetShikyuuKikanAndTeshiYm is the one member here that opens a database: it fills a DataSet
' with the query from CreateSQL_SelectShinseiInfo_ShikyuuTeishi and copies the first row into its
' ByRef arguments. All members are Shared and keep no state between calls.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SQLite

Partial Public Class clsCalcCommon


#Region "サービス提供停止届が存在する場合、期間と停止月を更新する"
    ''' <summary>
    ''' サービス提供停止届が存在する場合、期間と停止月を更新する
    ''' </summary>
    ''' <param name="p_DBFILE"></param>
    ''' <param name="p_strCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetShikyuuKikanAndTeshiYm(
        ByVal p_DBFILE As String _
        , ByVal p_strCertificationId As String _
        , ByRef p_strShikyuuKikanStart As String _
        , ByRef p_strShikyuuKikanEnd As String _
        , ByRef p_strShikyuuTeishiYm As String
    ) As Boolean

        ' ************************************************************
        ' 機能    : サービス提供停止届が存在する場合、期間と停止月を更新する
        '         : 主に、サービス種類が「自立訓練(生活訓練)、
        '         : 精神対応、認知症対応、注意障害対応、訪問看護」の
        '         :  受給者調査票出力の際の期間処理で使用
        ' 返り値  : True  = 正常、False = 異常
        ' ************************************************************

        Dim RtnSts As Boolean = False
        ' Filled below under the table name T_SHINSEIINFO; the lookups that follow must use that
        ' same name, because Tables with an unknown name returns Nothing and the Rows access would
        ' then fail.
        Dim dsTeishi As New DataSet

        ' The Using block disposes the wrapper even when Fill throws; the Finally also calls Close
        ' explicitly before disposal.
        Using con As New clsDBCommon

            Try
                '' Open
                con.Open(p_DBFILE)

                ' The query returns the row with the highest SERIAL_NUMBER among non-deleted kubun
                ' '02' rows for this id, or no rows when none exist.
                con.Fill(CreateSQL_SelectShinseiInfo_ShikyuuTeishi(p_strCertificationId), dsTeishi, "T_SHINSEIINFO")

                ' With no row, the ByRef arguments keep the values the caller passed in and the
                ' function returns False. False therefore means no matching record; database
                ' errors reach the caller as exceptions, not as False.
                If dsTeishi.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                    ' Only the first row is read. If the latest '02' row has SERIAL_NUMBER 5, its
                    ' SETVALUE becomes the period start, SETVALUE2 the period end and START_YM the
                    ' stop month, each converted with ToString, so a DBNull becomes an empty
                    ' string.
                    Dim drTeishi As DataRow = dsTeishi.Tables("T_SHINSEIINFO").Rows(0)
                    p_strShikyuuKikanStart = drTeishi.Item("SETVALUE").ToString()
                    p_strShikyuuKikanEnd = drTeishi.Item("SETVALUE2").ToString()
                    p_strShikyuuTeishiYm = drTeishi.Item("START_YM").ToString()
                    drTeishi = Nothing
                    RtnSts = True
                End If

            Catch ex As Exception
                ' Rethrows to the caller; the Finally still closes the connection before the
                ' exception leaves the method.
                Throw ex
            Finally
                ' Close
                con.Close()
            End Try
        End Using

        Return RtnSts

    End Function
#End Region

#Region "受給停止期間取得用SQL作成"
    ''' <summary>
    ''' 受給停止期間取得用SQL作成
    ''' </summary>
    ''' <param name="pCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_JKSDatyoStateSearch(ByVal pCertificationId As String) As String

        '''   指定された受給者証基本情報IDの[T_JKSDAITYO_STATE]レコード取得用SQL作成  '''
        Dim strSQL As String

        ' The Catch only rethrows, so the builder either returns the complete SQL text or throws.
        Try
            Dim sb As New StringBuilder

            ' AppendLine ends every fragment with a line break, so keywords and column names stay
            ' separated even where a fragment has no trailing space.
            sb.AppendLine("SELECT ")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine("  ,TARGET_YEAR ")
            ' Twelve numbered JUKYU_STATE columns are read from each TARGET_YEAR row.
            sb.AppendLine("  ,JUKYU_STATE_1 ")
            sb.AppendLine("  ,JUKYU_STATE_2 ")
            sb.AppendLine("  ,JUKYU_STATE_3 ")
            sb.AppendLine("  ,JUKYU_STATE_4 ")
            sb.AppendLine("  ,JUKYU_STATE_5 ")
            sb.AppendLine("  ,JUKYU_STATE_6 ")
            sb.AppendLine("  ,JUKYU_STATE_7 ")
            sb.AppendLine("  ,JUKYU_STATE_8 ")
            sb.AppendLine("  ,JUKYU_STATE_9 ")
            sb.AppendLine("  ,JUKYU_STATE_10 ")
            sb.AppendLine("  ,JUKYU_STATE_11 ")
            sb.AppendLine("  ,JUKYU_STATE_12 ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_STATE ")
            sb.AppendLine("WHERE ")
            ' Rows whose DELETE_FLG is not 0 are left out.
            sb.AppendLine("  DELETE_FLG = 0 ")
            ' The id passes through clsDBCommon.RpKg before it is placed inside the quoted
            ' literal; the same pattern is used in every id-based builder here.
            sb.AppendLine("  AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(pCertificationId) & "' ")
            sb.AppendLine("ORDER BY ")
            ' Rows come back earliest TARGET_YEAR first, so walking them in order moves forward
            ' year by year.
            sb.AppendLine("  TARGET_YEAR ASC ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

#Region "受給停止月取得用SQL作成"
    ''' <summary>
    ''' 受給停止月取得用SQL作成
    ''' </summary>
    ''' <param name="pCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_JKSDatyoTeishiSearch(ByVal pCertificationId As String) As String

        Dim strSQL As String

        Try
            Dim sb As New StringBuilder

            ' Has the same shape as the state query, but reads the TEISHI_FLG columns from
            ' T_JKSDAITYO_TEISHI.
            sb.AppendLine("SELECT ")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine("  ,TARGET_YEAR ")
            sb.AppendLine("  ,TEISHI_FLG_1 ")
            sb.AppendLine("  ,TEISHI_FLG_2 ")
            sb.AppendLine("  ,TEISHI_FLG_3 ")
            sb.AppendLine("  ,TEISHI_FLG_4 ")
            sb.AppendLine("  ,TEISHI_FLG_5 ")
            sb.AppendLine("  ,TEISHI_FLG_6 ")
            sb.AppendLine("  ,TEISHI_FLG_7 ")
            sb.AppendLine("  ,TEISHI_FLG_8 ")
            sb.AppendLine("  ,TEISHI_FLG_9 ")
            sb.AppendLine("  ,TEISHI_FLG_10 ")
            sb.AppendLine("  ,TEISHI_FLG_11 ")
            sb.AppendLine("  ,TEISHI_FLG_12 ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_TEISHI ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  DELETE_FLG = 0 ")
            sb.AppendLine("  AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(pCertificationId) & "' ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  TARGET_YEAR ASC ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

#Region "加算可否区分取得用SQL作成"
    ''' <summary>
    ''' 加算可否区分取得用SQL作成
    ''' </summary>
    ''' <param name="pCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_JKSDatyoKasanSearch(ByVal pCertificationId As String) As String

        Dim strSQL As String

        Try
            Dim sb As New StringBuilder

            ' Has the same shape as the state query, but reads the KASAN_KBN columns from
            ' T_JKSDAITYO_KASAN.
            sb.AppendLine("SELECT ")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine("  ,TARGET_YEAR ")
            sb.AppendLine("  ,KASAN_KBN_1 ")
            sb.AppendLine("  ,KASAN_KBN_2 ")
            sb.AppendLine("  ,KASAN_KBN_3 ")
            sb.AppendLine("  ,KASAN_KBN_4 ")
            sb.AppendLine("  ,KASAN_KBN_5 ")
            sb.AppendLine("  ,KASAN_KBN_6 ")
            sb.AppendLine("  ,KASAN_KBN_7 ")
            sb.AppendLine("  ,KASAN_KBN_8 ")
            sb.AppendLine("  ,KASAN_KBN_9 ")
            sb.AppendLine("  ,KASAN_KBN_10 ")
            sb.AppendLine("  ,KASAN_KBN_11 ")
            sb.AppendLine("  ,KASAN_KBN_12 ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_KASAN ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  DELETE_FLG = 0 ")
            sb.AppendLine("  AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(pCertificationId) & "' ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  TARGET_YEAR ASC ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

#Region "DBテーブル設計取得SQL作成"
    ''' <summary>
    ''' DBテーブル設計取得SQL作成
    ''' </summary>
    ''' <param name="pTBLName">抽出対象テーブル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_DBTableSchema(ByVal pTBLName As String) As String

        '''   DBテーブル設計取得SQL作成  '''
        Dim strSQL As String

        Try
            Dim sb As New StringBuilder

            ' Selects every column, but WHERE 0=1 is never true, so the result carries the table's
            ' column layout with zero rows.
            sb.AppendLine("SELECT ")
            sb.AppendLine("  * ")
            sb.AppendLine("FROM ")
            ' The table name is appended exactly as given, without quotes or RpKg processing, so
            ' it must already be a valid table identifier.
            sb.AppendLine(" " & pTBLName)
            sb.AppendLine("WHERE ")
            sb.AppendLine(" 0=1")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

#Region "変更受給者証作成チェック用　新申請情報レコード取得SQL作成(料金変更データの確認)"
    ''' <summary>
    ''' 変更受給者証作成チェック用　新申請情報レコード取得SQL作成
    ''' </summary>
    ''' <param name="pStrCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_SelectShinseiInfo_JugyoryoHenkou(ByVal pStrCertificationId As String) As String

        '''   週５日主ば以上か、特例内で変更があるかのチェック用の料金変更データを取得  '''

        Dim strSQL As String

        Try
            Dim sb As New StringBuilder

            ' Returns every non-deleted kubun '07' application row for the id, including the
            ' SETVALUE3 and SETVALUE4 columns that the stop query does not read.
            sb.AppendLine("SELECT ")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine("  ,SERIAL_NUMBER ")
            sb.AppendLine("  ,APPLY_DAY ")
            sb.AppendLine("  ,START_YM ")
            sb.AppendLine("  ,APPLY_KUBUN ")
            sb.AppendLine("  ,SETVALUE ")
            sb.AppendLine("  ,SETVALUE2 ")
            sb.AppendLine("  ,SETVALUE3 ")
            sb.AppendLine("  ,SETVALUE4 ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  DELETE_FLG = 0 ")
            sb.AppendLine("  AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            sb.AppendLine("  AND APPLY_KUBUN = '" & clsDBCommon.RpKg("07") & "' ")
            ' The result of funcCnvDateToDBDate is appended without quotes, so it must already be
            ' a complete literal for the target database; rows whose START_YM equals the converted
            ' 9999/12/01 value are excluded.
            sb.AppendLine("  AND START_YM <> " & clsCommon.funcCnvDateToDBDate("9999/12/01"))
            sb.AppendLine("ORDER BY ")
            ' Ascending SERIAL_NUMBER lists the rows from the lowest serial to the highest.
            sb.AppendLine("  SERIAL_NUMBER ASC ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

#Region "サービス提供停止届が存在する場合、期間と停止月を更新する"
    ''' <summary>
    ''' サービス提供停止届が存在する場合、期間と停止月を更新する
    ''' </summary>
    ''' <param name="pStrCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_SelectShinseiInfo_ShikyuuTeishi(ByVal pStrCertificationId As String) As String


        Dim strSQL As String

        Try
            Dim sb As New StringBuilder

            ' Produces the query used by funcGetShikyuuKikanAndTeshiYm, which reads SETVALUE,
            ' SETVALUE2 and START_YM from the row it returns.
            sb.AppendLine("SELECT ")
            sb.AppendLine("     CERTIFICATION_ID ")
            sb.AppendLine("   , SERIAL_NUMBER ")
            sb.AppendLine("   , APPLY_DAY ")
            sb.AppendLine("   , START_YM ")
            sb.AppendLine("   , APPLY_KUBUN ")
            sb.AppendLine("   , SETVALUE ")
            sb.AppendLine("   , SETVALUE2 ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO ")
            sb.AppendLine("WHERE ")
            ' The outer WHERE filters only by id and serial; the DELETE_FLG and kubun conditions
            ' are applied inside the subquery.
            sb.AppendLine("     CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            ' The subquery finds the largest SERIAL_NUMBER among non-deleted kubun '02' rows for
            ' the id. If there is none, MAX yields NULL, the equality is never true, and the outer
            ' query returns no rows.
            sb.AppendLine(" AND SERIAL_NUMBER = ( ")
            sb.AppendLine("     SELECT ")
            sb.AppendLine("         MAX(SERIAL_NUMBER) ")
            sb.AppendLine("     FROM ")
            sb.AppendLine("         T_SHINSEIINFO ")
            sb.AppendLine("     WHERE ")
            sb.AppendLine("             DELETE_FLG = 0 ")
            sb.AppendLine("         AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            sb.AppendLine("         AND APPLY_KUBUN = '" & clsDBCommon.RpKg("02") & "' ")
            sb.AppendLine("  ) ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function
#End Region

End Class
