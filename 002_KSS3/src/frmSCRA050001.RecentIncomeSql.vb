' Builds SQL text that counts income report rows in T_JKSDAITYO_SYUNYU for one certification ID,
' grouped by year and period code. It covers the target year up to a given period code, plus
' period '02' of the year before. The enum lists the form's display modes.
Option Explicit On

Imports KSS3
Imports System.Data.OleDb
Imports System.Text

Imports GrapeCity.ActiveReports

Imports QuavariaCmBs.QuavariaMultiProgBar
Imports QuavariaCmCt
Imports QuavariaCmCt.QuavariaConst
Imports QuavariaCmCt.QuavariaMessage
Imports QuavariaCmFm.QuavariaMultiFormProcMgr
Imports QuavariaCmDb
Imports QuavariaCmFm
Imports LANMELIA.frmSCRA050001.QuavariaBcUn

Partial Public Class frmSCRA050001
    Inherits Form

#Region "列挙"

    ''' <summary>
    ''' eDefault is fixed at 0, and each later member takes the next integer, so eCsvIn is 5.
    ''' </summary>
    Private Enum enDispMode
        eDefault = 0
        eSearch
        eDecide
        eDisp
        eRestore
        eCsvIn
    End Enum

#End Region

#Region " SQL定義 "
    ''' <summary>
    ''' 腫瘤分類変更 既存事例医療機関 収入報告チェック用
    ''' </summary>
    ''' <param name="pStrCertificationId">認定機能ID</param>
    ''' <param name="pIntTargetYear">対象年度</param>
    ''' <param name="pStrKikanKbn">期間区分</param>
    ''' <returns>SQL文(StringBuilder)</returns>
    ''' <remarks>SQL生成</remarks>
    Private Function CreateSQL_SearchNearJksSyunyu(ByVal pStrCertificationId As String, _
                                                   ByVal pIntTargetYear As Integer, _
                                                   ByVal pStrKikanKbn As String) As String
        Try
            'SQL Start
            Dim sb As New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sb.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sb.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            ' The count is taken per group, and a row with a null SERIAL_NUMBER is not counted.
            sb.AppendLine("  , COUNT(T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) AS CNT ")

            sb.AppendLine("FROM ")
            sb.AppendLine("    T_JKSDAITYO_SYUNYU ")

            'where
            sb.AppendLine("WHERE ")

            ' Each single quote is doubled, so the ID stays one quoted SQL literal.
            sb.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & Replace(pStrCertificationId, "'", "''") & "'")

            sb.AppendLine("AND ( ")

            sb.AppendLine("      ( ")
            sb.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear & " ")
            ' KIKAN_KBN is compared as text, so codes need equal width. For target year N and
            ' period '01', this matches year N rows with codes up to '01'.
            sb.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN <= '" & Replace(pStrKikanKbn, "'", "''") & "' ")
            sb.AppendLine("      ) OR( ")
            ' VB's & binds looser than -, so the year before is computed first. A target year N
            ' writes N-1.
            sb.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear - 1 & " ")
            sb.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN = '02' ")
            sb.AppendLine("      ) ")

            sb.AppendLine("    ) ")

            'group by 
            sb.AppendLine("GROUP BY ")
            ' Each certification, year and period combination gives one row with its count.
            sb.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sb.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sb.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")

            Return sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region


End Class
