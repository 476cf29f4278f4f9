-- MASTER.db: マスタ類のスキーマと初期データ
-- ビルド時に MASTER.db が無ければ `sqlite3 MASTER.db < MASTER.sql` で作成される。
-- 学校DBの接続からは MASTERDB として ATTACH される（clsDBCommon.Attach）。
-- 日付列は DATETIME 型で 'yyyy-MM-dd HH:mm:ss' の文字列を持つ（clsCommon.funcCnvDateToDBDate が datetime('yyyy-MM-dd') を書く）。

-- ユーザマスタ（USER_KBN 1:学校 2:都道府県 3:管理者）
CREATE TABLE M_USER (
    USER_ID       TEXT,
    USER_PASSWORD TEXT,
    USER_KBN      TEXT,
    PRIMARY KEY (USER_ID)
);

-- 都道府県マスタ
CREATE TABLE M_TDFK (
    TDFK_ID             TEXT,
    TDFK_NAME           TEXT,
    CHIJI               TEXT,
    CHIJI_NAME          TEXT,
    KYOUIKU_IINKAI_NAME TEXT,
    SHIRITSU_TANTO_NAME TEXT,
    SHIRITSU_TEL_NO     TEXT,
    KOURITSU_TANTO_NAME TEXT,
    KOURITSU_TEL_NO     TEXT,
    PRIMARY KEY (TDFK_ID)
);

-- 設置者マスタ
CREATE TABLE M_SCL_SETTISYA (
    TDFK_ID       TEXT,
    SETTISYA_KBN  TEXT,
    SETTISYA_ID   TEXT,
    SETTISYA_NAME TEXT,
    DAIHYO_YAKU   TEXT,
    DAIHYO_NAME   TEXT,
    POST_NUMBER   TEXT,
    ADDRESS1      TEXT,
    ADDRESS2      TEXT,
    ADDRESS3      TEXT,
    DELETE_FLG    INTEGER DEFAULT 0,
    PRIMARY KEY (TDFK_ID, SETTISYA_KBN, SETTISYA_ID)
);

-- 設置者マスタ（初期データ取込分）
CREATE TABLE M_SCL_SETTISYA_SETTEI (
    TDFK_ID       TEXT,
    SETTISYA_KBN  TEXT,
    SETTISYA_ID   TEXT,
    SETTISYA_NAME TEXT,
    PRIMARY KEY (TDFK_ID, SETTISYA_KBN, SETTISYA_ID)
);

-- 学校マスタ
CREATE TABLE M_SCHOOL (
    TDFK_ID       TEXT,
    SCHOOL_SYU    TEXT,
    SCHOOL_ID     TEXT,
    COURSE        TEXT,
    SCHOOL_NAME   TEXT,
    SETTISYA_KBN  TEXT,
    SETTISYA_ID   TEXT,
    SETTISYA_NAME TEXT,
    YAKUSYOKU     TEXT,
    DAIHYOSYA     TEXT,
    ADDRESS1      TEXT,
    ADDRESS2      TEXT,
    ADDRESS3      TEXT,
    MONTH_FEES    INTEGER,
    UNIT_FEES     INTEGER,
    SCHOOL_CYCLE  TEXT,
    SCHOOL_INJI   TEXT,
    DELETE_FLG    INTEGER DEFAULT 0,
    PRIMARY KEY (TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE)
);

-- 学校マスタ（初期データ取込分）
CREATE TABLE M_SCHOOL_SETTEI (
    TDFK_ID     TEXT,
    SCHOOL_SYU  TEXT,
    SCHOOL_ID   TEXT,
    COURSE      TEXT,
    SCHOOL_NAME TEXT,
    PRIMARY KEY (TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE)
);

-- 学校DB情報
CREATE TABLE M_DATABASE_INFO (
    TDFK_ID       TEXT,
    SCHOOL_SYU    TEXT,
    SCHOOL_ID     TEXT,
    COURSE        TEXT,
    DATABASE_NAME TEXT,
    PRIMARY KEY (TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE)
);

-- コードマスタ
CREATE TABLE M_CODE (
    CATEGORY_CODE TEXT,
    CATEGORY_NAME TEXT,
    CODE_VALUE    TEXT,
    CODE_NAME     TEXT
);

-- 限度額マスタ
CREATE TABLE M_GENDO (
    SCHOOL_SYU       TEXT,
    COURSE           TEXT,
    MONTH_GENDO      INTEGER,
    UNIT_GENDO       INTEGER,
    YEAR_GENDO_UNITS INTEGER,
    GENDO_KIKAN      INTEGER,
    GENDO_UNITS      INTEGER
);

-- 所得制限限度額マスタ
CREATE TABLE M_SYOTOKU_GENDO (
    SCHOOL_SYU     TEXT,
    COURSE         TEXT,
    TARGET_YEAR    TEXT,
    KASAN_KBN_CODE TEXT,
    KASAN_KBN_NAME TEXT,
    SYOTOKU_FROM   INTEGER,
    SYOTOKU_TO     INTEGER
);

-- 設定マスタ（1行）
CREATE TABLE M_SETTEI (
    SYOUCHOU_NAME        TEXT,
    SHOUCHOU_KYOKU_NAME  TEXT,
    SHOUCHOU_BUMON_NAME  TEXT,
    SHOUCHOU_POST_NUMBER TEXT,
    SHOUCHOU_JUSHO       TEXT,
    SHOUCHOU_TEL_NO      TEXT,
    APPEAL_KIKAN         TEXT
);

-- 帳票マスタ
CREATE TABLE M_REPORT (
    REPORT_ID  TEXT,
    REPORT_NM  TEXT,
    SCHOOL_SYU TEXT,
    REPORT_KBN TEXT,
    PRIMARY KEY (REPORT_ID)
);

-- 和暦マスタ
CREATE TABLE M_WAREKI (
    WAREKI_NAME  TEXT,
    WAREKI_RYAKU TEXT,
    START_DATE   DATETIME,
    END_DATE     DATETIME
);

-- ---------------------------------------------------------------------------
-- 初期データ
-- ---------------------------------------------------------------------------

-- ログインユーザ（frmCMLG010001: USER_ID と USER_PASSWORD の完全一致で 1 行）
INSERT INTO M_USER (USER_ID, USER_PASSWORD, USER_KBN) VALUES
    ('school', 'school', '1'),
    ('pref',   'pref',   '2'),
    ('admin',  'admin',  '3');

-- 都道府県（ログイン時に先頭 1 行を自都道府県とする）
INSERT INTO M_TDFK (TDFK_ID, TDFK_NAME, CHIJI, CHIJI_NAME, KYOUIKU_IINKAI_NAME,
                    SHIRITSU_TANTO_NAME, SHIRITSU_TEL_NO, KOURITSU_TANTO_NAME, KOURITSU_TEL_NO) VALUES
    ('013', '東京都', '東京都知事', '知事　太郎', '東京都教育委員会',
     '私立学校担当課', '03-0000-0001', '公立学校担当課', '03-0000-0002');

-- 設置者（学校選択画面の検索は設置者と結合する。様式出力は設置者 ID だけで学校を絞るので、ID は設置者ごとに別）
INSERT INTO M_SCL_SETTISYA (TDFK_ID, SETTISYA_KBN, SETTISYA_ID, SETTISYA_NAME, DAIHYO_YAKU, DAIHYO_NAME,
                            POST_NUMBER, ADDRESS1, ADDRESS2, ADDRESS3, DELETE_FLG) VALUES
    ('013', '1', '0001', '国',                   '文部科学大臣', '大臣　一郎', '100-0001', '東京都千代田区', '一丁目1番', '', 0),
    ('013', '2', '0002', '東京都',               '東京都知事',   '知事　太郎', '163-0001', '東京都新宿区',   '二丁目2番', '', 0),
    ('013', '3', '0003', 'サンプル市',           'サンプル市長', '市長　次郎', '190-0001', '東京都サンプル市', '三丁目3番', '', 0),
    ('013', '4', '0004', '学校法人サンプル学園', '理事長',       '理事　花子', '150-0001', '東京都渋谷区',   '四丁目4番', '', 0);

-- 学校（学校種別 01:国立 02:都道府県立 03:市町村立 04:私立。帳票様式の選択に使われる）
INSERT INTO M_SCHOOL (TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE, SCHOOL_NAME, SETTISYA_KBN, SETTISYA_ID, SETTISYA_NAME,
                      YAKUSYOKU, DAIHYOSYA, ADDRESS1, ADDRESS2, ADDRESS3, MONTH_FEES, UNIT_FEES,
                      SCHOOL_CYCLE, SCHOOL_INJI, DELETE_FLG) VALUES
    ('013', '01', '0001', '01', 'サンプル国立高等学校',     '1', '0001', '国',                   '校長', '校長　一郎', '東京都千代田区',   '一丁目1番', '', 9900,  4812, 'A', '1', 0),
    ('013', '02', '0002', '01', 'サンプル都立高等学校',     '2', '0002', '東京都',               '校長', '校長　二郎', '東京都新宿区',     '二丁目2番', '', 9900,  4812, 'A', '1', 0),
    ('013', '02', '0002', '02', 'サンプル都立高等学校',     '2', '0002', '東京都',               '校長', '校長　二郎', '東京都新宿区',     '二丁目2番', '', 2700,  1740, 'A', '1', 0),
    ('013', '03', '0003', '01', 'サンプル市立高等学校',     '3', '0003', 'サンプル市',           '校長', '校長　三郎', '東京都サンプル市', '三丁目3番', '', 9900,  4812, 'A', '1', 0),
    ('013', '04', '0004', '01', 'サンプル学園高等学校',     '4', '0004', '学校法人サンプル学園', '校長', '校長　四郎', '東京都渋谷区',     '四丁目4番', '', 30000, 10000, 'A', '1', 0);

-- コードマスタ（画面は CATEGORY_NAME、帳票SQLは CATEGORY_CODE で引く）
-- 課程：帳票は 0005 の CODE_NAME を先頭 1 文字を落として印字するので、0005 の名称は全角空白で始める。画面は 0013「課程」の名称をそのまま出す
-- 処理対象年度は行の順に 幅（当年の前後）・最小年度・最大年度（clsCommon.MakeComboShoriNendo）
INSERT INTO M_CODE (CATEGORY_CODE, CATEGORY_NAME, CODE_VALUE, CODE_NAME) VALUES
    ('0001', '処理対象年度', '1', '3'),
    ('0001', '処理対象年度', '2', '2014'),
    ('0001', '処理対象年度', '3', '2035'),
    ('0002', 'ステータス', '0',  '未審査'),
    ('0002', 'ステータス', '1',  '申請'),
    ('0002', 'ステータス', '2',  '認可'),
    ('0002', 'ステータス', '11', '停止'),
    ('0002', 'ステータス', '21', '差止'),
    ('0002', 'ステータス', '22', '差止・停止'),
    ('0002', 'ステータス', '23', '所得制限'),
    ('0002', 'ステータス', '24', '所得制限・停止'),
    ('0002', 'ステータス', '70', '抹消'),
    ('0002', 'ステータス', '81', '消滅'),
    ('0002', 'ステータス', '98', '不認可・停止'),
    ('0002', 'ステータス', '99', '不認可'),
    ('0003', '申請ステータス', '1', '申請'),
    ('0003', '申請ステータス', '2', '登録'),
    ('0003', '申請ステータス', '3', '決定'),
    ('0004', '変更届', '01', '資格審査'),
    ('0004', '変更届', '02', '支給停止'),
    ('0004', '変更届', '03', '支給再開'),
    ('0004', '変更届', '04', '収入状況届出'),
    ('0004', '変更届', '05', '変更届'),
    ('0004', '変更届', '06', '資格消滅'),
    ('0004', '変更届', '07', '授業料変更'),
    ('0004', '変更届', '08', '交付申請'),
    ('0004', '変更届', '09', '変更交付申請'),
    ('0004', '変更届', '10', '実績報告'),
    ('0004', '変更届', '11', '資格消滅取消'),
    ('0005', '課程（帳票）', '01', '　高等学校（全日制）'),
    ('0005', '課程（帳票）', '02', '　高等学校（定時制）'),
    ('0005', '課程（帳票）', '03', '　高等学校（通信制）'),
    ('0005', '課程（帳票）', '04', '　中等教育学校（後期課程）'),
    ('0005', '課程（帳票）', '05', '　特別支援学校（高等部）'),
    ('0005', '課程（帳票）', '06', '　高等専門学校（１～３学年）'),
    ('0005', '課程（帳票）', '07', '　専修学校（高等課程）昼間学科'),
    ('0005', '課程（帳票）', '08', '　専修学校（一般課程）昼間学科'),
    ('0005', '課程（帳票）', '09', '　専修学校（高等課程）夜間等学科'),
    ('0005', '課程（帳票）', '10', '　専修学校（一般課程）夜間等学科'),
    ('0005', '課程（帳票）', '11', '　専修学校（高等課程）通信制学科'),
    ('0005', '課程（帳票）', '12', '　専修学校（一般課程）通信制学科'),
    ('0005', '課程（帳票）', '13', '　各種学校（外国人学校）'),
    ('0005', '課程（帳票）', '14', '　各種学校（その他）'),
    ('0013', '課程', '01', '高等学校（全日制）'),
    ('0013', '課程', '02', '高等学校（定時制）'),
    ('0013', '課程', '03', '高等学校（通信制）'),
    ('0013', '課程', '04', '中等教育学校（後期課程）'),
    ('0013', '課程', '05', '特別支援学校（高等部）'),
    ('0013', '課程', '06', '高等専門学校（１～３学年）'),
    ('0013', '課程', '07', '専修学校（高等課程）昼間学科'),
    ('0013', '課程', '08', '専修学校（一般課程）昼間学科'),
    ('0013', '課程', '09', '専修学校（高等課程）夜間等学科'),
    ('0013', '課程', '10', '専修学校（一般課程）夜間等学科'),
    ('0013', '課程', '11', '専修学校（高等課程）通信制学科'),
    ('0013', '課程', '12', '専修学校（一般課程）通信制学科'),
    ('0013', '課程', '13', '各種学校（外国人学校）'),
    ('0013', '課程', '14', '各種学校（その他）'),
    ('0006', '設置者区分', '1', '国'),
    ('0006', '設置者区分', '2', '都道府県'),
    ('0006', '設置者区分', '3', '市町村'),
    ('0006', '設置者区分', '4', '学校法人'),
    ('0007', '学校種別', '01', '国立'),
    ('0007', '学校種別', '02', '都道府県立'),
    ('0007', '学校種別', '03', '市町村立'),
    ('0007', '学校種別', '04', '私立'),
    ('0008', '周期', 'A', '4月'),
    ('0008', '周期', 'B', '9月'),
    ('0009', '所得確認', '1', '確認済'),
    ('0009', '所得確認', '2', '該当なし'),
    ('0009', '所得確認', '3', '未提出（書類不備）'),
    ('0010', '確定フラグ', '0', '未確定'),
    ('0010', '確定フラグ', '1', '確定'),
    ('0011', '単位制フラグ', '0', '学年制'),
    ('0011', '単位制フラグ', '1', '単位制'),
    ('0012', '申請しない人（希望しない人）', '1', '申請しない人（希望しない人）'),
    ('0024', '認定可否', '2',  '可'),
    ('0024', '認定可否', '99', '不可'),
    ('0026', '消滅理由', '01', '卒業'),
    ('0026', '消滅理由', '02', '転学'),
    ('0026', '消滅理由', '03', '退学'),
    ('0026', '消滅理由', '04', '死亡'),
    ('0026', '消滅理由', '05', '所得制限'),
    ('0026', '消滅理由', '99', 'その他');

-- 限度額（学校種別×課程ごとに 1 行。月額限度・単位単価・年間上限単位・支給限度期間（月）・上限単位）
INSERT INTO M_GENDO (SCHOOL_SYU, COURSE, MONTH_GENDO, UNIT_GENDO, YEAR_GENDO_UNITS, GENDO_KIKAN, GENDO_UNITS)
WITH SYU(V) AS (VALUES ('01'), ('02'), ('03'), ('04')),
     COURSE(V, KIKAN) AS (VALUES ('01', 36), ('02', 48), ('03', 48), ('04', 36), ('05', 36), ('06', 36), ('07', 36),
                                 ('08', 36), ('09', 48), ('10', 48), ('11', 48), ('12', 48), ('13', 36), ('14', 36))
SELECT SYU.V, COURSE.V, 9900, 4812, 30, COURSE.KIKAN, 74 FROM SYU, COURSE ORDER BY SYU.V, COURSE.V;

-- 所得制限限度額（対象年月 201404 版。保護者の所得額合計が SYOTOKU_FROM～SYOTOKU_TO に入る行の加算区分）
INSERT INTO M_SYOTOKU_GENDO (SCHOOL_SYU, COURSE, TARGET_YEAR, KASAN_KBN_CODE, KASAN_KBN_NAME, SYOTOKU_FROM, SYOTOKU_TO)
WITH SYU(V) AS (VALUES ('01'), ('02'), ('03'), ('04')),
     COURSE(V) AS (VALUES ('01'), ('02'), ('03'), ('04'), ('05'), ('06'), ('07'), ('08'), ('09'), ('10'), ('11'), ('12'), ('13'), ('14')),
     KBN(SEQ, CODE, NAME, F, T) AS (VALUES (1, '5',  '2.5倍加算', 0,      0),
                                           (2, '4',  '2.0倍加算', 1,      85499),
                                           (3, '3',  '1.5倍加算', 85500,  257499),
                                           (4, '2',  '加算なし',  257500, 304199),
                                           (5, '1',  '所得制限',  304200, 999999999),
                                           (6, '99', '差止',      -1,     -1))
SELECT SYU.V, COURSE.V, '201404', KBN.CODE, KBN.NAME, KBN.F, KBN.T FROM SYU, COURSE, KBN ORDER BY SYU.V, COURSE.V, KBN.SEQ;

-- 設定（帳票SQLが条件なしで結合するため 1 行だけ置く）
INSERT INTO M_SETTEI (SYOUCHOU_NAME, SHOUCHOU_KYOKU_NAME, SHOUCHOU_BUMON_NAME, SHOUCHOU_POST_NUMBER,
                      SHOUCHOU_JUSHO, SHOUCHOU_TEL_NO, APPEAL_KIKAN) VALUES
    ('東京都教育委員会', '教育庁', '高校就学支援担当', '163-0001', '東京都新宿区二丁目2番', '03-0000-0003', '3か月');

-- 帳票（画面は帳票名・学校種別・帳票区分（01:学校 02:都道府県）で REPORT_ID を引き、REPORT_ID の下 3 桁で様式を選ぶ）
INSERT INTO M_REPORT (REPORT_ID, REPORT_NM, SCHOOL_SYU, REPORT_KBN)
WITH SYU(V) AS (VALUES ('01'), ('02'), ('03'), ('04')),
     RPT(ID, NM, KBN) AS (VALUES
        ('021', '認定申請者一覧', '01'),
        ('022', '認定申請者一覧（単位制）', '01'),
        ('030', '資格認定通知', '02'),
        ('040', '資格不認定通知', '02'),
        ('051', '（別添１）資格認定結果一覧', '02'),
        ('052', '（別添２）資格認定結果一覧（単位制）', '02'),
        ('060', '資格認定通知', '01'),
        ('070', '資格不認定通知', '01'),
        ('090', '資格消滅通知（転学等）', '02'),
        ('100', '資格消滅通知（所得制限）', '02'),
        ('110', '（別添）資格消滅者一覧', '02'),
        ('120', '資格消滅通知（転学等）', '01'),
        ('130', '資格消滅通知（所得制限）', '01'),
        ('161', '収入状況届出者一覧', '01'),
        ('162', '収入状況届出者一覧（単位制）', '01'),
        ('170', '（別添）収入状況審査結果一覧', '02'),
        ('180', '支払差止通知', '02'),
        ('190', '（別添）支払差止者一覧', '02'),
        ('200', '支払差止通知', '01'),
        ('230', '支給停止者一覧', '02'),
        ('240', '支給停止通知', '02'),
        ('270', '支給再開者一覧', '02'),
        ('280', '支給再開通知', '02'),
        ('381', '（別添１）交付申請書　内訳', '01'),
        ('382', '（別添２）交付申請書　内訳（単位制）', '01'),
        ('390', '（別紙）交付決定額一覧', '02'),
        ('401', '（別添１）変更交付申請書　内訳', '01'),
        ('402', '（別添２）変更交付申請書　内訳（単位制）', '01'),
        ('410', '（別紙）変更交付決定額一覧', '02'),
        ('431', '（別添１）実績報告書　内訳', '01'),
        ('432', '（別添２）実績報告書　内訳（単位制）', '01'),
        ('440', '（別紙）確定額一覧', '02'),
        ('450', '支給決定（予定）通知書', '02'),
        ('460', '支給決定（予定）者一覧', '02'),
        ('470', '支給決定（予定）通知書', '01'),
        ('480', '変更支給決定（予定）通知書', '02'),
        ('490', '変更支給決定（予定）者一覧', '02'),
        ('500', '変更支給決定（予定）通知書', '01'),
        ('510', '支給実績通知書', '02'),
        ('530', '支給実績通知書', '01'))
SELECT SYU.V || RPT.ID, RPT.NM, SYU.V, RPT.KBN FROM SYU, RPT ORDER BY SYU.V, RPT.ID;

-- 和暦
INSERT INTO M_WAREKI (WAREKI_NAME, WAREKI_RYAKU, START_DATE, END_DATE) VALUES
    ('明治', 'M', '1868-01-25 00:00:00', '1912-07-29 00:00:00'),
    ('大正', 'T', '1912-07-30 00:00:00', '1926-12-24 00:00:00'),
    ('昭和', 'S', '1926-12-25 00:00:00', '1989-01-07 00:00:00'),
    ('平成', 'H', '1989-01-08 00:00:00', '2019-04-30 00:00:00'),
    ('令和', 'R', '2019-05-01 00:00:00', '9999-12-31 00:00:00');
