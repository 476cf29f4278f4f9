''' <summary>
''' Public constants group numeric status codes, zero strings and a nested set of two-character
''' processing-type codes.
''' </summary>
Public Class clsConstRef

    '共通
    Public Const NO_FOCUS As String = "NONE"                '表示メッセージID メッセージにフォーカス制御がない（新規キー）場合

    Public Const CODE_ER = 999
    Public Const CODE_NOMAL = 0

    Public Const CODE_ZERO = "00"
    Public Const CODE_ZERO1 = "0"

    ''' <summary>
    ''' Codes are two-digit strings, so compare them as text; "00" stands for no add, edit or delete
    ''' chosen yet.
    ''' </summary>
    Public Class Btn_ShoriType
        Public Const [DEFAULT] As String = "00"      '初期値

        'Grid操作、データ更新(DB更新系)
        Public Const NEW_DATA As String = "01"     '新規追加
        Public Const EDIT_DATA As String = "02"    '修正
        Public Const DEL_DATA As String = "03"     '削除

    End Class

End Class
