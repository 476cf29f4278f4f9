Imports System.Resources

''' <summary>
''' All members are Shared, so every form reads and writes the same school code, year and name for
''' the whole process. Shared field initializers run when the class is first used, so the configured
''' prefecture code is read once per run.
''' </summary>
Public Class clsDefine

#Region "グローバル変数定義"

    'フォルダパス
    Public Shared _strAppFolder As String = My.Application.Info.DirectoryPath.ToString

    ''' <summary>
    ''' 都道府県コード（設定ファイル）
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared _strKenCode As String = _ObjAppConfig.GetValue("Server", "KenCode")


    ''' <summary>
    ''' 学校コード
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared _strSchoolCode As String

    ''' <summary>
    ''' システムタイトル(表示用)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared _strConfSystemName As String

    ''' <summary>
    ''' 処理年度
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared _strShoriNendo As String

    Public Shared _strSchoolName As String    '学校名
    Public Shared _bolHenkouKIbouTaishouFlg As Boolean
    Public Shared _bolFukusuugakkaKIbouTaishouFlg As Boolean

    Public Shared _strKen As String '学校都道府県

    Public Shared _strMSG_REPLACE_STR1 As String = Nothing
    Public Shared _strMSG_REPLACE_STR2 As String = Nothing


#End Region

#Region "定数定義"
    '差し戻し区分
    '|項目名|桁数|index|値|コメント|
    '|sasimodosi_kbn|INTEGER(1)|0|-1:差戻し、0:何もしない、1:申請・承認後進む||
    Public Enum enumSasimodosiKbn
        ''' <summary>
        ''' The numbers are the stored sasimodosi_kbn values (-1, 0, 1); renumbering would misread
        ''' existing rows.
        ''' </summary>
        Sasimodoshi = -1    '差戻し
        Need = 0            '必須
        None = 1            '承認後進む
    End Enum

#End Region

#Region "列挙体定義"
    ''' <summary>
    ''' ログ種別
    ''' </summary>
    Public Enum enmLogType As Integer
        LOG_TRACE = 0           'LOG_LEVEL
        LOG_DEBUG = 1           'LOG_LEVEL
        LOG_INFO = 2            'LOG_LEVEL
        LOG_WARN = 3            'LOG_LEVEL
        LOG_ERROR = 4           '実施（未使用）
        LOG_FATAL = 5           '実施（未使用）
    End Enum

#End Region

#Region "定数定義（印刷対応）"

    ''' <summary>
    ''' DB内帳票発行ボタン押下区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ESaKbn
        Once_Insatsu = 0 '一旦印刷処理
        pdf = 1          'PDF出力
        Excel = 2        'EXCEL出力

    End Enum

#End Region
End Class
