Option Explicit On


''' <summary>
''' CSVコモン
''' </summary>
Partial Public Class clsCsvCommon

    ''' <summary>
    ''' CSV取込フォルダ名
    ''' </summary>
    Public MustInherit Class clsConfKeyCsvIn
        ''' <summary>
        ''' MustInherit means this class cannot be instantiated, so the constants are read through
        ''' the class name. Each value is a bare folder name, not a path, and contains non-ASCII
        ''' characters that path handling must keep.
        ''' </summary>
        Public Const CONF_KEY_CSVIN_00_DIR As String = "00_生徒情報"
        Public Const CONF_KEY_CSVIN_01_DIR As String = "01_資格認定申請"
        Public Const CONF_KEY_CSVIN_02_DIR As String = "02_資格認定結果"
        Public Const CONF_KEY_CSVIN_03_DIR As String = "03_収入状況届出申請"
        Public Const CONF_KEY_CSVIN_04_DIR As String = "04_収入状況届出結果"
        Public Const CONF_KEY_CSVIN_05_DIR As String = "05_変更"
        Public Const CONF_KEY_CSVIN_06_DIR As String = "06_交付申請_学校_県"
        Public Const CONF_KEY_CSVIN_07_DIR As String = "07_交付決定_県_学校"
        Public Const CONF_KEY_CSVIN_08_DIR As String = "08_支払請求_学校_県"
        Public Const CONF_KEY_CSVIN_11_DIR As String = "11_交付申請_県_国"
        Public Const CONF_KEY_CSVIN_12_DIR As String = "12_交付決定_国_県"
        Public Const CONF_KEY_CSVIN_13_DIR As String = "13_支払請求_県_国"
        Public Const CONF_KEY_CSVIN_14_DIR As String = "14_変更交付_学校_県"
        Public Const CONF_KEY_CSVIN_15_DIR As String = "15_変更交付決定_県_学校"
        Public Const CONF_KEY_CSVIN_16_DIR As String = "16_変更交付_県_国"
        Public Const CONF_KEY_CSVIN_17_DIR As String = "17_変更交付決定_国_県"
        Public Const CONF_KEY_CSVIN_31_DIR As String = "31_実績報告_学校_県"
        Public Const CONF_KEY_CSVIN_32_DIR As String = "32_実績決定_県_学校"
        Public Const CONF_KEY_CSVIN_33_DIR As String = "33_実績報告_県_国"
        Public Const CONF_KEY_CSVIN_34_DIR As String = "34_実績決定_国_県"
    End Class

    ''' <summary>
    ''' CSV出力フォルダ名
    ''' </summary>
    Public MustInherit Class clsConfKeyCsvOut
        ''' <summary>
        ''' The 00 to 34 names here are equal to the matching input folder names, so one number
        ''' gives the same folder name for reading and for writing.
        ''' </summary>
        Public Const CONF_KEY_CSVOUT_00_DIR As String = "00_生徒情報"
        ''' <summary>
        ''' This name shares the 99 prefix with the imported-files folder in clsConfKeyCsvRemove.
        ''' Match folders by their full name, not by the prefix.
        ''' </summary>
        Public Const CONF_KEY_CSVOUT_00_99_DIR As String = "99_消滅前情報"
        ''' <summary>
        ''' This shares the 00 prefix with 00_生徒情報, so the prefix alone does not identify a folder.
        ''' </summary>
        Public Const CONF_KEY_CSVOUT_00_SCHOOL_DIR As String = "00_学校情報"
        Public Const CONF_KEY_CSVOUT_01_DIR As String = "01_資格認定申請"
        Public Const CONF_KEY_CSVOUT_02_DIR As String = "02_資格認定結果"
        Public Const CONF_KEY_CSVOUT_03_DIR As String = "03_収入状況届出申請"
        Public Const CONF_KEY_CSVOUT_04_DIR As String = "04_収入状況届出結果"
        Public Const CONF_KEY_CSVOUT_05_DIR As String = "05_変更"
        Public Const CONF_KEY_CSVOUT_06_DIR As String = "06_交付申請_学校_県"
        Public Const CONF_KEY_CSVOUT_07_DIR As String = "07_交付決定_県_学校"
        Public Const CONF_KEY_CSVOUT_08_DIR As String = "08_支払請求_学校_県"
        Public Const CONF_KEY_CSVOUT_11_DIR As String = "11_交付申請_県_国"
        Public Const CONF_KEY_CSVOUT_12_DIR As String = "12_交付決定_国_県"
        Public Const CONF_KEY_CSVOUT_13_DIR As String = "13_支払請求_県_国"
        Public Const CONF_KEY_CSVOUT_14_DIR As String = "14_変更交付_学校_県"
        Public Const CONF_KEY_CSVOUT_15_DIR As String = "15_変更交付決定_県_学校"
        Public Const CONF_KEY_CSVOUT_16_DIR As String = "16_変更交付_県_国"
        Public Const CONF_KEY_CSVOUT_17_DIR As String = "17_変更交付決定_国_県"
        Public Const CONF_KEY_CSVOUT_31_DIR As String = "31_実績報告_学校_県"
        Public Const CONF_KEY_CSVOUT_32_DIR As String = "32_実績決定_県_学校"
        Public Const CONF_KEY_CSVOUT_33_DIR As String = "33_実績報告_県_国"
        Public Const CONF_KEY_CSVOUT_34_DIR As String = "34_実績決定_国_県"
    End Class

    ''' <summary>
    ''' 取込済みCSVフォルダ名
    ''' </summary>
    Public MustInherit Class clsConfKeyCsvRemove
        ''' <summary>
        ''' This is the only folder constant in this class. It shares the 99 prefix with an output
        ''' folder, so compare full names.
        ''' </summary>
        Public Const CONF_KEY_CSV_FINOFREAD_DIR As String = "99_取込済みCSV"
    End Class

    'チェック列位置
    Public Enum enChkNo As Integer
        ''' <summary>
        ''' These are zero-based column positions in a check-definition row. The members after
        ''' eColCount take 1 to 4 implicitly, so inserting or reordering a member moves every later
        ''' index. The order must stay the same as the definition's columns.
        ''' </summary>
        eColCount = 0   '項目数
        eColName        '項目名
        eColChkHissu    'チェック_必須区分
        eColChkDataType 'チェック_データ型
        eColChkDataSize 'チェック_データサイズ
    End Enum

    'データ型
    Public Enum enDataType As Integer
        ''' <summary>
        ''' Numbering starts at 1, so a default Integer value of 0 matches no data type here. A
        ''' value that was never set has to be handled before it is treated as one of these kinds.
        ''' </summary>
        eString = 1 '文字全角チェック
        eNumber = 2 '１byteの英数記号&全角数字のみ
        eDate = 3   '年月日時分秒ミリ秒
    End Enum

    '必須区分
    Public Enum enHissuKbn As Integer
        ''' <summary>
        ''' 0 means not required, so an Integer that was never set counts as not required.
        ''' </summary>
        eNotHissu = 0
        eHissu = 1
    End Enum

    'ファイル種別
    Public Enum enCsvType As Integer

        ''' <summary>
        ''' The members up to eHenkouShinsei take implicit values 0 through 9 in declaration order.
        ''' Inserting or reordering a member here shifts every later implicit value, which changes
        ''' any number already stored or compared. The explicit values from 11 onward stay the same.
        ''' </summary>
        eStudent = 0    '生徒
        eStudentTanni   '生徒_単位制
        eNinteiSinsei   '認定_新規　申請追加（変更、納付指導編でもなし）
        eNinteiKekka    '認定_結果
        eNinteiSinseiTanni  '認定_新規_単位制
        eNinteiKekkaTanni   '認定_結果_単位制
        eHenkouGroupInfo    '認定_変更者グループ情報
        eSyunyuJoukyou  '収入状況届出_新規
        eSyunyuCsv '収入状況届出_CSV
        ''' <summary>
        ''' This member is implicitly 9. A new member added after it without a value would take 10,
        ''' which is the only free number before the explicit 11.
        ''' </summary>
        eHenkouShinsei  '交付_変更

        ''' <summary>
        ''' From here the values are set explicitly and do not match the folder number prefixes. For
        ''' example, this kind uses 11 while its folder is 06_交付申請_学校_県, and 11 is the 県_国 folder.
        ''' Never derive a folder name from an enum value.
        ''' </summary>
        eKoufuSchoolTdfk = 11 '交付申請_学校_県
        eKoufuTdfkSchool = 12 '交付決定_県_学校

        ''' <summary>
        ''' The values 13 and 14 are used here while the matching folders are numbered 14 and 15.
        ''' Map kinds to folders by name only, not by number.
        ''' </summary>
        eHenkouKoufuSchoolTdfk = 13  '変更交付_学校_県
        eHenkouKoufuTdfkSchool = 14   '変更交付決定_県_学校

        ''' <summary>
        ''' 18 is set explicitly, so 15 to 17 and 10 are unused values of this enum.
        ''' </summary>
        eJissekiHoukoku = 18 '実績報告

    End Enum

    ''' <summary>
    ''' CSV構造体(生徒用)
    ''' </summary>
    Public Structure csvInStudent
        ''' <summary>
        ''' As a Structure this is copied field by field on assignment and on ByVal passing, so
        ''' edits to a copy never reach the original. Every String field starts as Nothing, not as
        ''' an empty string, and intState starts at 0.
        ''' </summary>
        Dim strNo As String
        Dim strName As String
        Dim strKana As String
        Dim strBirthDay As String
        Dim strAddress As String
        Dim strStartDay As String
        Dim strJugyou As String
        Dim strGenmengaku As String
        Dim strSikyuuGendo As String
        Dim strShotokuKakuninP1 As String
        Dim strShotokuP1 As String
        Dim strShotokuKakuninP2 As String
        Dim strShotokuP2 As String
        Dim strKasanKubun As String
        Dim strBikou As String
        Dim intState As Integer
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>
    ''' CSV構造体(生徒_単位制)
    ''' </summary>
    Public Structure csvInStudentTanni
        ''' <summary>
        ''' This holds the same fields as csvInStudent plus the per-unit limit and the group
        ''' columns. intState sits after the group fields here, so copy between the two structures
        ''' by field name, not by position.
        ''' </summary>
        Dim strNo As String
        Dim strName As String
        Dim strKana As String
        Dim strBirthDay As String
        Dim strAddress As String
        Dim strStartDay As String
        Dim strJugyou As String
        Dim strGenmengaku As String
        Dim strSikyuuGendo As String
        ''' <summary>
        ''' This field exists only in the 単位制 layout. csvInStudent has no counterpart for it.
        ''' </summary>
        Dim strSikyuuGendoTanni As String
        Dim strShotokuKakuninP1 As String
        Dim strShotokuP1 As String
        Dim strShotokuKakuninP2 As String
        Dim strShotokuP2 As String
        Dim strKasanKubun As String
        Dim strBikou As String
        ''' <summary>
        ''' These five group columns correspond to the fields of csvInGroup, with strTanni and
        ''' strStartYears named differently.
        ''' </summary>
        Dim strGroupName As String
        Dim strTanni As String
        Dim strStartYears As String
        Dim strRishuuKikan As String
        Dim strGroupBikou As String
        Dim intState As Integer
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>
    ''' CSV構造体(グループ情報)
    ''' </summary>
    Public Structure csvInGroup
        ''' <summary>
        ''' One row of group information, keyed by this certification ID. It uses the same group
        ''' fields as the group header row in csvInHenkouShinsei, where the key is named strGroupId
        ''' instead.
        ''' </summary>
        Dim strCertificationId As String
        Dim strGroupName As String
        Dim strUnits As String
        Dim strGroupStartYm As String
        Dim strRegisterKikan As String
        Dim strGroupBikou As String
        ''' <summary>
        ''' This defaults to 0 like the intState in the student structures.
        ''' </summary>
        Dim intState As Integer
    End Structure

    ''' <summary>
    ''' CSV構造体（変更決定）
    ''' </summary>
    Public Structure csvInHenkouKoufuKettei


        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' Rows one and two carry the same header fields in every file-level structure in this
        ''' class. A change to the header layout has to be made in each structure that repeats these
        ''' fields.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        ''' <summary>
        ''' The row-three school fields are identical across the 交付, 変更, 実績 and 予定者 structures. Keep
        ''' them in the same set and order in each, so reading and writing stays uniform.
        ''' </summary>
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード 
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        'CSV四行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyTimes As String             '申請回数

        'CSV五行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyBunsyoNo As String          '申請文書番号
        ''' <summary>
        ''' The decision number and decision day appear only in the decision layouts. The
        ''' application layouts csvInHenkouKoufuShinsei and csvInKoufuShinsei carry only the
        ''' application number and day.
        ''' </summary>
        Dim strDecideBunsyoNo As String         '決定文書番号
        Dim strApplyDay As String               '申請日
        Dim strDecideDay As String              '決定日

        'CSV六行目（高等学校 等就学支援金交付申請書.）
        Dim strStudentNum As String             '生徒数
        Dim strApplyAmount As String            '申請額
        ''' <summary>
        ''' Application and decision amounts are kept side by side as text. An empty cell and "0"
        ''' therefore stay distinct until a caller converts them.
        ''' </summary>
        Dim strDecideAmount As String           '決定額
        Dim strApplyAmountSum As String         '申請額計
        Dim strDecideAmountSum As String        '決定額計

        'CSV七行目（高等学校 等就学支援金交付申請書.）
        Dim strBikou As String                  '備考

        'CSV八行目（高等学校 等就学支援金交付決定書.）
        Dim strSetValue9 As String
        Dim strSetValue10 As String

    End Structure

    ''' <summary>
    ''' CSV構造体（変更申請）
    ''' </summary>
    Public Structure csvInHenkouKoufuShinsei

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This is the same header as csvInHenkouKoufuKettei, without the decision fields in rows
        ''' five and six.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        'CSV四行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyTimes As String             '申請回数

        'CSV五行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyBunsyoNo As String          '申請文書番号
        ''' <summary>
        ''' No decision number or decision day here, unlike the 決定 layout of the same file kind.
        ''' </summary>
        Dim strApplyDay As String               '申請日

        'CSV六行目（高等学校 等就学支援金交付申請書.）
        Dim strStudentNum As String             '生徒数
        Dim strApplyAmount As String            '申請額
        Dim strApplyAmountSum As String         '申請額計

        'CSV七行目（高等学校 等就学支援金交付申請書.）
        Dim strBikou As String                  '備考

        'CSV八行目（高等学校 等就学支援金交付決定書.）
        Dim strCertificationId As String        '【高校 等】就学支援金交付申請書.認定ID
        Dim strShinseiSerialNumber As String    '【高校 等】就学支援金交付申請書.シリアル番号
        Dim strStartYm As String                '【高校 等】就学支援金交付申請書.開始年月
        ''' <summary>
        ''' ArrayList is a reference type, so this field starts as Nothing and must be created
        ''' before any Add. Copying the structure copies only the reference, so both copies then
        ''' share one month list.
        ''' </summary>
        Dim aryMonth As System.Collections.ArrayList '【高校 等】就学支援金交付申請書.月
        ''' <summary>
        ''' The sum fields are separate text values. Nothing in this structure ties them to the
        ''' entries of aryMonth, so whoever fills the structure must set both and keep them
        ''' consistent.
        ''' </summary>
        Dim strDecideBaseSum As String          '【高校 等】就学支援金交付申請書.決定額　基本額　計
        Dim strDecideAddaSum As String          '【高校 等】就学支援金交付申請書.決定額　加算額a 計
        Dim strDecideAddbSum As String          '【高校 等】就学支援金交付申請書.決定額　加算額b 計
        Dim strDecideAddcSum As String          '【高校 等】就学支援金交付申請書.決定額　加算額c 計
        Dim strDecideSum As String              '【高校 等】就学支援金交付申請書.決定額　計

    End Structure

    ''' <summary>
    ''' CSV構造体（変更認定）
    ''' </summary>
    Public Structure csvInHenkouShinsei

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This uses the same two header rows and the same school row as the other file-level
        ''' structures, followed by the new-application row and the group row.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用


        'CSV八行目（新規申請ヘッダ）
        '------------------------------
        Dim strCreditFlag As String             '新規申請時_認定_チェック
        ''' <summary>
        ''' The new-application row combines the certification fields with the 【申請】 fields on one
        ''' line, so a single value of this structure holds both.
        ''' </summary>
        Dim strCertificationId As String        '新規申請時_認定_認定ID
        Dim strRegisterId As String             '新規申請時_認定_登録ID
        Dim strName As String                   '新規申請時_認定_氏名
        Dim strNameKana As String               '新規申請時_認定_氏名(カナ)
        Dim strBirthDay As String               '新規申請時_認定_生年月日
        Dim strAddress As String                '新規申請時_認定_住所
        Dim strCourse As String                 '新規申請時_認定_課程
        Dim strApplyDay As String               '新規申請時_認定_認定申請日
        Dim strCertificateDay As String         '新規申請時_認定_資格認定日
        Dim strCBunsyoNoOk As String            '新規申請時_認定_資格認定文書番号
        Dim strCertificateStatus As String      '新規申請時_認定_資格認定結果
        Dim strReason As String                 '新規申請時_認定_認定理由
        Dim strCreditUnitFees As String         '新規申請時_認定_認定年間授業料
        Dim strCreditReduceFees As String       '新規申請時_認定_年額減免額
        Dim strMonthGendo As String             '新規申請時_認定_月額支給限度額
        Dim strCreditRegisterKikan As String    '新規申請時_認定_登録期間
        Dim strCreditRegisterUnits As String    '新規申請時_認定_登録単位数
        Dim strFees As String                   '新規申請時_認定_支給額計(備考⑤)＝決定の月額×進級時の登録単位数
        Dim strReduceAmount As String           '新規申請時_認定_授業料減免（月額減免額）
        Dim strPlanBaseAmount As String         '新規申請時_認定_決定額_基本額
        Dim strPlanAddAmount As String          '新規申請時_認定_決定額_加算額a
        Dim strPlanPayAmount As String          '新規申請時_認定_決定額_加算額b
        Dim strStartDt As String                '新規申請時_認定_開始年月
        Dim strZankikan As String               '新規申請時_認定_残り期間
        Dim strYearGendoUnits As String         '新規申請時_認定_年単位限度単位数
        Dim strAllUnits As String               '新規申請時_認定_修業総単位数
        Dim strYearUnitsKikanStart As String    '新規申請時_認定_年単位数algin開始月
        Dim strYearUnitsKikanEnd As String      '新規申請時_認定_年単位数algin終了月
        Dim strRuisekiUnits As String           '新規申請時_認定_累積単位数
        Dim strBikou As String                  '新規申請時_認定_【認定】備考
        Dim strCertificationIdFlg As String     '新規申請時_認定_認定登録済みフラグ
        Dim strDate1 As String                  '【申請】申請日
        Dim strDate2 As String                  '【申請】決定日
        Dim strShinseiSerialNumber As String    '【申請】シリアル番号
        Dim strShinseiApplyDay As String        '【申請】認定・理由(申請結果)
        Dim strShinseiApplyKubun As String      '【申請】申請区分
        Dim strShinseiStartYm As String         '【申請】開始年月
        Dim strShinseiStatus As String          '【申請】状態
        Dim strShinseiDecideDay As String       '【申請】決定日
        Dim strShinseiSetValue As String        '【申請】月額表_年額
        Dim strShinseiSetValue2 As String       '【申請】月額表_月額計
        ''' <summary>
        ''' Monthly amounts are separate named fields in this layout instead of the aryMonth list
        ''' used by the 交付 and 実績 structures. Code that handles both shapes must read them
        ''' differently.
        ''' </summary>
        Dim strShinseiSetValue3 As String       '【申請】月額表_4月額
        Dim strShinseiSetValue4 As String       '【申請】月額表_5月額
        Dim strShinseiSetValue5 As String       '【申請】月額表_6月額
        Dim strShinseiSetValue6 As String       '【申請】月額表_7月額
        Dim strShinseiSetValue7 As String       '【申請】月額表_8月額
        Dim strShinseiSetValue8 As String       '【申請】月額表_9月額
        Dim strShinseiSetValue9 As String       '【申請】月額表_10月額
        Dim strShinseiSetValue10 As String      '【申請】月額表_11月額
        Dim strShinseiReason As String          '【申請】月額表_翌年度4月額
        Dim strShinseiSchoolSerialNumber As String '【申請】学校_シリアル番号
        Dim strShinseiBikou As String           '【申請】備考
        '------------------------------

        'CSV9行目（グループ情報ヘッダ）
        '------------------------------
        Dim strGroupId As String                'グループ_認定ID
        ''' <summary>
        ''' These group fields mirror csvInGroup, but the certification key is named strGroupId
        ''' here.
        ''' </summary>
        Dim strGroupName As String              'グループ_グループ名
        Dim strUnits As String                  'グループ_単位数
        Dim strGroupStartYm As String           'グループ_開始年月
        Dim strRegisterKikan As String          'グループ_登録期間
        Dim strGroupBikou As String             'グループ_備考
        '------------------------------

    End Structure

    ''' <summary>
    ''' CSV構造体（実績報告）
    ''' </summary>
    Public Structure csvInJissekiHoukoku
        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This uses the same header rows and school row as the 交付 structures. Only the rows from
        ''' four onward differ.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String           'コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用


        'CSV４行目（今回分）
        Dim strJissekiBunsyoNo As String        '文書番号(実績報告)
        ''' <summary>
        ''' Row four holds the values for the current report. Row five holds the totals for the
        ''' year.
        ''' </summary>
        Dim strJissekiDecideDay As String       '決定日(実績報告)
        Dim strJissekiStatus As String          '状態(実績報告)
        Dim strJissekiStudentCnt As String      '生徒数(実績報告)
        Dim strJissekiAmount As String          '実績額(実績報告)

        'CSV五行目（今年度分）
        Dim strKanendoApplyTimes As String      '申請回数(実績報告)
        Dim strKanendoApplyKingaku As String    '申請額(実績報告)
        Dim strKanendoDecideKingaku As String   '決定額(実績報告)
        Dim strKanendoBikou As String           '備考(実績報告)

        'CSV六行目（申請）
        Dim strShinseiSerialNumber As String    'シリアル番号(申請)
        Dim strShinseiApplyDay As String        '申請日(申請)
        Dim strShinseiApplyKubun As String      '申請区分(申請)
        Dim strShinseiStartYm As String         '開始年月(申請)
        Dim strShinseiStatus As String          '状態(申請)
        ''' <summary>
        ''' Only months 9 and 10 have named fields in this row. The full set of monthly amounts goes
        ''' in aryMonth.
        ''' </summary>
        Dim strShinseiSetValue9 As String       '月９(申請)
        Dim strShinseiSetValue10 As String      '月１０(申請)

        'CSV七行目（認定ID）
        Dim strCertificationId As String        '申請・認定ID
        Dim strApplyBunsyoNo As String          '申請・文書番号
        Dim strDecideBunsyoNo As String         '決定・文書番号
        Dim strApplyKingaku As String           '申請・申請額

        ''' <summary>
        ''' As in the other layouts, this ArrayList is Nothing until created. A structure copy
        ''' shares the same list object, so filling the months through one copy changes what the
        ''' other sees.
        ''' </summary>
        Dim aryMonth As System.Collections.ArrayList '（月額）　　　　　　　※配列
        Dim strDecideBaseSum As String          '決定額　基本額　計
        Dim strDecideAddaSum As String          '決定額　加算額a 計
        Dim strDecideAddbSum As String          '決定額　加算額b 計
        Dim strDecideAddcSum As String          '決定額　加算額c 計
        Dim strDecideSum As String              '決定額　計

        'CSV八行目（備考）
        Dim strBikou As String                  '申請・備考

    End Structure

    ''' <summary>
    ''' CSV構造体（交付決定）
    ''' </summary>
    Public Structure csvInKoufuKettei

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' The field set matches csvInHenkouKoufuKettei exactly. A change to one of these layouts
        ''' should be checked against the other.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード 
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        'CSV四行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyTimes As String             '申請回数

        'CSV五行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyBunsyoNo As String          '申請文書番号
        Dim strDecideBunsyoNo As String         '決定文書番号
        Dim strApplyDay As String               '申請日
        Dim strDecideDay As String              '決定日

        'CSV六行目（高等学校 等就学支援金交付申請書.）
        Dim strStudentNum As String             '生徒数
        Dim strApplyAmount As String            '申請額
        Dim strDecideAmount As String           '決定額
        Dim strApplyAmountSum As String         '申請額計
        Dim strDecideAmountSum As String        '決定額計

        'CSV七行目（高等学校 等就学支援金交付申請書.）
        Dim strBikou As String                  '備考

        'CSV八行目（高等学校 等就学支援金交付決定書.）
        Dim strSetValue9 As String
        Dim strSetValue10 As String

    End Structure

    ''' <summary>
    ''' CSV構造体（交付申請）
    ''' </summary>
    Public Structure csvInKoufuShinsei

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' The field set matches csvInHenkouKoufuShinsei except for the two per-person document
        ''' number fields below.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        'CSV四行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyTimes As String             '申請回数

        'CSV五行目（高等学校 等就学支援金交付申請書.）
        Dim strApplyBunsyoNo As String          '申請文書番号
        Dim strApplyDay As String               '申請日

        'CSV六行目（高等学校 等就学支援金交付申請書.）
        Dim strStudentNum As String             '生徒数
        Dim strApplyAmount As String            '申請額
        Dim strApplyAmountSum As String         '申請額計

        'CSV七行目（高等学校 等就学支援金交付申請書.）
        Dim strBikou As String                  '備考

        'CSV八行目（高等学校 等就学支援金交付決定書.）
        Dim strCertificationId As String        '【高校 等】就学支援金交付申請書.認定ID
        Dim strShinseiSerialNumber As String    '【高校 等】就学支援金交付申請書.シリアル番号
        Dim strStartYm As String                '【高校 等】就学支援金交付申請書.開始年月
        ''' <summary>
        ''' These two document number fields are present only in this layout, not in
        ''' csvInHenkouKoufuShinsei.
        ''' </summary>
        Dim strKojinApplyBunsyoNo As String     ' 2016/12/5 追加要件加入 
        Dim strKojinDecideBunsyoNo As String    ' 2016/12/5 追加要件加入 
        ''' <summary>
        ''' The month list is a shared reference like the other aryMonth fields. It is Nothing in a
        ''' default structure, and copies of the structure share one list.
        ''' </summary>
        Dim aryMonth As System.Collections.ArrayList '【高校 等】就学支援金交付決定書.月

        Dim strDecideBaseSum As String          '【高校 等】就学支援金交付決定書.決定額　基本額　計
        Dim strDecideAddaSum As String          '【高校 等】就学支援金交付決定書.決定額　加算額a 計
        Dim strDecideAddbSum As String          '【高校 等】就学支援金交付決定書.決定額　加算額b 計
        Dim strDecideAddcSum As String          '【高校 等】就学支援金交付決定書.決定額　加算額c 計
        Dim strDecideSum As String              '【高校 等】就学支援金交付決定書.決定額　計

    End Structure

    ''' <summary>
    ''' CSV構造体（認定確認）
    ''' </summary>
    Public Structure csvInNinteiKakunin
        ''' <summary>
        ''' This flat layout has no two-row header or school row. The file name and the counters sit
        ''' directly beside the per-person fields.
        ''' </summary>
        Dim strCSVFileName As String     'CSVファイル名

        Dim strSinSeiKai As String       '申請回数
        Dim strSyuuseiKai As String      '修正回数 2016/12/05 追加要件
        Dim strCerDay As String          '認定日
        Dim strTargetYear As String      '対象年度
        Dim strNinteiNo As String        '認定番号
        Dim strName As String            '氏名
        Dim strKana As String            '氏名（カナ）
        Dim strKahi As String            '課程
        Dim strKahiRiyuu As String       '課程選択理由
        Dim strBunshoBangou As String    '文書番号
        Dim strNinteibi As String        '資格認定日
        Dim strBirthDay As String        '生年月日
        Dim strAddress As String         '住所
        Dim strKatei As String           '課程
        Dim strStartDay As String        '開始年月
        Dim strJugyou As String          '年間授業料（限度額）
        Dim strGenmengaku As String      '授業料減免額
        Dim strGendogaku As String       '月額支給限度額
        Dim strSikyuugaku As String      '支給額
        Dim strSikyuuGendo As String     '支給限度額
        Dim strShotokuKakuninP1 As String    '配偶者年収有無
        Dim strShotokuP1 As String    '配偶者年収
        Dim strShotokuKakuninP2 As String    '配偶者割増有無 (割増年収)
        Dim strShotokuP2 As String      '配偶者割増分 　 (割増年収)
        ''' <summary>
        ''' The total is stored as its own text field. Nothing here computes it from strShotokuP1 or
        ''' strShotokuP2.
        ''' </summary>
        Dim strShotokuTotal As String    '年収　 (合計)
        Dim strKasanKubun As String      '加算区分
        Dim strBikou As String           '備考
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>
    ''' CSV構造体（認定結果）
    ''' </summary>
    ''' <remarks>
    ''' <para>更新情報：2016/12/28</para>
    '''                 修正回数・備考①・備考②・備考③の追加（項目定義書：5.2 データ定義）対応
    ''' </remarks>
    Public Structure csvInNinteiKekkaTanni
        ''' <summary>
        ''' This holds the fields of csvInNinteiKakunin, except the income total, plus the
        ''' registered units and the two 単位制 limit fields. The group columns are at the end.
        ''' </summary>
        Dim strCSVFileName As String     'CSVファイル名

        Dim strCerDay As String          '認定日
        Dim strTargetYear As String      '対象年度
        Dim strSinSeiKai As String       '申請回数 
        Dim strSyuuseiKai As String      '修正回数 2016/12/05 追加要件
        Dim strNinteiNo As String        '認定番号
        Dim strName As String            '氏名
        Dim strKana As String            '氏名（カナ）
        Dim strKahi As String            '課程
        Dim strKahiRiyuu As String       '課程選択理由
        Dim strBunshoBangou As String    '文書番号
        Dim strNinteibi As String        '資格認定日
        Dim strBirthDay As String        '生年月日
        Dim strAddress As String         '住所
        Dim strKatei As String           '課程
        Dim strStartDay As String        '開始年月
        Dim strJugyou As String          '年間授業料（限度額）
        Dim strGenmengaku As String      '授業料減免額
        Dim strGendogaku As String       '月額支給限度額
        Dim strTourokuTanni As String    '登録単位数
        Dim strSikyuugaku As String      '支給額
        Dim strSikyuuGendo As String     '支給限度額
        ''' <summary>
        ''' The two limits, for the enrolment period and for the whole course, are separate fields
        ''' and are not derived from each other here.
        ''' </summary>
        Dim strSikyuuGendoNendo As String '年区リンク 支給限度額(在籍期間内)
        Dim strSikyuuGendoZentai As String '年区リンク 支給限度額(修業年限内)
        Dim strShotokuKakuninP1 As String    '配偶者年収有無
        Dim strShotokuP1 As String    '配偶者年収
        Dim strShotokuKakuninP2 As String    '配偶者割増有無
        Dim strShotokuP2 As String    '配偶者割増分
        Dim strKasanKubun As String      '加算区分
        Dim strBikou As String           '備考
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String

        '単位制用追加
        '2016/12/28 項目定義書反映 START
        Dim strGroupName As String       'グループ名（フリガナ）
        Dim strTanni As String           '単位数（修業期間）
        Dim strGroupStartYears As String 'グループ開始年月
        Dim strRishuuKikan As String     '履修期間（未使用）
        Dim strGroupBikou As String      'グループ備考
        '2016/12/28 項目定義書反映 END
        '単位制用追加END
    End Structure

    ''' <summary>
    ''' CSV構造体（実績通知書.）
    ''' </summary>
    Public Structure csvInShikyuJissekiTsuchi


        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String            'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This has the same header and school rows as the other file-level structures. The report
        ''' values follow from row four onward.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        'CSV四行目～
        Dim strBunsyoNo As String           '文書番号
        Dim strDecideDay As String          '決定日
        Dim strStatus As String             '状態
        Dim strStudentCnt As String         '生徒数
        Dim strJisseikiAmount As String     '実績額
        Dim strBikou As String              '備考
        Dim strConfirmDay As String         '確認日

    End Structure

    ''' <summary>
    ''' CSV構造体（資格認定予定者リスト（生徒））
    ''' </summary>
    Public Structure csvInSikyuuSinsa

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String             'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' The header and school rows are repeated in each value, so one value holds one student
        ''' line together with its file-level header.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        ''' <summary>
        ''' The per-student fields start here and match csvInNinteiKakunin, except that a serial
        ''' number replaces the course-choice and document fields.
        ''' </summary>
        Dim strNinteiNo As String    '認定番号
        Dim strToosiNo As String    '通し番号
        Dim strName As String         '氏名
        Dim strKana As String        '氏名（カナ）
        Dim strBirthDay As String        '生年月日
        Dim strAddress As String         '住所
        Dim strKatei As String           '課程
        Dim strStartDay As String        '開始年月
        Dim strJugyou As String          '年間授業料（限度額）
        Dim strGenmengaku As String      '授業料減免額
        Dim strGendogaku As String       '月額支給限度額
        Dim strSikyuugaku As String      '支給額
        Dim strSikyuuGendo As String     '支給限度額
        Dim strShotokuKakuninP1 As String    '配偶者年収有無
        Dim strShotokuP1 As String    '配偶者年収
        Dim strShotokuKakuninP2 As String    '配偶者割増有無 (割増年収)
        Dim strShotokuP2 As String      '配偶者割増分 　 (割増年収)
        Dim strShotokuTotal As String    '年収　 (合計)
        Dim strKasanKubun As String      '加算区分
        Dim strBikou As String           '備考 2016/12/28 項目定義書反映
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>
    ''' CSV構造体（資格認定予定者リスト（単位制））
    ''' </summary>
    Public Structure csvInSikyuuSinsaTanni

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String             'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This is the same as csvInSikyuuSinsa, plus registered units, the two 単位制 limits and the
        ''' group columns.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用

        Dim strNinteiNo As String    '認定番号
        Dim strToosiNo As String    '通し番号
        Dim strName As String         '氏名
        Dim strKana As String        '氏名（カナ）
        Dim strBirthDay As String        '生年月日
        Dim strAddress As String         '住所
        Dim strKatei As String           '課程
        Dim strStartDay As String        '開始年月
        Dim strJugyou As String          '年間授業料（限度額）
        Dim strGenmengaku As String      '授業料減免額
        Dim strGendogaku As String       '月額支給限度額
        Dim strTourokutani As String     '登録単位数
        Dim strSikyuugaku As String      '支給額
        Dim strSikyuuGendo As String     '支給限度額
        Dim strGendoTaniNen As String    '支給限度額　単位制(在籍期間内)
        Dim strGendoTaniAll As String    '支給限度額　単位制(修業年限内)
        Dim strShotokuKakuninP1 As String    '配偶者年収有無
        Dim strShotokuP1 As String    '配偶者年収
        Dim strShotokuKakuninP2 As String    '配偶者割増有無
        Dim strShotokuP2 As String    '配偶者割増分
        Dim strShotokuTotal As String    '年収　 (合計)
        Dim strKasanKubun As String      '加算区分
        Dim strBikou As String           '備考 2016/12/28 項目定義書反映
        Dim strGroupName As String       'グループ名（フリガナ）
        Dim strTanni As String           '単位数（修業期間）
        Dim strGroupStartYears As String 'グループ開始年月
        Dim strRishuuKikan As String     '履修期間（未使用）
        Dim strGroupBikou As String      'グループ備考 2016/12/28 項目定義書反映
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>
    ''' CSV構造体（収入状況届出）
    ''' </summary>
    Public Structure csvInSyunyuCsv
        ''' <summary>
        ''' This flat income-report row has no file header and no school fields, unlike
        ''' csvInSyunyuJoukyou.
        ''' </summary>
        Dim strNinteiNo As String        '認定番号
        Dim strName As String            '氏名
        Dim strCertificationStatus As String        '状態
        Dim strStartYm As String        '開始年月
        Dim strShotokuKakuninP1 As String    '配偶者年収有無
        Dim strShotokuP1 As String    '配偶者年収
        Dim strShotokuKakuninP2 As String    '配偶者割増有無
        Dim strShotokuP2 As String    '配偶者割増分
        Dim strBikou As String           '備考 
        ''' <summary>
        ''' Declared as String in this structure, whereas intState is Integer in the student and
        ''' group structures. Values moved between them need a conversion.
        ''' </summary>
        Dim intState As String
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String
    End Structure

    ''' <summary>  
    ''' CSV構造体（収入状況届出）
    ''' </summary>
    Public Structure csvInSyunyuJoukyou

        '**** 上部項目(2行分) ****
        Dim strCSVFileName As String             'CSVファイル名

        'CSV一行目（上部項目）
        Dim strCerDay As String                 '処理日時
        ''' <summary>
        ''' This uses the full header and school rows, followed by one income-report line that
        ''' carries both 段１ and 段２ fields.
        ''' </summary>
        Dim strTargetYear As String             '年度
        Dim strSinSeiKai As String              '回数
        Dim strSyuuseiKai As String             '修正回

        'CSV二行目（上部項目）
        Dim strSettisyaTdkfId As String         '設置者_都道府県ID
        Dim strSettisyaKbn As String            '設置者_都道府県コード
        Dim strSettisyaId As String             '設置者_都道府県コード
        Dim strSettisyaName As String           '設置者_申請者名
        Dim strSettisyaDaihyoYaku As String     '設置者_代表者役職
        Dim strSettisyaDaihyoName As String     '設置者_代表者名
        Dim strSettisyaPostNumber As String     '設置者_郵便番号
        Dim strSettisyaAddress1 As String       '設置者_所在地_1
        Dim strSettisyaAddress2 As String       '設置者_所在地_2
        Dim strSettisyaAddress3 As String       '設置者_所在地_3


        '**** 基本項目(3行分) ****

        'CSV三行目（全体項目）
        Dim strSchoolTdkfId As String         'このヘッダーにある任意の項目入れてください
        Dim strSchoolSyu As String            '学校_就学支援金等教育施設コード
        Dim strSchoolId As String             '学校_就学支援金等教育施設コード
        Dim strSchoolCourse As String         '学校_コース
        Dim strSchoolName As String           '学校_学校名
        Dim strSchoolSettisyaKbn As String    '学校_設置者コード
        Dim strSchoolSettisyaId As String     '学校_設置者コード　※CSV内枠２にある
        Dim strSchoolDaihyoYaku As String     '学校_代表者役職
        Dim strSchoolDaihyoName As String     '学校_代表者名
        Dim strSchoolAddress1 As String       '学校_所在地_1
        Dim strSchoolAddress2 As String       '学校_所在地_2
        Dim strSchoolAddress3 As String       '学校_所在地_3
        Dim strSchoolMonthFees As String      '学校_月額
        Dim strSchoolUnitFees As String       '学校_単位
        Dim strSchoolInji As String           '学校_所在地_印字用


        Dim strNinteiNo As String        '認定番号
        Dim strSerialNumber As String    'シリアル番号
        Dim strCreditFlg As String        '段１・段２	※CSV内枠２にある	1:段１、2:段２
        Dim strToosiNo As String        '通し番号
        Dim strName As String            '氏名
        Dim strKana As String            '氏名（カナ）
        Dim strCertificationStatus As String        '状態
        Dim strReason As String        '理由
        Dim strCBunsyoNo As String        '文書番号
        Dim strCertificateDay As String        '資格認定日
        Dim strBirthDay As String        '生年月日
        Dim strAddress As String         '住所
        Dim strKatei As String           '課程
        Dim strApplyDay As String         '申請日
        Dim strStartYm As String        '開始年月
        ''' <summary>
        ''' Fields marked (段２) belong with strCreditFlg value 2. Fields marked (段１) belong with
        ''' value 1.
        ''' </summary>
        Dim strCreditUnitFees As String         '(段２)認定年間授業料
        Dim strCreditReduceFees As String       '(段２)認定年間授業料減免
        Dim strUnitGendogaku As String      'max月額限度額
        Dim strTourokutani As String    '登録単位数
        Dim strFees As String    '(段１)支給額
        Dim strReduceAmount As String       '(段２)授業料減免(月額)
        Dim strMonthGendogaku As String    '(段２)月額限度額
        Dim strSikyuugaku As String      '(段２)支給額
        Dim strSikyuuGendo As String     '(段２)支給限度額
        Dim strGendoTaniNen As String    '(段２)支給限度額　単位制(在籍期間内)
        Dim strGendoTaniAll As String    '(段２)支給限度額　単位制(修業年限内)
        Dim strShotokuKakuninP1 As String    '(段２)配偶者年収有無
        Dim strShotokuP1 As String    '(段２)配偶者年収
        Dim strShotokuKakuninP2 As String    '(段２)配偶者割増有無
        Dim strShotokuP2 As String    '(段２)配偶者割増分
        Dim strKasanKubun As String      '加算区分
        Dim strBikou As String           '備考
        Dim strShinseiShinaiHito As String  '単独世帯
        Dim strShotokuP1_2 As String
        Dim strShotokuP2_2 As String

        '単位制用追加
        Dim strGroupName As String       'グループ名（フリガナ）
        Dim strTanni As String           '単位数（修業期間）
        Dim strGroupStartYears As String 'グループ開始年月
        Dim strRishuuKikan As String     '履修期間（未使用）
        Dim strGroupBikou As String      'グループ備考
        '単位制用追加
    End Structure

End Class
