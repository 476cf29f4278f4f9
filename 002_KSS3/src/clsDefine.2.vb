''' <summary>
''' Holds the program's shared definitions in one place: INI file and key names, status and category
''' codes as strings, database table and column names, enums, and Public Shared fields for runtime
''' settings, login data and master tables. The nested MustInherit classes contain only constants
''' and cannot be instantiated directly, so callers reach members by path, as in
''' clsDefine.clsConfKeyLog.CONF_KEY_LOG_MODE. The Shared fields have no initializers, so they hold
''' 0, Nothing or Date.MinValue until other code assigns them. clsLogCommon reads the log fields on
''' every call, so logging stays off until they are set.
''' </summary>
Public Class clsDefine

    ''' <summary>
    ''' メッセージファイル名
    ''' </summary>
    Public Const CONST_MESSAGE_FILE_NAME As String = "Message.ini"

    ''' <summary>
    ''' システムファイル名
    ''' </summary>
    Public Const CONST_SYSTEM_FILE_NAME As String = "system.ini"

    ''' <summary>システム識別項目</summary>
    Public MustInherit Class clsConfKeySystem

        ''' <summary>システム名</summary>
        Public Const CONF_KEY_SYSTEM_NAME As String = "SystemName"

        ''' <summary>システムバージョン</summary>
        Public Const CONF_KEY_SYSTEM_VERSION As String = "SystemVersion"

        ''' <summary>システムモード</summary>
        Public Const CONF_KEY_SYSTEM_MODE As String = "SystemMode"

    End Class

    ''' <summary>グループの開始年月項目</summary>
    Public MustInherit Class clsConfKeyGroup

        ''' <summary>開始年月下限値</summary>
        Public Const CONF_KEY_GROUP_START_YM_MIN As String = "GroupStartYmMin"

        ''' <summary>開始年月上限値</summary>
        Public Const CONF_KEY_GROUP_START_YM_MAX As String = "GroupStartYmMax"

    End Class

    ''' <summary>受給停止の延期月数項目</summary>
    Public MustInherit Class clsConfKeyTeishi

        ''' <summary>延長月数</summary>
        Public Const CONF_KEY_TEISHI_EXTEND_MONTH As String = "TeishiExtendMonth"

    End Class

    ''' <summary>メッセージ表示項目</summary>
    Public MustInherit Class clsConfKeyMsg

        ''' <summary>メッセージ表示件数</summary>
        Public Const CONF_KEY_MSG_DSP_CERTIFICATION_ID_CNT As String = "MsgDspCertificaionIdCnt"

    End Class

    ''' <summary>ログ設定項目</summary>
    Public MustInherit Class clsConfKeyLog

        ''' <summary>ログ出力先フォルダ区分</summary>
        Public Const CONF_KEY_LOG_SAVE_FOLDER_KBN As String = "LogSaveFolderKbn"

        ''' <summary>ログ出力先フォルダ</summary>
        Public Const CONF_KEY_LOG_SAVE_FOLDER As String = "LogSaveFolder"

        ''' <summary>ログ出力モード</summary>
        Public Const CONF_KEY_LOG_MODE As String = "LogMode"

        ''' <summary>ログ保存日数</summary>
        Public Const CONF_KEY_LOG_SAVE_DAY As String = "LogSaveDay"

        ''' <summary>アクセスログ出力モード</summary>
        Public Const CONF_KEY_ACCESS_LOG_MODE As String = "AccessLogMode"

        ''' <summary>アクセスログ保存日数</summary>
        Public Const CONF_KEY_ACCESS_LOG_SAVE_DAY As String = "AccessLogSaveDay"

        ''' <summary>エラーログ出力モード</summary>
        Public Const CONF_KEY_ERROR_LOG_MODE As String = "ErrorLogMode"

        ''' <summary>エラーログ保存日数</summary>
        Public Const CONF_KEY_ERROR_LOG_SAVE_DAY As String = "ErrorLogSaveDay"

        ''' <summary>デバッグログ出力モード</summary>
        Public Const CONF_KEY_DEBUG_LOG_MODE As String = "DebugLogMode"

        ''' <summary>デバッグログ保存日数</summary>
        Public Const CONF_KEY_DEBUG_LOG_SAVE_DAY As String = "DebugLogSaveDay"

    End Class

    ''' <summary>DB設定項目</summary>
    Public MustInherit Class clsConfKeyDB

        ''' <summary>DB格納フォルダ区分</summary>
        Public Const CONF_KEY_DB_FOLDER_KBN As String = "DBFolderKbn"

        ''' <summary>DB格納フォルダ</summary>
        Public Const CONF_KEY_DB_FOLDER As String = "DBFolder"

        ''' <summary>DB拡張子</summary>
        Public Const CONF_KEY_DB_EXTENSION As String = "DBExtension"

        ''' <summary>SQLite IN句配列件数上限数</summary>
        Public Const CONF_KEY_DB_IN_LIMIT As Integer = 100

    End Class

    ''' <summary>CSV出力項目</summary>
    Public MustInherit Class clsConfKeyCSVOut

        ''' <summary>CSV出力先フォルダ区分</summary>
        Public Const CONF_KEY_CSV_OUT_FOLDER_KBN As String = "CSVOutFolderKbn"

        ''' <summary>CSV出力先フォルダ</summary>
        Public Const CONF_KEY_CSV_OUT_FOLDER As String = "CSVOutFolder"
    End Class

    ''' <summary>CSV入力項目</summary>
    Public MustInherit Class clsConfKeyCSVIn

        ''' <summary>CSV入力先フォルダ区分</summary>
        Public Const CONF_KEY_CSV_IN_FOLDER_KBN As String = "CSVInFolderKbn"

        ''' <summary>CSV入力先フォルダ</summary>
        Public Const CONF_KEY_CSV_IN_FOLDER As String = "CSVInFolder"

        ''' <summary>
        ''' The key text spells this as "Csv", while CONF_KEY_CSV_IN_FOLDER uses "CSV", so code or
        ''' settings that write "CSVInputChk" would not match under an ordinal comparison. The
        ''' Shared field _strCsvInputChk below carries the matching name.
        ''' </summary>
        Public Const CONF_KEY_CSV_INPUT_CHK As String = "CsvInputChk"

    End Class

    ''' <summary>不認定理由項目</summary>
    Public MustInherit Class clsConfKeyFuninteiRiyu

        ''' <summary>
        ''' These three keys pair by name with the Shared fields _strFuninteiRiyuShinseiNashi,
        ''' _strFuninteiRiyuSyoruiFubi and _strFuninteiRiyuSyotokuSeigen below. The comments on
        ''' those fields describe them as the texts used when no 不認定理由 is selected.
        ''' </summary>
        Public Const CONF_KEY_FUNINTEI_RIYU_SHINSEI_NASHI As String = "FuninteiRiyuShinseiNashi"

        Public Const CONF_KEY_FUNINTEI_RIYU_SYORUI_FUBI As String = "FuninteiRiyuSyoruiFubi"

        Public Const CONF_KEY_FUNINTEI_RIYU_SYOTOKU_SEIGEN As String = "FuninteiRiyuSyotokuSeigen"

    End Class

    ''' <summary>収入月額項目</summary>
    Public MustInherit Class clsConfKeySyunyu
        ''' <summary>都道府県民税所得割の額が５万７千７００円未満の世帯における収入月額算定の始期</summary>
        ''' <remarks>条件を満たしているかの判定を行うための開始年月</remarks>
        Public Const CONF_KEY_SYUNYU_DOFUKENMINZEI_START_YM As String = "SyunyuDofukenminzeiStartYm"
    End Class

    ''' <summary>帳票出力項目</summary>
    Public MustInherit Class clsConfKeyReportOut

        ''' <summary>帳票出力先フォルダ区分</summary>
        Public Const CONF_KEY_REPORT_OUT_FOLDER_KBN As String = "ReportOutFolderKbn"

        ''' <summary>帳票出力先フォルダ</summary>
        Public Const CONF_KEY_REPORT_OUT_FOLDER As String = "ReportOutFolder"

    End Class

    ''' <summary>設定ファイル出力項目</summary>
    Public MustInherit Class clsConfKeySetupOut

        ''' <summary>設定フォルダ区分</summary>
        Public Const CONF_KEY_SETUP_FOLDER_KBN As String = "SetupFolderKbn"

        ''' <summary>設定フォルダ</summary>
        Public Const CONF_KEY_SETUP_FOLDER As String = "SetupFolder"

    End Class

    ''' <summary>帳票テンプレート項目</summary>
    Public MustInherit Class clsConfReportTemplate

        ''' <summary>帳票テンプレート格納フォルダ区分</summary>
        Public Const CONF_KEY_REPORT_TEMPLATE_FOLDER_KBN As String = "ReportTemplateFolderKbn"

        ''' <summary>帳票テンプレート格納フォルダ</summary>
        Public Const CONF_KEY_REPORT_TEMPLATE_FOLDER As String = "ReportTemplateFolder"

    End Class

    ''' <summary>iniファイル項目</summary>
    Public MustInherit Class clsConfKeyIniFile

        ''' <summary>iniファイル格納フォルダ区分</summary>
        Public Const CONF_KEY_INI_FILE_FOLDER_KBN As String = "IniFileFolderKbn"

        ''' <summary>iniファイル格納フォルダ</summary>
        Public Const CONF_KEY_INI_FILE_FOLDER As String = "IniFileFolder"

    End Class

    ''' <summary>アイコンファイル項目</summary>
    Public MustInherit Class clsConfKeyIconFile

        ''' <summary>アイコンファイル格納フォルダ区分</summary>
        Public Const CONF_KEY_ICON_FOLDER_KBN As String = "IconFolderKbn"

        ''' <summary>アイコンファイル格納フォルダ</summary>
        Public Const CONF_KEY_ICON_FOLDER As String = "IconFolder"

        ''' <summary>
        ''' Unlike the two key names above, this value is a complete file name with an extension
        ''' rather than a key name.
        ''' </summary>
        Public Const CONST_ICON_NAME As String = "icon.ico"

    End Class

    ''' <summary>DBファイル定義</summary>
    Public MustInherit Class clsConfkeyDBFile

        ''' <summary>マスターDBファイル</summary>
        Public Const CONF_DB_MASTER As String = "MASTER.db"

        ''' <summary>学校DBファイル</summary>
        Public Const CONF_DB_SCHOOL As String = "{0}{1}{2}.db"

        ''' <summary>デフォルト学校DBファイル</summary>
        Public Const CONF_DB_SCHOOL_DEF As String = "SCHOOL.db"

    End Class

    ''' <summary>ログファイル名</summary>
    Public MustInherit Class clsLogFileName

        ''' <summary>ログファイル拡張子</summary>
        Public Const LOG_FILE_EXTENSION As String = ".log"

        ''' <summary>トレースログファイル名</summary>
        Public Const LOG_FILE_NAME_TRACE As String = "trace-"

        ''' <summary>エラーログファイル名</summary>
        Public Const LOG_FILE_NAME_ERROR As String = "error-"

        ''' <summary>アクセスログファイル名</summary>
        Public Const LOG_FILE_NAME_ACCESS As String = "access-"

        ''' <summary>デバッグログファイル名</summary>
        Public Const LOG_FILE_NAME_DEBUG As String = "debug-"
    End Class

    ''' <summary>チェック用デフォルト値</summary>
    ''' <remarks>老契取込時の年齢チェックと生活保護停止年月のチェック用</remarks>
    Public MustInherit Class clsConfKeyCheckValue
        '''  <summary>年月</summary>
        '''  <remarks>年月の妥当範囲。年月として妥当であるかのチェックを行う為の開始年月</remarks>
        Public Const CONF_CHECK_START_DT As String = "2014/04/01"
        ''' <summary>年齢</summary>
        ''' <remarks>受給者の年齢として妥当であるか調査する為の開始</remarks>
        Public Const CONF_CHECK_AGE As Integer = 0
    End Class


    ''' <summary>申請時の申請区分用定数</summary>
    Public MustInherit Class clsApplyKubun
        ''' <summary>
        ''' Codes are two-digit, zero-padded strings from "01" to "11". Because they are compared as
        ''' text, "1" would not equal SHIKAKU_SHINSA. The fixed width keeps ordinal sorting in
        ''' numeric order, so "09" sorts before "10".
        ''' </summary>
        Public Const SHIKAKU_SHINSA As String = "01"
        Public Const SHIKYUU_TEISHI As String = "02"
        Public Const SHIKYUU_SAIKAI As String = "03"
        Public Const SYUNYUU_TODOKE As String = "04"
        Public Const HENKOU_TODOKE As String = "05"
        Public Const SHIKAKU_SYOUMETSU As String = "06"
        Public Const JUGYORYO_HENKOU As String = "07"
        Public Const JUGYORYO_KOUFU As String = "08"
        Public Const JUGYORYO_HENKOU_KOUFU As String = "09"
        Public Const JUGYORYO_JISSEKI As String = "10"
        Public Const SHIKAKU_SYOUMETSU_TORIKESHI As String = "11"
    End Class

    ''' <summary>申請ステータス用定数</summary>
    Public MustInherit Class clsShinseiStatus
        ''' <summary>
        ''' Single-character text codes, so within this class ordinal string order matches numeric
        ''' order: "1" &lt; "2" &lt; "3".
        ''' </summary>
        Public Const SINSEI As String = "1"
        Public Const TOUROKU As String = "2"
        Public Const KETTEI As String = "3"
    End Class

    ''' <summary>資格ステータス用定数</summary>
    Public MustInherit Class clsCertificateStatus
        ''' <summary>
        ''' Codes vary in length, so text comparison does not follow numeric order: "2" sorts after
        ''' "11" ordinally, and any range test must convert to numbers first. Each _AND_TEISHI code
        ''' sits next to its base code: 21 and 22, 23 and 24, 99 and 98.
        ''' </summary>
        Public Const MISHINSA As String = "0"
        Public Const SHINSEI As String = "1"
        Public Const NINKA As String = "2"
        Public Const TEISHI As String = "11"
        Public Const SASHITOME As String = "21"
        Public Const SASHITOME_AND_TEISHI As String = "22"
        Public Const SYOTOKUSEIGEN As String = "23"
        Public Const SYOTOKUSEIGEN_AND_TEISHI As String = "24"
        ''' <summary>
        ''' This is the only value in this class with no matching member in clsJukyuState.
        ''' </summary>
        Public Const MASSYOU As String = "70"
        Public Const SYOUMETSU As String = "81"
        Public Const FUNINKA_AND_TEISHI As String = "98"
        Public Const FUNINKA As String = "99"
    End Class

    ''' <summary>
    ''' Shares every other value, and most member names, with clsCertificateStatus, so the two can
    ''' be compared value for value. The differences are MISHINSEI in place of MISHINSA at "0" and
    ''' no member for "70", so a clsCertificateStatus value of "70" has no counterpart here.
    ''' </summary>
    Public MustInherit Class clsJukyuState
        Public Const MISHINSEI As String = "0"
        Public Const SHINSEI As String = "1"
        Public Const NINKA As String = "2"
        Public Const TEISHI As String = "11"
        Public Const SASHITOME As String = "21"
        Public Const SASHITOME_AND_TEISHI As String = "22"
        Public Const SYOTOKUSEIGEN As String = "23"
        Public Const SYOTOKUSEIGEN_AND_TEISHI As String = "24"
        Public Const SYOUMETSU As String = "81"
        Public Const FUNINKA_AND_TEISHI As String = "98"
        Public Const FUNINKA As String = "99"
    End Class

    ''' <summary>停止フラグ用定数</summary>
    Public MustInherit Class clsTeishiFlag
        ''' <summary>
        ''' These are Integer values, unlike the string status codes. NINKA here is 0 while
        ''' clsCertificateStatus.NINKA is "2", so same-named members in the two classes cannot stand
        ''' in for each other.
        ''' </summary>
        Public Const NINKA As Integer = 0
        Public Const TEISHI As Integer = 1
    End Class

    ''' <summary>
    ''' String codes "1" to "5" plus "99". clsKasanKbnName gives display texts under the same member
    ''' names KASAN_15, KASAN_20 and KASAN_25, so code "3" pairs with "1.5倍加算" only through the
    ''' shared name. SYOTOKU_SEIGEN, KASAN_NASI and SASHITOME have no text there.
    ''' </summary>
    Public MustInherit Class clsKasanKbn
        Public Const SYOTOKU_SEIGEN As String = "1"
        Public Const KASAN_NASI As String = "2"
        Public Const KASAN_15 As String = "3"
        Public Const KASAN_20 As String = "4"
        Public Const KASAN_25 As String = "5"
        Public Const SASHITOME As String = "99"
    End Class

    ''' <summary>
    ''' Holds a Japanese display text, not a code, so it never equals any of the code values above.
    ''' </summary>
    Public MustInherit Class clsBaseAmountName
        Public Const BASE As String = "基準額"
    End Class

    ''' <summary>
    ''' Labels for the three KASAN_ codes of clsKasanKbn. The multiplier in each label follows the
    ''' member name suffix: 15 gives 1.5, 20 gives 2.0 and 25 gives 2.5.
    ''' </summary>
    Public MustInherit Class clsKasanKbnName
        Public Const KASAN_15 As String = "1.5倍加算"
        Public Const KASAN_20 As String = "2.0倍加算"
        Public Const KASAN_25 As String = "2.5倍加算"
    End Class

    ''' <summary>
    ''' Each value spells exactly its member name, and the T_ and M_ prefixes group the tables. The
    ''' outer-class aliases are Const expressions over these members, so editing a value here also
    ''' changes its alias at compile time.
    ''' </summary>
    Public MustInherit Class clsDbTableName
        Public Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
        Public Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
        Public Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
        Public Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
        Public Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"
        Public Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"
        Public Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
        Public Const T_GROUP_INFO As String = "T_GROUP_INFO"
        Public Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
        Public Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
        Public Const T_SHINSEIINFO_BEF_KINGAKU As String = "T_SHINSEIINFO_BEF_KINGAKU"
        Public Const T_KAKUTEIRECORD As String = "T_KAKUTEIRECORD"
        Public Const T_KOUFUINFO As String = "T_KOUFUINFO"
        Public Const T_SHRISEIKYUINFO As String = "T_SHRISEIKYUINFO"
        Public Const T_JISSEIKIINFO As String = "T_JISSEIKIINFO"
        Public Const T_KOJINKOUFUINFO As String = "T_KOJINKOUFUINFO"
        Public Const T_KOJINKOUFUGOKEIINFO As String = "T_KOJINKOUFUGOKEIINFO"
        Public Const T_KANENDO_SIKYU_INFO As String = "T_KANENDO_SIKYU_INFO"
        Public Const M_TDFK As String = "M_TDFK"
        Public Const M_SCL_SETTISYA As String = "M_SCL_SETTISYA"
        Public Const M_SCL_SETTISYA_SETTEI As String = "M_SCL_SETTISYA_SETTEI"
        Public Const M_SCHOOL As String = "M_SCHOOL"
        Public Const M_SCHOOL_SETTEI As String = "M_SCHOOL_SETTEI"
        Public Const M_DATABASE_INFO As String = "M_DATABASE_INFO"
        Public Const M_GENDO As String = "M_GENDO"
        Public Const M_SYOTOKU_GENDO As String = "M_SYOTOKU_GENDO"
        Public Const M_REPORT As String = "M_REPORT"
        Public Const M_CODE As String = "M_CODE"
        Public Const M_WAREKI As String = "M_WAREKI"
        Public Const M_USER As String = "M_USER"
        Public Const M_SETTEI As String = "M_SETTEI"

        ''' <summary>
        ''' Sits apart from the other T_SHINSEIINFO_ entries but follows the same rule: the value
        ''' equals the member name. It has no outer-level alias.
        ''' </summary>
        Public Const T_SHINSEIINFO_BEF_KINGAKU_DTL As String = "T_SHINSEIINFO_BEF_KINGAKU_DTL"
    End Class

    ''' <summary>テーブル名（clsDbTableName の別名）</summary>
    Public Const T_SHINSEIINFO As String = clsDbTableName.T_SHINSEIINFO
    ''' <summary>
    ''' Because these aliases are Const expressions over clsDbTableName, they are fixed at compile
    ''' time and always equal the nested values. Only nine tables have a short form: T_SHINSEIINFO,
    ''' the seven T_JKSDAITYO_ tables and T_GROUP_INFO. Every other table is reached through
    ''' clsDbTableName.
    ''' </summary>
    Public Const T_JKSDAITYO_BASE As String = clsDbTableName.T_JKSDAITYO_BASE
    Public Const T_JKSDAITYO_STATE As String = clsDbTableName.T_JKSDAITYO_STATE
    Public Const T_JKSDAITYO_KASAN As String = clsDbTableName.T_JKSDAITYO_KASAN
    Public Const T_JKSDAITYO_DETAIL As String = clsDbTableName.T_JKSDAITYO_DETAIL
    Public Const T_JKSDAITYO_TEISHI As String = clsDbTableName.T_JKSDAITYO_TEISHI
    Public Const T_JKSDAITYO_UNITS As String = clsDbTableName.T_JKSDAITYO_UNITS
    Public Const T_JKSDAITYO_SYUNYU As String = clsDbTableName.T_JKSDAITYO_SYUNYU
    Public Const T_GROUP_INFO As String = clsDbTableName.T_GROUP_INFO

    ''' <summary>列名</summary>
    Public Const C_CERTIFICATION_ID As String = "CERTIFICATION_ID"
    ''' <summary>
    ''' Column names follow one rule: the value is the member name without its C_ prefix, so
    ''' C_KASAN_KBN is "KASAN_KBN". They sit on the outer class rather than in a nested class, so
    ''' they are referenced as clsDefine.C_ members.
    ''' </summary>
    Public Const C_CERTIFICATION_ID_FLG As String = "CERTIFICATION_ID_FLG"
    Public Const C_CERTIFICATE_STATUS As String = "CERTIFICATE_STATUS"
    Public Const C_DGV_STATUS As String = "DGV_STATUS"
    Public Const C_CREDIT_FLAG As String = "CREDIT_FLAG"
    Public Const C_START_YM As String = "START_YM"
    Public Const C_BIKOU As String = "BIKOU"
    Public Const C_NAME As String = "NAME"
    Public Const C_GUARDIAN_1_KAKUNIN As String = "GUARDIAN_1_KAKUNIN"
    Public Const C_GUARDIAN_1_INCOME As String = "GUARDIAN_1_INCOME"
    Public Const C_GUARDIAN_1_INCOME_2 As String = "GUARDIAN_1_INCOME_2"
    Public Const C_GUARDIAN_2_KAKUNIN As String = "GUARDIAN_2_KAKUNIN"
    Public Const C_GUARDIAN_2_INCOME As String = "GUARDIAN_2_INCOME"
    Public Const C_GUARDIAN_2_INCOME_2 As String = "GUARDIAN_2_INCOME_2"
    Public Const C_SHINSEI_SHINAI_FLG As String = "SHINSEI_SHINAI_FLG"
    Public Const C_DELETE_FLG As String = "DELETE_FLG"
    Public Const C_TARGET_YEAR As String = "TARGET_YEAR"
    Public Const C_KIKAN_KBN As String = "KIKAN_KBN"
    Public Const C_INCOME_KIKAN As String = "INCOME_KIKAN"
    Public Const C_KASAN_KBN As String = "KASAN_KBN"

    ''' <summary>クレジットフラグ定数値</summary>
    Public MustInherit Class clsCreditFlag
        ''' <summary>年額</summary>
        Public Const NENGAKU As String = "0"

        ''' <summary>単月</summary>
        Public Const TANNI As String = "1"
    End Class

    ''' <summary>確定フラグ定数値</summary>
    Public MustInherit Class clsDecideFlag
        ''' <summary>未確定</summary>
        Public Const MIKAKUTEI As String = "0"

        ''' <summary>確定</summary>
        Public Const KAKUTEI As String = "1"
    End Class

    ''' <summary>
    ''' Two-digit text codes. "01" here equals clsApplyKubun.SHIKAKU_SHINSA by value, so a code
    ''' alone does not show which class it belongs to.
    ''' </summary>
    Public MustInherit Class clsReportKubun
        ''' <summary>学校入力</summary>
        Public Const SCHOOL As String = "01"

        ''' <summary>都道府県入力</summary>
        Public Const PREFECTURE As String = "02"
    End Class

    ''' <summary>
    ''' Values line up with enmUserKbn: school is 1 and prefecture is 2. _intConfSystemMode is a
    ''' plain Integer with default 0, which matches neither member until it is assigned.
    ''' </summary>
    Public Enum enmSystemMode
        SYSTEM_SCHOOL_MODE = 1
        SYSTEM_PREFECTURE_MODE = 2
    End Enum

    ''' <summary>ログ有り無し</summary>
    Public Enum enmOutputLog As Integer
        ''' <summary>ログ有り</summary>
        LOG_YES = 1

        ''' <summary>ログ無し</summary>
        LOG_NO = 0

    End Enum

    ''' <summary>ログ種類</summary>
    Public Enum enmLogType As Integer

        ''' <summary>トレースログ</summary>
        LOG_TRACE = 1

        ''' <summary>エラーログ</summary>
        LOG_ERROR = 2

        ''' <summary>アクセスログ</summary>
        LOG_ACCESS = 3

        ''' <summary>デバッグログ</summary>
        LOG_DEBUG = 4

        ''' <summary>開始・終了ログ（トレースログに出力）</summary>
        LOG_ST = LOG_TRACE
        ''' <summary>
        ''' LOG_ST and LOG_END carry the same value, 1, as LOG_TRACE, so WriteLog cannot tell them
        ''' apart and handles them in its trace branch. Calling ToString on such a value returns one
        ''' of the equal names, not necessarily the one written.
        ''' </summary>
        LOG_END = LOG_TRACE

    End Enum

    ''' <summary>進捗状況アイコン有り無し</summary>
    ''' <remarks>コントロールフォームの表示が対象</remarks>
    Public Enum enmProgress As Integer

        ''' <summary>有り</summary>
        PROGRESS_ON = 1

        ''' <summary>無し</summary>
        PROGRESS_OFF = 2

        ''' <summary>開始（有り）・終了（無し）</summary>
        PROGRESS_START = PROGRESS_ON
        ''' <summary>
        ''' PROGRESS_START equals PROGRESS_ON (1) and PROGRESS_END equals PROGRESS_OFF (2), so a
        ''' stored value keeps no record of which name produced it.
        ''' </summary>
        PROGRESS_END = PROGRESS_OFF

    End Enum

    ''' <summary>
    ''' 行ステータス（STATUS 列）。値は dgvChangeRowsColor の行ステート（1:正常 2:エラー 3:警告 4:一時）
    ''' </summary>
    Public Enum enmStatus As Integer
        ''' <summary>登録（認定）</summary>
        Regist = 1
        ''' <summary>更新（結果表示なし）</summary>
        Update = 2
        ''' <summary>削除（申請画面に戻した後）</summary>
        Delete = 3
        ''' <summary>不明（不認定）</summary>
        Fumei = 4
    End Enum

    ''' <summary>CSV種別（clsCsvCommon.InputCSV の iType）</summary>
    Public Enum enmCsvType As Integer
        ''' <summary>交付申請_学校_県</summary>
        KoufuShinsei = clsCsvCommon.enCsvType.eKoufuSchoolTdfk
    End Enum

    ''' <summary>CSV区分（clsCsvCommon.InputCSV の iType）</summary>
    Public Enum enmCSVKbn As Integer
        ''' <summary>交付決定_県_学校</summary>
        CSV_KOUFU_KETTEI_TUUCHI = clsCsvCommon.enCsvType.eKoufuTdfkSchool
    End Enum

    ''' <summary>ユーザー区分列挙体</summary>
    Public Enum enmUserKbn As Integer
        ''' <summary>学校</summary>
        USER_KBN_SCHOOL = 1
        ''' <summary>都道府県</summary>
        USER_KBN_PREFECTURE = 2
        ''' <summary>管理者</summary>
        USER_KBN_ADMINISTRATOR = 3
    End Enum

    ''' <summary>メッセージ有り無し</summary>
    Public Enum enmOutputMsg As Integer
        ''' <summary>メッセージ有り</summary>
        MSG_YES = 1

        ''' <summary>メッセージ無し</summary>
        MSG_NO = 0

    End Enum

    ''' <summary>パス区分</summary>
    Public Enum enmPathKbn As Integer
        ''' <summary>相対パス</summary>
        PATH_RELATIVE = 1

        ''' <summary>絶対パス</summary>
        PATH_ABSOLUTE = 2

    End Enum

    ''' <summary>
    ''' Without explicit values the members number from 0, so eTDFKId is 0 and eSerialNumber is 4.
    ''' Inserting or reordering members shifts every later value and any index or stored number
    ''' built on them.
    ''' </summary>
    Public Enum enmReportsParam
        eTDFKId
        eSchoolSyu
        eSchoolID
        eSchoolCourse
        eSerialNumber
    End Enum
#Region "変数定義"
    ''------------共通情報------------
    ''システムiniファイル名変数
    Public Shared _strConfSystemName As String
    ''システムバージョン変数
    Public Shared _strConfSystemVersion As String
    ''システムモード変数
    Public Shared _intConfSystemMode As Integer

    ''開始年月（下限）
    Public Shared _dtGroupStartYmMin As Date
    ''開始年月（上限）
    Public Shared _dtGroupStartYmMax As Date

    ''受給停止の延期月数
    Public Shared _intTeishiExtendMonth As Integer

    '画面.メッセージ一覧画面:表示件数
    Public Shared _intMsgDspCertificaionIdCnt As Integer

    ''CSV入力選択
    Public Shared _strCsvInputChk As String


    '不認定理由未選択時の変数 
    Public Shared _strFuninteiRiyuShinseiNashi As String '・申請無し
    ''' <summary>
    ''' Like the other String fields here, these hold Nothing rather than an empty string until
    ''' assigned.
    ''' </summary>
    Public Shared _strFuninteiRiyuSyoruiFubi As String '・書類不備による不認定
    Public Shared _strFuninteiRiyuSyotokuSeigen As String '・所得制限による不認定
    ''収入月額の設定 
    Public Shared _dtSyunyuDofukenminzeiStartYm As Date '都道府県民税所得割の額が５万７千７００円未満の世帯における収入月額算定の始期

    '■■■■■■■■■■■■■■■■■■■■■■■■■
    ''ログiniファイル

    ''------------ログ設定------------
    ''ログ出力先フォルダ区分
    Public Shared _intConfLogSaveFolderKbn As Integer
    ''ログ出力先フォルダ
    Public Shared _strConfLogSaveFolder As String
    ''ログ出力モード
    Public Shared _intConfLogMode As Integer
    ''ログ保存日数
    Public Shared _intConfLogSaveDay As Integer

    ''アクセプログ出力モード
    Public Shared _intConfAccessLogMode As Integer
    ''アクセスプログ保存日数
    Public Shared _intConfAccessLogSaveDay As Integer

    ''エラーログ出力モード
    Public Shared _intConfErrorLogMode As Integer
    ''エラーログ保存日数
    Public Shared _intConfErrorLogSaveDay As Integer

    ''デバッグプログ出力モード
    Public Shared _intConfDebugLogMode As Integer
    ''デバッグログ保存日数
    Public Shared _intConfDebugLogSaveDay As Integer

    ''------------DB設定------------
    ''DB格納フォルダ区分
    Public Shared _intConfDbFoldeKbn As Integer
    ''DB格納フォルダ
    Public Shared _strConfDbFolder As String
    ''DB拡張子
    Public Shared _strConfDbExtension As String

    ''------------CSV出力項目設定------------
    ''CSV出力先フォルダ区分
    Public Shared _intConfCsvOutFolderKbn As Integer
    ''CSV出力先フォルダ
    Public Shared _strConfCsvOutFolder As String

    ''------------CSV入力項目設定------------
    ''CSV入力先フォルダ区分
    Public Shared _intConfCsvInFolderKbn As Integer
    ''CSV入力先フォルダ
    Public Shared _strConfCsvInFolder As String

    ''------------帳票出力項目(帳票出力フォルダ)------------
    ''帳票出力先フォルダ区分
    Public Shared _intConfReportOutFolderKbn As Integer
    ''帳票出力先フォルダ
    Public Shared _strConfReportOutFolder As String

    ''------------設定ファイル格納フォルダ（Environment)------
    ''設定ファイル格納フォルダ区分
    Public Shared _intSetupFolderKbn As Integer
    ''設定ファイル格納フォルダ
    Public Shared _strSetupFolder As String

    ''------------帳票テンプレートファイル格納項目------------
    ''帳票テンプレート格納フォルダ区分
    Public Shared _intConfReportTemplateFolderKbn As Integer
    ''帳票テンプレート格納フォルダ
    Public Shared _strConfReportTemplateFolder As String

    ''------------iniファイル格納項目------------
    ''iniファイル格納フォルダ区分
    Public Shared _intConfIniFileFolderKbn As Integer
    ''iniファイル格納フォルダ 
    Public Shared _strConfIniFileFolder As String

    ''------------アイコンファイル格納項目------------
    ''アイコンファイル格納フォルダ区分
    Public Shared _intConfIconFolderKbn As Integer
    ''アイコンファイル格納フォルダ
    Public Shared _strConfIconFolder As String

    ''------------ログイン情報------------
    ''ユーザー区分
    Public Shared _strUserKbn As String
    ''ユーザーID
    Public Shared _strUserID As String
    '' パスワード
    Public Shared _strPassWord As String
    ''処理対象年度
    Public Shared _strShoriNendo As String

    ''対象都道府県コード
    Public Shared _strTDFKCode As String
    ''対象都道府県名
    Public Shared _strTDFKName As String
    ''対象学校コード
    Public Shared _strSchoolCode As String
    ''対象学校種
    Public Shared _strSchoolShu As String
    ''対象学校課程
    Public Shared _strSchoolCource As String
    ''対象学校名
    Public Shared _strSchoolName As String

    '' 処理対象年度
    Public Shared _intShoriNendo As Integer

    ''------------マスタデータ------------
    Public Shared _dtTDFKMaster As DataTable
    ''' <summary>
    ''' Like _dtTDFKMaster above, these master tables are Nothing until loaded, so reading rows
    ''' first throws NullReferenceException. Each DataTable instance is shared by every caller, so a
    ''' row changed through one reference is seen by all.
    ''' </summary>
    Public Shared _dtSettishaMaster As DataTable
    Public Shared _dtSchoolMaster As DataTable
    Public Shared _dtUserMaster As DataTable
    Public Shared _dtSetteiMaster As DataTable
    Public Shared _dtCodeMaster As DataTable
    Public Shared _dtGendoMaster As DataTable
    Public Shared _dtWarekiMaster As DataTable
    Public Shared _dtSyotokuGendoMaster As DataTable
    Public Shared _dtReportMaster As DataTable

    '' 申請履歴更新時に設定するダミー開始年月日
    ''' <summary>
    ''' 引継用ダミー開始年月
    ''' </summary>
    Public Const DUMMY_START_YM As String = "9999/12/01"
#End Region

    ''' <summary>メッセージリストを定義</summary>
    Public Shared _dtMessage As System.Data.DataSet

    ''' <summary>採択メッセージ一覧テーブルを定義</summary>
    Public Shared _dtMessageTable As DataTable


    ''' <summary>
    ''' 改行コードの入力補正用コード
    ''' </summary>
    Public Const NEWLINE_REPLACE_CODE As String = "CrLf"

End Class
