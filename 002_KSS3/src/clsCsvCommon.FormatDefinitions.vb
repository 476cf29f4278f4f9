Option Strict On

Partial Public Class clsCsvCommon

    ''' <summary>
    ''' CSV共通項目・チェックフォーマット配列の取得
    ''' </summary>
    ''' <param name="iCsvType">読込みCSVタイプ（取込用　申請 or 通知・取込履歴用　申請 or 通知）</param>
    ''' <param name="iRowType">行タイプ（１行目 or ２行目 or データ行）</param>
    ''' <param name="rtnHt">データフォーマットを格納したhashtable</param>
    Public Shared Function getCsvChkFmt(ByVal iCsvType As Integer, ByVal iRowType As Integer, _
                                        ByRef rtnHt As Hashtable) As Boolean
        ' The Catch block rethrows, and bolRet becomes True only after the outer Select finishes,
        ' so this method never returns False. Failures reach the caller as exceptions, and a
        ' returned value is always True.
        Dim bolRet As Boolean = False

        ' rtnHt must already be a Hashtable. Calling Add on Nothing throws NullReferenceException.
        ' Hashtable.Add also throws ArgumentException when the key already exists, so the table
        ' must not already hold any key this branch adds. Calling twice with the same table for
        ' the same file type and row type throws on the first Add. The parameter is ByRef, but it
        ' is never reassigned, so the caller's own table is filled in place.
        Try
            ' Neither Select has a Case Else. An unknown file type, or a row type that a file type
            ' does not list, adds nothing and still returns True. The only sign of an unsupported
            ' combination is that rtnHt gains no entries. The handled file types are 2, 3, 4, 5,
            ' 7, 9, 11, 12, 14 and 18.
            Select Case iCsvType
                ' File type 2 lists row types 0 to 4, and row type 4 is its student row. It has no
                ' group row, so a call with row type 5 or higher for this file type leaves rtnHt
                ' unchanged and still returns True.
                Case 2  '通知CSV取込み
                    ' Each inner Select matches only literal non-negative Integer cases, so a
                    ' negative row type matches nothing in any file type and adds no entries.
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver null,1
                            ' Row type 0 uses String keys, each mapped to the same String: the set
                            ' of first-line markers this file type accepts, here "0" and "1". The
                            ' values are Strings rather than Object arrays, so code that casts
                            ' every value to Object() must handle row type 0 separately. The
                            ' String "0" and the Integer 0 are distinct Hashtable keys.
                            rtnHt.Add("0", "0")
                            ' Entries go in one Add at a time. If the caller's table already holds
                            ' "1" but not "0", the "0" entry is added and then this Add throws. An
                            ' exception can therefore leave rtnHt partly filled, because the Catch
                            ' below passes the exception on without removing what was already
                            ' added.
                            rtnHt.Add("1", "1")
                        ' Every file type in this method gives its header row these same five
                        ' columns, with only index 1 renamed. In each of them, column 0 is
                        ' required, has type code 1 and has maximum length 29.
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            ' From row type 1 on, each key is the Integer column index. Each value
                            ' is {column count of the row, column name, required flag (1 or 0),
                            ' data type code (1, 2 or 3), maximum length}. The first element
                            ' repeats the row's total column count on every entry; here there are
                            ' 5 entries, keys 0 to 4, each starting with 5. Adding or removing a
                            ' column means changing that count on every line of the row and
                            ' keeping the keys gapless from 0 to count minus 1. A Hashtable does
                            ' not enumerate in insertion order, so column order comes only from
                            ' the Integer keys. The keys are boxed Integers, so a lookup with a
                            ' Long or with the String "0" does not find them.
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            ' 申請日 has type code 3 and maximum length 0. Across this method, every
                            ' type code 2 and type code 3 column carries maximum length 0. A
                            ' nonzero maximum length therefore appears only on type code 1
                            ' columns.
                            rtnHt.Add(1, New Object() {5, "申請日", 1, 3, 0})
                            ' Indexes 2, 3 and 4 (処理年度, 申請回数 and 修正回数) are required type code 2
                            ' columns in every header row in this method, so only index 1 needs
                            ' per-file attention when the header changes.
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        ' All eleven columns of this row use type code 1 with a nonzero maximum
                        ' length. Indexes 0 to 3 are required, and 4 to 10 are optional.
                        Case 2  '学校設置者登録行（３行目）
                            ' The 11-column setter row and the 16-column school row below are
                            ' identical in file types 2, 4, 9, 7, 11, 12, 14 and 18. File types 3
                            ' and 5 have neither row. A change to one copy has to be repeated in
                            ' every other copy.
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            ' 都道府県コード has maximum length 3 here and at the same index 1 of the
                            ' school row, so the two rows agree on this code's width.
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            ' 学校設置者コード here has the same flag, type code and length (required, 1,
                            ' 4) as 設置者コード at index 7 of the school row. 設置者区分 at index 2 here
                            ' likewise matches index 6 there (required, 1, 1).
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            ' 代表者役職 and 代表者名 allow a maximum length of 60 here. The school row's
                            ' 役職 and 代表者 allow only 20, so the same kind of value has different
                            ' limits in the two rows.
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            ' 住所1 to 住所3 are three optional columns of length 100 each. The school
                            ' row repeats the same three columns with the same limits at indexes
                            ' 10 to 12.
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        ' In this 16-column row, indexes 0 to 4, 6 and 7 are required and the
                        ' other nine are optional.
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            ' 学校コード has maximum length 4 here, the same as 学校コード at index 1 of
                            ' this file type's student row.
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            ' 課程 and 学校種 are both required type code 1 columns of length 2. That
                            ' is the same length given to 学校種・課程等 in the student rows.
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            ' 役職 and 代表者 are optional with maximum length 20, a third of the 60
                            ' allowed for the matching columns of the setter row.
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            ' 月額授業料 and 単位授業料 are both optional type code 2 columns. The required
                            ' flag therefore lets a school line carry either one, both or neither.
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            ' 学校印字 is the row's last column, optional, with type code 1 and
                            ' maximum length 1.
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        ' Of these 24 columns, indexes 0 to 6, 8, 9 and 14 are required. 住所, the
                        ' four monthly amounts, and every column from 15 to 23 are optional.
                        Case 4  '生徒登録行（４行目～）
                            ' This 24-column student row and the one in file type 3 give 住所 length
                            ' 100. The student rows of file types 4, 5, 9 and 7 give it 200.
                            rtnHt.Add(0, New Object() {24, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {24, "学校コード", 1, 1, 4})
                            ' 登録番号 is required, has type code 1 and has maximum length 19 in every
                            ' row of this method that contains it. That covers the student, group
                            ' and decision rows of every file type.
                            rtnHt.Add(2, New Object() {24, "登録番号", 1, 1, 19})
                            ' 通し番号 is required with type code 1 and length 4, the same width as
                            ' 学校コード just before it.
                            rtnHt.Add(3, New Object() {24, "通し番号", 1, 1, 4})
                            rtnHt.Add(4, New Object() {24, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(5, New Object() {24, "ふりがな", 1, 1, 80})
                            ' 生年月日 and 開始年月 at index 9 are the only type code 3 columns in this
                            ' row, and both are required.
                            rtnHt.Add(6, New Object() {24, "生年月日", 1, 3, 0})
                            rtnHt.Add(7, New Object() {24, "住所", 0, 1, 100})
                            rtnHt.Add(8, New Object() {24, "学校種・課程等", 1, 1, 2})
                            rtnHt.Add(9, New Object() {24, "開始年月", 1, 3, 0})
                            ' The four monthly amount columns at 10 to 13 are optional type code 2
                            ' columns. 支給限度期間 at 14 is the only required type code 2 column in
                            ' this row.
                            rtnHt.Add(10, New Object() {24, "授業料（月額）", 0, 2, 0})
                            rtnHt.Add(11, New Object() {24, "減免額（月額）", 0, 2, 0})
                            rtnHt.Add(12, New Object() {24, "支給限度額（月額）", 0, 2, 0})
                            rtnHt.Add(13, New Object() {24, "支給額（月額）", 0, 2, 0})
                            ' 支給限度期間 is required with type code 2 in every student row that
                            ' contains it: file types 2, 3, 4, 5, 9 and 7.
                            rtnHt.Add(14, New Object() {24, "支給限度期間", 1, 2, 0})
                            ' 申請しない人（希望しない人） is a type code 1 column with maximum length 0. It has
                            ' this same flag, type code and length in the student rows of file
                            ' types 2, 3, 4, 5 and 7, and the file type 9 student row omits it.
                            rtnHt.Add(15, New Object() {24, "申請しない人（希望しない人）", 0, 1, 0})
                            ' The six guardian columns come in two groups of three. Each group is
                            ' a length-1 type code 1 confirmation column followed by two optional
                            ' type code 2 tax amounts. The same six columns, in the same order,
                            ' sit just before 所得制限・加算の区分 and 備考 in the student rows of file types
                            ' 2, 3, 4, 5 and 7.
                            rtnHt.Add(16, New Object() {24, "保護者1の所得確認", 0, 1, 1})
                            rtnHt.Add(17, New Object() {24, "保護者1の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(18, New Object() {24, "保護者1の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(19, New Object() {24, "保護者2の所得確認", 0, 1, 1})
                            rtnHt.Add(20, New Object() {24, "保護者2の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(21, New Object() {24, "保護者2の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(22, New Object() {24, "所得制限・加算の区分", 0, 1, 1})
                            ' 備考 is the last column of the student row, optional, with length 600.
                            ' The same 600 limit is used for 備考 in the student rows of file types
                            ' 3, 4, 5 and 7 and in every group row.
                            rtnHt.Add(23, New Object() {24, "備考", 0, 1, 600})
                    End Select
                ' File type 3 lists only row types 0 to 2. A call with row type 3 or higher for
                ' this file type adds nothing.
                Case 3  '通知CSV取込み履歴
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver 1
                            ' Only "1" is accepted on the first line of this file type.
                            rtnHt.Add("1", "1")
                        ' The header row here names index 1 通知日 rather than 申請日. Its flag, type
                        ' code and length are the same as in the file type 2 header.
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "通知日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '生徒登録行（３行目～）
                            ' This file type has no setter or school rows, so student rows are row
                            ' type 2. Row type is therefore not the line number and differs
                            ' between file types. The row is the notice student row without 通し番号
                            ' but with 認定可否, 認定可否の理由, 文書番号 and 認定日 added: 24 - 1 + 4 = 27 columns.
                            rtnHt.Add(0, New Object() {27, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {27, "学校コード", 1, 1, 4})
                            rtnHt.Add(2, New Object() {27, "登録番号", 1, 1, 19})
                            rtnHt.Add(3, New Object() {27, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(4, New Object() {27, "ふりがな", 1, 1, 80})
                            rtnHt.Add(5, New Object() {27, "認定可否", 1, 1, 2})
                            ' 認定可否の理由 allows a maximum length of 1200. That is the same limit
                            ' given to both 理由 columns of the file type 9 student row.
                            rtnHt.Add(6, New Object() {27, "認定可否の理由", 0, 1, 1200})
                            rtnHt.Add(7, New Object() {27, "文書番号", 1, 1, 40})
                            ' 認定日 is the only optional type code 3 column in this row. 生年月日 and
                            ' 開始年月 are required.
                            rtnHt.Add(8, New Object() {27, "認定日", 0, 3, 0})
                            rtnHt.Add(9, New Object() {27, "生年月日", 1, 3, 0})
                            rtnHt.Add(10, New Object() {27, "住所", 0, 1, 100})
                            rtnHt.Add(11, New Object() {27, "学校種・課程等", 1, 1, 2})
                            rtnHt.Add(12, New Object() {27, "開始年月", 1, 3, 0})
                            ' This column is spelled 授業料額（月額）, while the matching column in the
                            ' file type 2 student row is 授業料（月額）. Any lookup by column name has to
                            ' use the spelling of the file type in hand.
                            rtnHt.Add(13, New Object() {27, "授業料額（月額）", 0, 2, 0})
                            rtnHt.Add(14, New Object() {27, "減免額（月額）", 0, 2, 0})
                            rtnHt.Add(15, New Object() {27, "支給限度額（月額）", 0, 2, 0})
                            rtnHt.Add(16, New Object() {27, "支給額（月額）", 0, 2, 0})
                            rtnHt.Add(17, New Object() {27, "支給限度期間", 1, 2, 0})
                            rtnHt.Add(18, New Object() {27, "申請しない人（希望しない人）", 0, 1, 0})
                            rtnHt.Add(19, New Object() {27, "保護者1の所得確認", 0, 1, 1})
                            rtnHt.Add(20, New Object() {27, "保護者1の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(21, New Object() {27, "保護者1の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(22, New Object() {27, "保護者2の所得確認", 0, 1, 1})
                            rtnHt.Add(23, New Object() {27, "保護者2の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(24, New Object() {27, "保護者2の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(25, New Object() {27, "所得制限・加算の区分", 0, 1, 1})
                            rtnHt.Add(26, New Object() {27, "備考", 0, 1, 600})
                    End Select
                ' File type 4 lists row types 0 to 5. Row type 5 is its group row, which file
                ' types 2 and 3 do not have.
                Case 4  '申請CSV取込み
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver null,1
                            ' This file type accepts "0", "1" and "2" on the first line. File
                            ' types 7 and 9 accept the same set.
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                            rtnHt.Add("2", "2")
                        ' The header row uses 申請日 at index 1, as file types 2, 9, 7 and 11 do.
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "申請日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '生徒登録行（４行目～）
                            ' Compared with the 24-column notice student row, the four monthly
                            ' amount columns become four unit-based columns plus 支給額（月額）, and two
                            ' 支給限度単位 columns are added: 24 + 1 + 2 = 27. That matches the 27 of
                            ' the file type 3 student row, so a column count alone does not tell
                            ' these two layouts apart.
                            rtnHt.Add(0, New Object() {27, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {27, "学校コード", 1, 1, 4})
                            rtnHt.Add(2, New Object() {27, "登録番号", 1, 1, 19})
                            rtnHt.Add(3, New Object() {27, "通し番号", 1, 1, 4})
                            rtnHt.Add(4, New Object() {27, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(5, New Object() {27, "ふりがな", 1, 1, 80})
                            rtnHt.Add(6, New Object() {27, "生年月日", 1, 3, 0})
                            rtnHt.Add(7, New Object() {27, "住所", 0, 1, 200})
                            rtnHt.Add(8, New Object() {27, "学校種・課程等", 1, 1, 2})
                            rtnHt.Add(9, New Object() {27, "開始年月", 1, 3, 0})
                            ' Indexes 10 to 12 hold per-unit amount columns where the file type 2
                            ' student row has monthly amount columns at the same indexes. Reading
                            ' a given index therefore yields a differently named column depending
                            ' on the file type.
                            rtnHt.Add(10, New Object() {27, "授業料（単位あたり）", 0, 2, 0})
                            rtnHt.Add(11, New Object() {27, "減免額（単位あたり）", 0, 2, 0})
                            rtnHt.Add(12, New Object() {27, "支給限度額（単位あたり）", 0, 2, 0})
                            ' 登録単位数 is an optional type code 2 column at index 13. That pushes
                            ' 支給額（月額） to index 14, one later than in the file type 2 student row.
                            rtnHt.Add(13, New Object() {27, "登録単位数", 0, 2, 0})
                            rtnHt.Add(14, New Object() {27, "支給額（月額）", 0, 2, 0})
                            rtnHt.Add(15, New Object() {27, "支給限度期間", 1, 2, 0})
                            ' 支給限度単位／年度 and 支給限度単位／全体 use a full-width slash here and in file
                            ' types 5 and 9. File type 7 spells the same columns with an ASCII
                            ' slash, so names compared across these layouts do not match.
                            rtnHt.Add(16, New Object() {27, "支給限度単位／年度", 0, 2, 0})
                            rtnHt.Add(17, New Object() {27, "支給限度単位／全体", 0, 2, 0})
                            rtnHt.Add(18, New Object() {27, "申請しない人（希望しない人）", 0, 1, 0})
                            rtnHt.Add(19, New Object() {27, "保護者1の所得確認", 0, 1, 1})
                            rtnHt.Add(20, New Object() {27, "保護者1の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(21, New Object() {27, "保護者1の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(22, New Object() {27, "保護者2の所得確認", 0, 1, 1})
                            rtnHt.Add(23, New Object() {27, "保護者2の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(24, New Object() {27, "保護者2の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(25, New Object() {27, "所得制限・加算の区分", 0, 1, 1})
                            rtnHt.Add(26, New Object() {27, "備考", 0, 1, 600})
                        Case 5  '群登録行（５行目～）
                            ' The 7-column group row is identical here, in file type 5 (where it
                            ' is row type 3) and in file type 7. File type 9 inserts グループ番号 at
                            ' index 2, which makes 8 columns and moves グループ名 and every later
                            ' column up by one.
                            rtnHt.Add(0, New Object() {7, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {7, "登録番号", 1, 1, 19})
                            ' In the group row, every column except 備考 is required. グループ名 is its
                            ' only type code 1 column with a length limit other than 区分, 登録番号 and
                            ' 備考.
                            rtnHt.Add(2, New Object() {7, "グループ名", 1, 1, 20})
                            ' 単位数 and 履修期間 are required type code 2 columns. 開始年月 between them is
                            ' a required type code 3 column.
                            rtnHt.Add(3, New Object() {7, "単位数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {7, "開始年月", 1, 3, 0})
                            rtnHt.Add(5, New Object() {7, "履修期間", 1, 2, 0})
                            rtnHt.Add(6, New Object() {7, "備考", 0, 1, 600})
                    End Select
                ' File type 5 lists row types 0 to 3. It has no setter or school rows, and its
                ' group row is row type 3 rather than row type 5 as in file types 4, 9 and 7.
                Case 5  '申請CSV取込み履歴
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver 1
                            ' This file type accepts "1" and "2" but not "0" on the first line.
                            rtnHt.Add("1", "1")
                            rtnHt.Add("2", "2")
                        ' This header row uses 通知日 at index 1, as file type 3 does, instead of the
                        ' 申請日 of file type 4.
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "通知日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '生徒登録行（３行目～）
                            ' The application student row without 通し番号 but with 認定可否, 認定可否の理由,
                            ' 文書番号 and 認定日 added: 27 - 1 + 4 = 30 columns.
                            rtnHt.Add(0, New Object() {30, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {30, "学校コード", 1, 1, 4})
                            rtnHt.Add(2, New Object() {30, "登録番号", 1, 1, 19})
                            rtnHt.Add(3, New Object() {30, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(4, New Object() {30, "ふりがな", 1, 1, 80})
                            rtnHt.Add(5, New Object() {30, "認定可否", 1, 1, 2})
                            rtnHt.Add(6, New Object() {30, "認定可否の理由", 0, 1, 1200})
                            rtnHt.Add(7, New Object() {30, "文書番号", 1, 1, 40})
                            rtnHt.Add(8, New Object() {30, "認定日", 0, 3, 0})
                            rtnHt.Add(9, New Object() {30, "生年月日", 1, 3, 0})
                            ' 住所 has maximum length 200 here, matching the student row of file
                            ' type 4 that this layout extends.
                            rtnHt.Add(10, New Object() {30, "住所", 0, 1, 200})
                            rtnHt.Add(11, New Object() {30, "学校種・課程等", 1, 1, 2})
                            rtnHt.Add(12, New Object() {30, "開始年月", 1, 3, 0})
                            rtnHt.Add(13, New Object() {30, "授業料（単位あたり）", 0, 2, 0})
                            rtnHt.Add(14, New Object() {30, "減免額（単位あたり）", 0, 2, 0})
                            rtnHt.Add(15, New Object() {30, "支給限度額（単位あたり）", 0, 2, 0})
                            rtnHt.Add(16, New Object() {30, "登録単位数", 0, 2, 0})
                            rtnHt.Add(17, New Object() {30, "支給額（月額）", 0, 2, 0})
                            rtnHt.Add(18, New Object() {30, "支給限度期間", 1, 2, 0})
                            rtnHt.Add(19, New Object() {30, "支給限度単位／年度", 0, 2, 0})
                            rtnHt.Add(20, New Object() {30, "支給限度単位／全体", 0, 2, 0})
                            rtnHt.Add(21, New Object() {30, "申請しない人（希望しない人）", 0, 1, 0})
                            rtnHt.Add(22, New Object() {30, "保護者1の所得確認", 0, 1, 1})
                            rtnHt.Add(23, New Object() {30, "保護者1の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(24, New Object() {30, "保護者1の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(25, New Object() {30, "保護者2の所得確認", 0, 1, 1})
                            rtnHt.Add(26, New Object() {30, "保護者2の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(27, New Object() {30, "保護者2の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(28, New Object() {30, "所得制限・加算の区分", 0, 1, 1})
                            rtnHt.Add(29, New Object() {30, "備考", 0, 1, 600})
                        ' The group row is row type 3 in this file type. A caller that asks for
                        ' row type 5 here, as it would for file types 4, 9 and 7, receives no
                        ' entries.
                        Case 3  '群登録行（３行目～）
                            rtnHt.Add(0, New Object() {7, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {7, "登録番号", 1, 1, 19})
                            rtnHt.Add(2, New Object() {7, "グループ名", 1, 1, 20})
                            rtnHt.Add(3, New Object() {7, "単位数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {7, "開始年月", 1, 3, 0})
                            rtnHt.Add(5, New Object() {7, "履修期間", 1, 2, 0})
                            rtnHt.Add(6, New Object() {7, "備考", 0, 1, 600})
                    End Select
                ' File type 9 lists row types 0 to 5: header, setter, school, student and group
                ' rows, plus the first-line markers.
                Case 9  '支給・資格喪失CSV取込み
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver null,1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                            rtnHt.Add("2", "2")
                        ' The header row here is identical to the header of file type 4, including
                        ' 申請日 at index 1.
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "申請日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '生徒登録行（４行目～）
                            ' This 66-column student row has 単位制フラグ at index 1 where other student
                            ' rows have 学校コード, and it has no 学校コード column. Several names appear
                            ' twice: 申請日 (9 and 36), 理由 (13 and 51), 備考 (31 and 53), 申請連番 (35 and
                            ' 54), 授業料額（月額） (19 and 56) and 減免額（月額） (20 and 57). Only the index
                            ' tells these columns apart. The result-student row of file type 18
                            ' also has 66 columns but a different layout, so the count alone does
                            ' not identify the layout.
                            rtnHt.Add(0, New Object() {66, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {66, "単位制フラグ", 1, 1, 2})
                            rtnHt.Add(2, New Object() {66, "登録番号", 1, 1, 19})
                            rtnHt.Add(3, New Object() {66, "通し番号", 1, 1, 4})
                            rtnHt.Add(4, New Object() {66, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(5, New Object() {66, "ふりがな", 1, 1, 80})
                            rtnHt.Add(6, New Object() {66, "生年月日", 1, 3, 0})
                            ' 住所 has maximum length 200, as in the other application-side student
                            ' rows.
                            rtnHt.Add(7, New Object() {66, "住所", 0, 1, 200})
                            rtnHt.Add(8, New Object() {66, "学校種・課程等", 1, 1, 2})
                            ' This 申請日 column is optional, while the one at index 36 is required.
                            ' A lookup by name would pick up the wrong flag.
                            rtnHt.Add(9, New Object() {66, "申請日", 0, 3, 0})
                            ' 認定日 at index 10 is optional with type code 3. It is followed by an
                            ' optional 認定文書番号（認可） of length 40.
                            rtnHt.Add(10, New Object() {66, "認定日", 0, 3, 0})
                            rtnHt.Add(11, New Object() {66, "認定文書番号（認可）", 0, 1, 40})
                            ' This row has no 認定可否 column. 認定ステータス here is required, with type
                            ' code 1 and length 2.
                            rtnHt.Add(12, New Object() {66, "認定ステータス", 1, 1, 2})
                            ' The first 理由 allows length 1200, the same as the second 理由 at index
                            ' 51.
                            rtnHt.Add(13, New Object() {66, "理由", 0, 1, 1200})
                            rtnHt.Add(14, New Object() {66, "授業料（単位あたり）", 0, 2, 0})
                            rtnHt.Add(15, New Object() {66, "減免額（単位あたり）", 0, 2, 0})
                            ' Indexes 14 and 15 are per-unit amounts, but 支給限度額 at 16 is the
                            ' monthly form. This differs from file type 4, where all three of
                            ' these columns are per-unit.
                            rtnHt.Add(16, New Object() {66, "支給限度額（月額）", 0, 2, 0})
                            rtnHt.Add(17, New Object() {66, "登録期間", 0, 2, 0})
                            rtnHt.Add(18, New Object() {66, "登録単位数", 0, 2, 0})
                            ' 授業料額（月額） and 減免額（月額） at 19 and 20 have the same flag, type code and
                            ' length as their namesakes at 56 and 57. Only the index tells them
                            ' apart.
                            rtnHt.Add(19, New Object() {66, "授業料額（月額）", 0, 2, 0})
                            rtnHt.Add(20, New Object() {66, "減免額（月額）", 0, 2, 0})
                            ' 予定基準額, 予定加算額 and 予定支給額 are optional type code 2 columns.
                            rtnHt.Add(21, New Object() {66, "予定基準額", 0, 2, 0})
                            rtnHt.Add(22, New Object() {66, "予定加算額", 0, 2, 0})
                            rtnHt.Add(23, New Object() {66, "予定支給額", 0, 2, 0})
                            ' 受給開始年月 is required with type code 3. The row's 開始年月 is much later,
                            ' at index 38, and is also required.
                            rtnHt.Add(24, New Object() {66, "受給開始年月", 1, 3, 0})
                            rtnHt.Add(25, New Object() {66, "支給限度期間", 1, 2, 0})
                            rtnHt.Add(26, New Object() {66, "支給限度単位／年度", 0, 2, 0})
                            rtnHt.Add(27, New Object() {66, "支給限度単位／全体", 0, 2, 0})
                            ' 年単位期間開始 and 年単位期間終了 carry type code 2. 受給開始年月 and 開始年月 in the same
                            ' row carry type code 3.
                            rtnHt.Add(28, New Object() {66, "年単位期間開始", 0, 2, 0})
                            rtnHt.Add(29, New Object() {66, "年単位期間終了", 0, 2, 0})
                            ' 累計単位数 is an optional type code 2 column, like 登録単位数 at index 18.
                            rtnHt.Add(30, New Object() {66, "累計単位数", 0, 2, 0})
                            rtnHt.Add(31, New Object() {66, "備考", 0, 1, 600})
                            ' 認定番号仮番号フラグ is optional with type code 1 and length 1.
                            rtnHt.Add(32, New Object() {66, "認定番号仮番号フラグ", 0, 1, 1})
                            ' 日付１ and 日付２ are optional type code 3 columns.
                            rtnHt.Add(33, New Object() {66, "日付１", 0, 3, 0})
                            rtnHt.Add(34, New Object() {66, "日付２", 0, 3, 0})
                            ' 申請連番 is required with type code 2 here and again at index 54. Both
                            ' copies have identical attributes.
                            rtnHt.Add(35, New Object() {66, "申請連番", 1, 2, 0})
                            rtnHt.Add(36, New Object() {66, "申請日", 1, 3, 0})
                            ' 申請区分 and ステータス at 37 and 39 are required type code 1 columns of
                            ' length 2.
                            rtnHt.Add(37, New Object() {66, "申請区分", 1, 1, 2})
                            rtnHt.Add(38, New Object() {66, "開始年月", 1, 3, 0})
                            rtnHt.Add(39, New Object() {66, "ステータス", 1, 1, 2})
                            ' 決定日 is optional with type code 3.
                            rtnHt.Add(40, New Object() {66, "決定日", 0, 3, 0})
                            ' 設定値 to 設定値10 are ten consecutive type 1 columns, 41 to 50, each with
                            ' maximum length 0.
                            rtnHt.Add(41, New Object() {66, "設定値", 0, 1, 0})
                            rtnHt.Add(42, New Object() {66, "設定値2", 0, 1, 0})
                            rtnHt.Add(43, New Object() {66, "設定値3", 0, 1, 0})
                            rtnHt.Add(44, New Object() {66, "設定値4", 0, 1, 0})
                            rtnHt.Add(45, New Object() {66, "設定値5", 0, 1, 0})
                            rtnHt.Add(46, New Object() {66, "設定値6", 0, 1, 0})
                            rtnHt.Add(47, New Object() {66, "設定値7", 0, 1, 0})
                            rtnHt.Add(48, New Object() {66, "設定値8", 0, 1, 0})
                            rtnHt.Add(49, New Object() {66, "設定値9", 0, 1, 0})
                            rtnHt.Add(50, New Object() {66, "設定値10", 0, 1, 0})
                            rtnHt.Add(51, New Object() {66, "理由", 0, 1, 1200})
                            ' 学校連番 is required with type code 2, even though this row has no 学校コード
                            ' column.
                            rtnHt.Add(52, New Object() {66, "学校連番", 1, 2, 0})
                            rtnHt.Add(53, New Object() {66, "備考", 0, 1, 600})
                            rtnHt.Add(54, New Object() {66, "申請連番", 1, 2, 0})
                            ' 対象年度 is the last required column. Nineteen of this row's 66 columns
                            ' are required: 0 to 6, 8, 12, 24, 25, 35 to 39, 52, 54 and 55.
                            rtnHt.Add(55, New Object() {66, "対象年度", 1, 2, 0})
                            rtnHt.Add(56, New Object() {66, "授業料額（月額）", 0, 2, 0})
                            rtnHt.Add(57, New Object() {66, "減免額（月額）", 0, 2, 0})
                            ' From 58 to the end, every column is an optional type code 2 amount,
                            ' ending with 総支給額 at 65.
                            rtnHt.Add(58, New Object() {66, "支給額（月額）", 0, 2, 0})
                            rtnHt.Add(59, New Object() {66, "加算額（月額）", 0, 2, 0})
                            rtnHt.Add(60, New Object() {66, "合計額（月額）", 0, 2, 0})
                            rtnHt.Add(61, New Object() {66, "授業料額合計", 0, 2, 0})
                            rtnHt.Add(62, New Object() {66, "減免額合計", 0, 2, 0})
                            rtnHt.Add(63, New Object() {66, "支給額合計", 0, 2, 0})
                            rtnHt.Add(64, New Object() {66, "加算額合計", 0, 2, 0})
                            rtnHt.Add(65, New Object() {66, "総支給額", 0, 2, 0})
                        Case 5  '群登録行（４行目～）
                            ' This group row has 8 columns, with グループ番号 as a required type 2
                            ' column at index 2. The other group rows have 7 columns, so grouping
                            ' code cannot use one index map for both.
                            rtnHt.Add(0, New Object() {8, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {8, "登録番号", 1, 1, 19})
                            rtnHt.Add(2, New Object() {8, "グループ番号", 1, 2, 0})
                            rtnHt.Add(3, New Object() {8, "グループ名", 1, 1, 20})
                            rtnHt.Add(4, New Object() {8, "単位数", 1, 2, 0})
                            rtnHt.Add(5, New Object() {8, "開始年月", 1, 3, 0})
                            rtnHt.Add(6, New Object() {8, "履修期間", 1, 2, 0})
                            rtnHt.Add(7, New Object() {8, "備考", 0, 1, 600})
                    End Select
                ' File type 7 lists row types 0 to 5, in the same arrangement as file types 4 and
                ' 9.
                Case 7  '申請CSV取り込み履歴（金額モード）
                    Select Case iRowType
                        Case 0  '１行目の場合は、ver null,1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                            rtnHt.Add("2", "2")
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            ' The header row matches file types 4 and 9, with 申請日 at index 1.
                            rtnHt.Add(1, New Object() {5, "申請日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '生徒登録行（４行目～）
                            ' This 37-column student row carries both 受給開始年月 and 申請開始年月 as
                            ' required columns, and it adds 申請連番 at index 3.
                            rtnHt.Add(0, New Object() {37, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {37, "学校コード", 1, 1, 4})
                            rtnHt.Add(2, New Object() {37, "登録番号", 1, 1, 19})
                            rtnHt.Add(3, New Object() {37, "申請連番", 1, 2, 0})
                            ' 単位制フラグ has maximum length 1 here and 2 in the file type 9 student
                            ' row.
                            rtnHt.Add(4, New Object() {37, "単位制フラグ", 1, 1, 1})
                            rtnHt.Add(5, New Object() {37, "通し番号", 1, 1, 4})
                            rtnHt.Add(6, New Object() {37, "生徒氏名", 1, 1, 60})
                            rtnHt.Add(7, New Object() {37, "ふりがな", 1, 1, 80})
                            ' 認定可否 and 文書番号 are optional here. They are required in the student
                            ' rows of file types 3 and 5.
                            rtnHt.Add(8, New Object() {37, "認定可否", 0, 1, 2})
                            rtnHt.Add(9, New Object() {37, "認定可否の理由", 0, 1, 1200})
                            rtnHt.Add(10, New Object() {37, "文書番号", 0, 1, 40})
                            rtnHt.Add(11, New Object() {37, "認定日", 0, 3, 0})
                            rtnHt.Add(12, New Object() {37, "生年月日", 1, 3, 0})
                            rtnHt.Add(13, New Object() {37, "住所", 0, 1, 200})
                            rtnHt.Add(14, New Object() {37, "学校種・課程等", 1, 1, 2})
                            rtnHt.Add(15, New Object() {37, "受給開始年月", 1, 3, 0})
                            rtnHt.Add(16, New Object() {37, "申請開始年月", 1, 3, 0})
                            ' This row carries both the per-unit amounts at 17 to 19 and the
                            ' monthly amounts at 21 to 24. 登録単位数 sits between them at 20.
                            rtnHt.Add(17, New Object() {37, "授業料（単位あたり）", 0, 2, 0})
                            rtnHt.Add(18, New Object() {37, "減免額（単位あたり）", 0, 2, 0})
                            rtnHt.Add(19, New Object() {37, "支給限度額（単位あたり）", 0, 2, 0})
                            rtnHt.Add(20, New Object() {37, "登録単位数", 0, 2, 0})
                            rtnHt.Add(21, New Object() {37, "授業料額（月額）", 0, 2, 0})
                            rtnHt.Add(22, New Object() {37, "減免額（月額）", 0, 2, 0})
                            rtnHt.Add(23, New Object() {37, "支給限度額（月額）", 0, 2, 0})
                            rtnHt.Add(24, New Object() {37, "支給額（月額）", 0, 2, 0})
                            rtnHt.Add(25, New Object() {37, "支給限度期間", 1, 2, 0})
                            ' These two column names use an ASCII slash, where file types 4, 5 and
                            ' 9 use a full-width slash.
                            rtnHt.Add(26, New Object() {37, "支給限度単位/年度", 0, 2, 0})
                            rtnHt.Add(27, New Object() {37, "支給限度単位/全体", 0, 2, 0})
                            rtnHt.Add(28, New Object() {37, "申請しない人（希望しない人）", 0, 1, 0})
                            rtnHt.Add(29, New Object() {37, "保護者1の所得確認", 0, 1, 1})
                            rtnHt.Add(30, New Object() {37, "保護者1の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(31, New Object() {37, "保護者1の道府県民税所得割額", 0, 2, 0})
                            rtnHt.Add(32, New Object() {37, "保護者2の所得確認", 0, 1, 1})
                            rtnHt.Add(33, New Object() {37, "保護者2の市町村民税所得割額", 0, 2, 0})
                            rtnHt.Add(34, New Object() {37, "保護者2の道府県民税所得割額", 0, 2, 0})
                            ' 所得制限・加算の区分 has maximum length 2 here. It is 1 in every other student
                            ' row.
                            rtnHt.Add(35, New Object() {37, "所得制限・加算の区分", 0, 1, 2})
                            ' 備考 closes the row at index 36 with length 600.
                            rtnHt.Add(36, New Object() {37, "備考", 0, 1, 600})
                        Case 5  '群登録行（５行目～）
                            rtnHt.Add(0, New Object() {7, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {7, "登録番号", 1, 1, 19})
                            rtnHt.Add(2, New Object() {7, "グループ名", 1, 1, 20})
                            rtnHt.Add(3, New Object() {7, "単位数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {7, "開始年月", 1, 3, 0})
                            rtnHt.Add(5, New Object() {7, "履修期間", 1, 2, 0})
                            rtnHt.Add(6, New Object() {7, "備考", 0, 1, 600})
                    End Select
                ' File type 11 lists row types 0 to 5. Row type 4 is an application information
                ' row and row type 5 is a student decision row, not the student and group rows of
                ' file types 4, 9 and 7.
                Case 11  '決定CSV取込み(金額モード)
                    Select Case iRowType
                        ' This branch adds "0" and "1" but not "2", unlike file types 4, 9 and 7.
                        Case 0  '１行目の場合は、ver null,1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "申請日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '申請情報行（４行目～）
                            ' This 8-column application row carries 過年度支給申請額合計 and a 備考 of length
                            ' 2000. In file types 12, 14 and 18, those amounts and 備考 move to row
                            ' type 5.
                            rtnHt.Add(0, New Object() {8, "区分", 1, 1, 1})
                            ' 申請回数 is optional here, although the header row requires a column of
                            ' the same name.
                            rtnHt.Add(1, New Object() {8, "申請回数", 0, 2, 0})
                            ' 申請文書番号 is optional with length 40, the same attributes as 申請文書番号 at
                            ' index 4 of the decision row.
                            rtnHt.Add(2, New Object() {8, "申請文書番号", 0, 1, 40})
                            rtnHt.Add(3, New Object() {8, "申請日", 0, 3, 0})
                            rtnHt.Add(4, New Object() {8, "対象生徒数", 0, 2, 0})
                            ' 申請金額 is optional with type code 2, the same attributes as 申請金額 at
                            ' index 6 of the decision row.
                            rtnHt.Add(5, New Object() {8, "申請金額", 0, 2, 0})
                            rtnHt.Add(6, New Object() {8, "過年度支給申請額合計", 0, 2, 0})
                            ' 備考 here allows length 2000, ten times the 200 allowed for 備考 in this
                            ' file type's decision row.
                            rtnHt.Add(7, New Object() {8, "備考", 0, 1, 2000})
                        Case 5  '生徒決定行（５行目～）
                            ' This 61-column decision row holds four columns per month in
                            ' April-to-March order, starting at index 7. A month's 基準 column is at
                            ' 7 + 4 × (months after April), and its 加算A, 加算B and 加算C follow at +1,
                            ' +2 and +3. For example, April 基準 is 7, October 基準 is 7 + 24 = 31,
                            ' and March 基準 is 7 + 44 = 51. The 48 monthly columns therefore end at
                            ' 54, the five totals sit at 55 to 59, and 備考 at 60 has length 200.
                            rtnHt.Add(0, New Object() {61, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {61, "登録番号", 1, 1, 19})
                            ' 申請連番 is optional here. It is required in the student rows of file
                            ' types 9 and 7.
                            rtnHt.Add(2, New Object() {61, "申請連番", 0, 2, 0})
                            ' 開始年月 is optional with type code 3 in this row. It is required in the
                            ' student and group rows elsewhere.
                            rtnHt.Add(3, New Object() {61, "開始年月", 0, 3, 0})
                            rtnHt.Add(4, New Object() {61, "申請文書番号", 0, 1, 40})
                            ' 決定文書番号 is optional with length 40, the same as 申請文書番号 before it.
                            rtnHt.Add(5, New Object() {61, "決定文書番号", 0, 1, 40})
                            rtnHt.Add(6, New Object() {61, "申請金額", 0, 2, 0})
                            ' All 48 monthly columns, 4月基準 to 3月加算C, are optional type code 2
                            ' columns with identical attributes. Only the index and name separate
                            ' them.
                            rtnHt.Add(7, New Object() {61, "4月基準", 0, 2, 0})
                            rtnHt.Add(8, New Object() {61, "4月加算A", 0, 2, 0})
                            rtnHt.Add(9, New Object() {61, "4月加算B", 0, 2, 0})
                            rtnHt.Add(10, New Object() {61, "4月加算C", 0, 2, 0})
                            rtnHt.Add(11, New Object() {61, "5月基準", 0, 2, 0})
                            rtnHt.Add(12, New Object() {61, "5月加算A", 0, 2, 0})
                            rtnHt.Add(13, New Object() {61, "5月加算B", 0, 2, 0})
                            rtnHt.Add(14, New Object() {61, "5月加算C", 0, 2, 0})
                            rtnHt.Add(15, New Object() {61, "6月基準", 0, 2, 0})
                            rtnHt.Add(16, New Object() {61, "6月加算A", 0, 2, 0})
                            rtnHt.Add(17, New Object() {61, "6月加算B", 0, 2, 0})
                            rtnHt.Add(18, New Object() {61, "6月加算C", 0, 2, 0})
                            rtnHt.Add(19, New Object() {61, "7月基準", 0, 2, 0})
                            rtnHt.Add(20, New Object() {61, "7月加算A", 0, 2, 0})
                            rtnHt.Add(21, New Object() {61, "7月加算B", 0, 2, 0})
                            rtnHt.Add(22, New Object() {61, "7月加算C", 0, 2, 0})
                            rtnHt.Add(23, New Object() {61, "8月基準", 0, 2, 0})
                            rtnHt.Add(24, New Object() {61, "8月加算A", 0, 2, 0})
                            rtnHt.Add(25, New Object() {61, "8月加算B", 0, 2, 0})
                            rtnHt.Add(26, New Object() {61, "8月加算C", 0, 2, 0})
                            rtnHt.Add(27, New Object() {61, "9月基準", 0, 2, 0})
                            rtnHt.Add(28, New Object() {61, "9月加算A", 0, 2, 0})
                            rtnHt.Add(29, New Object() {61, "9月加算B", 0, 2, 0})
                            rtnHt.Add(30, New Object() {61, "9月加算C", 0, 2, 0})
                            rtnHt.Add(31, New Object() {61, "10月基準", 0, 2, 0})
                            rtnHt.Add(32, New Object() {61, "10月加算A", 0, 2, 0})
                            rtnHt.Add(33, New Object() {61, "10月加算B", 0, 2, 0})
                            rtnHt.Add(34, New Object() {61, "10月加算C", 0, 2, 0})
                            rtnHt.Add(35, New Object() {61, "11月基準", 0, 2, 0})
                            rtnHt.Add(36, New Object() {61, "11月加算A", 0, 2, 0})
                            rtnHt.Add(37, New Object() {61, "11月加算B", 0, 2, 0})
                            rtnHt.Add(38, New Object() {61, "11月加算C", 0, 2, 0})
                            rtnHt.Add(39, New Object() {61, "12月基準", 0, 2, 0})
                            rtnHt.Add(40, New Object() {61, "12月加算A", 0, 2, 0})
                            rtnHt.Add(41, New Object() {61, "12月加算B", 0, 2, 0})
                            rtnHt.Add(42, New Object() {61, "12月加算C", 0, 2, 0})
                            rtnHt.Add(43, New Object() {61, "1月基準", 0, 2, 0})
                            rtnHt.Add(44, New Object() {61, "1月加算A", 0, 2, 0})
                            rtnHt.Add(45, New Object() {61, "1月加算B", 0, 2, 0})
                            rtnHt.Add(46, New Object() {61, "1月加算C", 0, 2, 0})
                            rtnHt.Add(47, New Object() {61, "2月基準", 0, 2, 0})
                            rtnHt.Add(48, New Object() {61, "2月加算A", 0, 2, 0})
                            rtnHt.Add(49, New Object() {61, "2月加算B", 0, 2, 0})
                            rtnHt.Add(50, New Object() {61, "2月加算C", 0, 2, 0})
                            rtnHt.Add(51, New Object() {61, "3月基準", 0, 2, 0})
                            rtnHt.Add(52, New Object() {61, "3月加算A", 0, 2, 0})
                            rtnHt.Add(53, New Object() {61, "3月加算B", 0, 2, 0})
                            rtnHt.Add(54, New Object() {61, "3月加算C", 0, 2, 0})
                            ' The five total columns are optional type code 2 columns like the
                            ' monthly ones. This table records no relation between their values
                            ' and the monthly columns.
                            rtnHt.Add(55, New Object() {61, "決定基準合計額", 0, 2, 0})
                            rtnHt.Add(56, New Object() {61, "決定加算A合計額", 0, 2, 0})
                            rtnHt.Add(57, New Object() {61, "決定加算B合計額", 0, 2, 0})
                            rtnHt.Add(58, New Object() {61, "決定加算C合計額", 0, 2, 0})
                            rtnHt.Add(59, New Object() {61, "決定合計額", 0, 2, 0})
                            ' 備考 is the last column, at index 60, with length 200.
                            rtnHt.Add(60, New Object() {61, "備考", 0, 1, 200})
                    End Select
                ' File type 12 lists row types 0 to 6. Row type 6 is a 3-column additional
                ' information row that file type 11 does not have.
                Case 12  '決定CSV取込み履歴(金額モード)
                    Select Case iRowType
                        ' Although the label names only version 1, this branch adds both "0" and
                        ' "1".
                        Case 0  '１行目の場合は、ver 1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            ' The header row uses 通知日 at index 1.
                            rtnHt.Add(1, New Object() {5, "通知日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '申請情報行（４行目～）
                            ' Compared with the 8-column row of file type 11, this row adds
                            ' 決定文書番号, 決定日 and 決定金額 and drops 過年度支給申請額合計 and 備考: 8 + 3 - 2 = 9
                            ' columns.
                            rtnHt.Add(0, New Object() {9, "区分", 1, 1, 1})
                            ' 申請回数 is optional here, as in the file type 11 application row.
                            rtnHt.Add(1, New Object() {9, "申請回数", 0, 2, 0})
                            rtnHt.Add(2, New Object() {9, "申請文書番号", 0, 1, 40})
                            ' 決定文書番号 has the same attributes (optional, type code 1, length 40)
                            ' here and at index 2 of row type 6.
                            rtnHt.Add(3, New Object() {9, "決定文書番号", 0, 1, 40})
                            rtnHt.Add(4, New Object() {9, "申請日", 0, 3, 0})
                            rtnHt.Add(5, New Object() {9, "決定日", 0, 3, 0})
                            ' 対象生徒数, 申請金額 and 決定金額 are all optional type code 2 columns.
                            rtnHt.Add(6, New Object() {9, "対象生徒数", 0, 2, 0})
                            rtnHt.Add(7, New Object() {9, "申請金額", 0, 2, 0})
                            rtnHt.Add(8, New Object() {9, "決定金額", 0, 2, 0})
                        Case 5  '過年度情報行（５行目～）
                            ' Both prior-year amounts and 備考 (length 2000) are in this 4-column
                            ' row.
                            rtnHt.Add(0, New Object() {4, "区分", 1, 1, 1})
                            ' 過年度支給申請額合計 and 過年度支給決定額合計 are optional type code 2 columns.
                            rtnHt.Add(1, New Object() {4, "過年度支給申請額合計", 0, 2, 0})
                            rtnHt.Add(2, New Object() {4, "過年度支給決定額合計", 0, 2, 0})
                            rtnHt.Add(3, New Object() {4, "備考", 0, 1, 2000})
                        ' Row type 6 has three columns, and only 区分 is required.
                        Case 6  '追加情報（６行目～）
                            rtnHt.Add(0, New Object() {3, "区分", 1, 1, 1})
                            ' 通知日 is optional with type code 3 here, while the header row's 通知日 is
                            ' required.
                            rtnHt.Add(1, New Object() {3, "通知日", 0, 3, 0})
                            rtnHt.Add(2, New Object() {3, "決定文書番号", 0, 1, 40})
                    End Select
                Case 14  '実績額CSV取込み
                    ' Every row type of this file type holds the same entries as file type 12,
                    ' including 通知日 in the header row. Changes that apply to both layouts have to
                    ' be made in both places.
                    Select Case iRowType
                        ' Here the label mentions both null and 1, and the branch adds "0" and
                        ' "1", as file type 12 does.
                        Case 0  '１行目の場合は、ver null,1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            rtnHt.Add(1, New Object() {5, "通知日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '申請情報行（４行目～）
                            rtnHt.Add(0, New Object() {9, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {9, "申請回数", 0, 2, 0})
                            rtnHt.Add(2, New Object() {9, "申請文書番号", 0, 1, 40})
                            rtnHt.Add(3, New Object() {9, "決定文書番号", 0, 1, 40})
                            rtnHt.Add(4, New Object() {9, "申請日", 0, 3, 0})
                            rtnHt.Add(5, New Object() {9, "決定日", 0, 3, 0})
                            rtnHt.Add(6, New Object() {9, "対象生徒数", 0, 2, 0})
                            rtnHt.Add(7, New Object() {9, "申請金額", 0, 2, 0})
                            rtnHt.Add(8, New Object() {9, "決定金額", 0, 2, 0})
                        Case 5  '過年度情報行（５行目～）
                            rtnHt.Add(0, New Object() {4, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {4, "過年度支給申請額合計", 0, 2, 0})
                            rtnHt.Add(2, New Object() {4, "過年度支給決定額合計", 0, 2, 0})
                            rtnHt.Add(3, New Object() {4, "備考", 0, 1, 2000})
                        Case 6  '追加情報（６行目～）
                            rtnHt.Add(0, New Object() {3, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {3, "通知日", 0, 3, 0})
                            rtnHt.Add(2, New Object() {3, "決定文書番号", 0, 1, 40})
                    End Select
                ' File type 18 lists row types 0 to 6. Row types 4 and 6 hold result rows rather
                ' than the application and additional information rows of file types 12 and 14.
                Case 18  '実績額CSV取込み履歴
                    Select Case iRowType
                        ' Although the label names only version 1, this branch adds both "0" and
                        ' "1".
                        Case 0  '１行目の場合は、ver 1
                            rtnHt.Add("0", "0")
                            rtnHt.Add("1", "1")
                        Case 1  'データ項目行（２行目）(フォーマット共通)
                            rtnHt.Add(0, New Object() {5, "CSVファイル名", 1, 1, 29})
                            ' Index 1 of the common header row is named 報告日 here, 通知日 in file
                            ' types 3, 5, 12 and 14, and 申請日 in the rest. The required flag, type
                            ' and length are the same in all of them.
                            rtnHt.Add(1, New Object() {5, "報告日", 1, 3, 0})
                            rtnHt.Add(2, New Object() {5, "処理年度", 1, 2, 0})
                            rtnHt.Add(3, New Object() {5, "申請回数", 1, 2, 0})
                            rtnHt.Add(4, New Object() {5, "修正回数", 1, 2, 0})
                        Case 2  '学校設置者登録行（３行目）
                            rtnHt.Add(0, New Object() {11, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {11, "都道府県コード", 1, 1, 3})
                            rtnHt.Add(2, New Object() {11, "設置者区分", 1, 1, 1})
                            rtnHt.Add(3, New Object() {11, "学校設置者コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {11, "学校設置者名", 0, 1, 60})
                            rtnHt.Add(5, New Object() {11, "代表者役職", 0, 1, 60})
                            rtnHt.Add(6, New Object() {11, "代表者名", 0, 1, 60})
                            rtnHt.Add(7, New Object() {11, "郵便番号", 0, 1, 8})
                            rtnHt.Add(8, New Object() {11, "住所1", 0, 1, 100})
                            rtnHt.Add(9, New Object() {11, "住所2", 0, 1, 100})
                            rtnHt.Add(10, New Object() {11, "住所3", 0, 1, 100})
                        Case 3  '学校登録行（４行目）
                            rtnHt.Add(0, New Object() {16, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {16, "都道府県コード", 1, 1, 3})
                            '課程は文字型
                            rtnHt.Add(2, New Object() {16, "学校種", 1, 1, 2})
                            rtnHt.Add(3, New Object() {16, "学校コード", 1, 1, 4})
                            rtnHt.Add(4, New Object() {16, "課程", 1, 1, 2})
                            rtnHt.Add(5, New Object() {16, "学校名称", 0, 1, 60})
                            rtnHt.Add(6, New Object() {16, "設置者区分", 1, 1, 1})
                            rtnHt.Add(7, New Object() {16, "設置者コード", 1, 1, 4})
                            rtnHt.Add(8, New Object() {16, "役職", 0, 1, 20})
                            rtnHt.Add(9, New Object() {16, "代表者", 0, 1, 20})
                            rtnHt.Add(10, New Object() {16, "住所1", 0, 1, 100})
                            rtnHt.Add(11, New Object() {16, "住所2", 0, 1, 100})
                            rtnHt.Add(12, New Object() {16, "住所3", 0, 1, 100})
                            rtnHt.Add(13, New Object() {16, "月額授業料", 0, 2, 0})
                            rtnHt.Add(14, New Object() {16, "単位授業料", 0, 2, 0})
                            rtnHt.Add(15, New Object() {16, "学校印字", 0, 1, 1})
                        Case 4  '実績情報行（４行目～）
                            ' Here row type 4 is a 6-column result row. In file types 12 and 14,
                            ' row type 4 is the 9-column application row, so the same row type
                            ' number means different layouts.
                            rtnHt.Add(0, New Object() {6, "区分", 1, 1, 1})
                            ' 文書番号 is optional with length 40 and is the row's only text column
                            ' besides 区分 and ステータス.
                            rtnHt.Add(1, New Object() {6, "文書番号", 0, 1, 40})
                            ' 確定日 is optional with type code 3.
                            rtnHt.Add(2, New Object() {6, "確定日", 0, 3, 0})
                            ' ステータス is optional here. The file type 9 student row requires its
                            ' ステータス column.
                            rtnHt.Add(3, New Object() {6, "ステータス", 0, 1, 2})
                            ' 生徒数 and 実績額 are optional type code 2 columns.
                            rtnHt.Add(4, New Object() {6, "生徒数", 0, 2, 0})
                            rtnHt.Add(5, New Object() {6, "実績額", 0, 2, 0})
                        Case 5  '過年度情報行（５行目～）
                            ' Unlike the 4-column prior-year row of file types 12 and 14, this row
                            ' has 申請回数 at index 1. Its amounts and 備考 therefore sit one index
                            ' higher and the row has 5 columns.
                            rtnHt.Add(0, New Object() {5, "区分", 1, 1, 1})
                            ' 申請回数 is optional with type code 2, matching the 申請回数 of the
                            ' application rows.
                            rtnHt.Add(1, New Object() {5, "申請回数", 0, 2, 0})
                            rtnHt.Add(2, New Object() {5, "過年度支給申請額合計", 0, 2, 0})
                            rtnHt.Add(3, New Object() {5, "過年度支給決定額合計", 0, 2, 0})
                            rtnHt.Add(4, New Object() {5, "備考", 0, 1, 2000})
                        Case 6  '生徒実績行（６行目～）
                            ' This row repeats the decision row of file type 11, but with 申請日,
                            ' 申請区分, ステータス, 設定値9 and 設定値10 inserted after 申請連番. That makes 61 + 5 =
                            ' 66 columns and moves the monthly block to start at 12 instead of 7.
                            ' March 基準 is therefore 12 + 44 = 56, the totals are 60 to 64, and 備考
                            ' is 65. Index arithmetic taken from file type 11 is off by five here.
                            rtnHt.Add(0, New Object() {66, "区分", 1, 1, 1})
                            rtnHt.Add(1, New Object() {66, "登録番号", 1, 1, 19})
                            ' Every column after 登録番号 in this row is optional. 申請連番 at index 2 is
                            ' optional, unlike in the file type 9 and 7 student rows.
                            rtnHt.Add(2, New Object() {66, "申請連番", 0, 2, 0})
                            ' 申請日 and 開始年月 are optional type code 3 columns here. 申請区分 and ステータス
                            ' are optional type code 1 columns of length 2.
                            rtnHt.Add(3, New Object() {66, "申請日", 0, 3, 0})
                            rtnHt.Add(4, New Object() {66, "申請区分", 0, 1, 2})
                            rtnHt.Add(5, New Object() {66, "開始年月", 0, 3, 0})
                            rtnHt.Add(6, New Object() {66, "ステータス", 0, 1, 2})
                            ' 設定値9 and 設定値10 are type code 1 columns with maximum length 0. They
                            ' carry the same attributes as their namesakes at 49 and 50 of the
                            ' file type 9 student row.
                            rtnHt.Add(7, New Object() {66, "設定値9", 0, 1, 0})
                            rtnHt.Add(8, New Object() {66, "設定値10", 0, 1, 0})
                            ' 申請文書番号 and 決定文書番号 sit at 9 and 10 here, five places later than their
                            ' indexes 4 and 5 in the file type 11 decision row.
                            rtnHt.Add(9, New Object() {66, "申請文書番号", 0, 1, 40})
                            rtnHt.Add(10, New Object() {66, "決定文書番号", 0, 1, 40})
                            rtnHt.Add(11, New Object() {66, "申請金額", 0, 2, 0})
                            ' The monthly block starts at index 12. 4月基準 is 12, and each later
                            ' month adds 4.
                            rtnHt.Add(12, New Object() {66, "4月基準", 0, 2, 0})
                            rtnHt.Add(13, New Object() {66, "4月加算A", 0, 2, 0})
                            rtnHt.Add(14, New Object() {66, "4月加算B", 0, 2, 0})
                            rtnHt.Add(15, New Object() {66, "4月加算C", 0, 2, 0})
                            rtnHt.Add(16, New Object() {66, "5月基準", 0, 2, 0})
                            rtnHt.Add(17, New Object() {66, "5月加算A", 0, 2, 0})
                            rtnHt.Add(18, New Object() {66, "5月加算B", 0, 2, 0})
                            rtnHt.Add(19, New Object() {66, "5月加算C", 0, 2, 0})
                            rtnHt.Add(20, New Object() {66, "6月基準", 0, 2, 0})
                            rtnHt.Add(21, New Object() {66, "6月加算A", 0, 2, 0})
                            rtnHt.Add(22, New Object() {66, "6月加算B", 0, 2, 0})
                            rtnHt.Add(23, New Object() {66, "6月加算C", 0, 2, 0})
                            rtnHt.Add(24, New Object() {66, "7月基準", 0, 2, 0})
                            rtnHt.Add(25, New Object() {66, "7月加算A", 0, 2, 0})
                            rtnHt.Add(26, New Object() {66, "7月加算B", 0, 2, 0})
                            rtnHt.Add(27, New Object() {66, "7月加算C", 0, 2, 0})
                            rtnHt.Add(28, New Object() {66, "8月基準", 0, 2, 0})
                            rtnHt.Add(29, New Object() {66, "8月加算A", 0, 2, 0})
                            rtnHt.Add(30, New Object() {66, "8月加算B", 0, 2, 0})
                            rtnHt.Add(31, New Object() {66, "8月加算C", 0, 2, 0})
                            rtnHt.Add(32, New Object() {66, "9月基準", 0, 2, 0})
                            rtnHt.Add(33, New Object() {66, "9月加算A", 0, 2, 0})
                            rtnHt.Add(34, New Object() {66, "9月加算B", 0, 2, 0})
                            rtnHt.Add(35, New Object() {66, "9月加算C", 0, 2, 0})
                            rtnHt.Add(36, New Object() {66, "10月基準", 0, 2, 0})
                            rtnHt.Add(37, New Object() {66, "10月加算A", 0, 2, 0})
                            rtnHt.Add(38, New Object() {66, "10月加算B", 0, 2, 0})
                            rtnHt.Add(39, New Object() {66, "10月加算C", 0, 2, 0})
                            rtnHt.Add(40, New Object() {66, "11月基準", 0, 2, 0})
                            rtnHt.Add(41, New Object() {66, "11月加算A", 0, 2, 0})
                            rtnHt.Add(42, New Object() {66, "11月加算B", 0, 2, 0})
                            rtnHt.Add(43, New Object() {66, "11月加算C", 0, 2, 0})
                            rtnHt.Add(44, New Object() {66, "12月基準", 0, 2, 0})
                            rtnHt.Add(45, New Object() {66, "12月加算A", 0, 2, 0})
                            rtnHt.Add(46, New Object() {66, "12月加算B", 0, 2, 0})
                            rtnHt.Add(47, New Object() {66, "12月加算C", 0, 2, 0})
                            rtnHt.Add(48, New Object() {66, "1月基準", 0, 2, 0})
                            rtnHt.Add(49, New Object() {66, "1月加算A", 0, 2, 0})
                            rtnHt.Add(50, New Object() {66, "1月加算B", 0, 2, 0})
                            rtnHt.Add(51, New Object() {66, "1月加算C", 0, 2, 0})
                            rtnHt.Add(52, New Object() {66, "2月基準", 0, 2, 0})
                            rtnHt.Add(53, New Object() {66, "2月加算A", 0, 2, 0})
                            rtnHt.Add(54, New Object() {66, "2月加算B", 0, 2, 0})
                            rtnHt.Add(55, New Object() {66, "2月加算C", 0, 2, 0})
                            rtnHt.Add(56, New Object() {66, "3月基準", 0, 2, 0})
                            rtnHt.Add(57, New Object() {66, "3月加算A", 0, 2, 0})
                            rtnHt.Add(58, New Object() {66, "3月加算B", 0, 2, 0})
                            rtnHt.Add(59, New Object() {66, "3月加算C", 0, 2, 0})
                            ' The five optional type code 2 total columns occupy 60 to 64, five
                            ' places later than in file type 11.
                            rtnHt.Add(60, New Object() {66, "決定基準合計額", 0, 2, 0})
                            rtnHt.Add(61, New Object() {66, "決定加算A合計額", 0, 2, 0})
                            rtnHt.Add(62, New Object() {66, "決定加算B合計額", 0, 2, 0})
                            rtnHt.Add(63, New Object() {66, "決定加算C合計額", 0, 2, 0})
                            rtnHt.Add(64, New Object() {66, "決定合計額", 0, 2, 0})
                            ' 備考 closes the row at index 65 with length 200, the same limit as in
                            ' the file type 11 decision row.
                            rtnHt.Add(65, New Object() {66, "備考", 0, 1, 200})
                    End Select
            End Select
            ' This runs after any matched or unmatched branch. True does not mean entries were
            ' added.
            bolRet = True
        Catch ex As Exception
            ' The caught exception reaches the caller again as the same object, and entries
            ' already added to rtnHt by the failing branch stay in the table.
            Throw ex
        End Try

        Return bolRet
    End Function

End Class
