-- Report pages and the aggregation menu 集計MENU.
-- 分解ファイル: the breakdown rows ClsKousin集計 (保険給付分nn, 食事差額分nn, 療養費分nn, 移送費分nn,
-- 高額療養分nn, 高介合算分nn) insert and the 月印 pages read; 分解削除 empties it. 帳票CD 1 保険給付,
-- 2 食事差額, 3 療養費, 4 移送費, 5 高額療養, 7 高介合算; 被保CD = DIV; 内訳CD = the 分nn number.
CREATE TABLE IF NOT EXISTS 分解ファイル (
    NENDO       date,
    TUKI        date,
    TUKI_S      date,
    TCD         integer      NOT NULL,
    HCD         integer      NOT NULL,
    帳票CD      integer      NOT NULL DEFAULT 0,
    被保CD      integer      NOT NULL DEFAULT 0,
    内訳CD      integer      NOT NULL DEFAULT 0,
    内訳NM      varchar(100) NOT NULL DEFAULT '',
    事業NO      integer      NOT NULL DEFAULT 0,
    事業CD      numeric(15)  NOT NULL DEFAULT 0,
    件数        numeric(15)  NOT NULL DEFAULT 0,
    日数        numeric(15)  NOT NULL DEFAULT 0,
    費用額      numeric(15)  NOT NULL DEFAULT 0,
    保険者負担  numeric(15)  NOT NULL DEFAULT 0,
    一部負担    numeric(15)  NOT NULL DEFAULT 0,
    他法負担    numeric(15)  NOT NULL DEFAULT 0,
    出納額      numeric(15)  NOT NULL DEFAULT 0,
    支払義務    numeric(15)  NOT NULL DEFAULT 0,
    支払済      numeric(15)  NOT NULL DEFAULT 0,
    徴収金      numeric(15)  NOT NULL DEFAULT 0,
    減免額１    numeric(15)  NOT NULL DEFAULT 0,
    減免額２    numeric(15)  NOT NULL DEFAULT 0,
    減免額３    numeric(15)  NOT NULL DEFAULT 0
);

-- Selection masters of 集計MENU (選択ボタン1-3 → 選択画面): 中区分 = the DIV (被保CD) to aggregate,
-- 大区分 = the table (集計表選択0-6 → 1-7), 中小区分 / 小区分 = the breakdown (小区分 = 内訳CD);
-- 表示FLGnn (nn = 中区分 + 1) = 1 where the item is offered for that DIV. ClsKousin月年.小区分更 renames the
-- 事業 rows (大区分 1 小区分 6-14, 16-24; 2: 1-9; 5 and 7: 2-10) after 地単事業設定.
CREATE TABLE IF NOT EXISTS 中区分M (
    中区分  integer      PRIMARY KEY,
    区分名  varchar(100) NOT NULL DEFAULT ''
);
CREATE TABLE IF NOT EXISTS 中小区分M (
    大区分    integer      NOT NULL,
    中小区分  integer      NOT NULL,
    区分名    varchar(100) NOT NULL DEFAULT '',
    表示FLG01 integer NOT NULL DEFAULT 1,
    表示FLG02 integer NOT NULL DEFAULT 1,
    表示FLG03 integer NOT NULL DEFAULT 1,
    表示FLG04 integer NOT NULL DEFAULT 1,
    表示FLG05 integer NOT NULL DEFAULT 1,
    表示FLG06 integer NOT NULL DEFAULT 1,
    PRIMARY KEY (大区分, 中小区分)
);
CREATE TABLE IF NOT EXISTS 小区分M (
    大区分    integer      NOT NULL,
    中小区分  integer      NOT NULL,
    小区分    integer      NOT NULL,
    区分名    varchar(100) NOT NULL DEFAULT '',
    表示FLG01 integer NOT NULL DEFAULT 1,
    表示FLG02 integer NOT NULL DEFAULT 1,
    表示FLG03 integer NOT NULL DEFAULT 1,
    表示FLG04 integer NOT NULL DEFAULT 1,
    表示FLG05 integer NOT NULL DEFAULT 1,
    表示FLG06 integer NOT NULL DEFAULT 1,
    PRIMARY KEY (大区分, 中小区分, 小区分)
);

INSERT INTO 中区分M (中区分, 区分名) VALUES
    (0, '全体'), (1, '一般分'), (2, '70歳以上一般分'), (3, '70歳以上現役並み分'), (4, '未就学児分'), (5, '前期高齢者分');

INSERT INTO 中小区分M (大区分, 中小区分, 区分名) VALUES
    (1, 0, '合計'), (1, 1, '入院時食事療養費以外分'), (1, 2, '入院時食事療養費分'), (1, 3, '訪問看護療養費'),
    (2, 0, '差額支給分'), (2, 1, '減免額'),
    (3, 0, '療養費'), (3, 1, '出納計算書単月支出額'),
    (4, 0, '移送費'), (4, 1, '出納計算書単月支出額'),
    (5, 0, '合計'), (5, 1, '一般分'), (5, 2, '地方単独事業分'), (5, 3, 'その他'),
    (6, 0, '電算集計表'),
    (7, 0, '合計'), (7, 1, '一般分'), (7, 2, '地方単独事業分'), (7, 3, 'その他');

INSERT INTO 小区分M (大区分, 中小区分, 小区分, 区分名) VALUES
    (1, 0, 0, '合計'),
    (1, 1, 1, '入院'), (1, 1, 2, '入院外'), (1, 1, 3, '歯科'), (1, 1, 4, '調剤'), (1, 1, 5, '計'),
    (1, 1, 6, ''), (1, 1, 7, ''), (1, 1, 8, ''), (1, 1, 9, ''), (1, 1, 10, ''), (1, 1, 11, ''), (1, 1, 12, ''), (1, 1, 13, ''), (1, 1, 14, ''),
    (1, 1, 15, '一般'),
    (1, 2, 16, ''), (1, 2, 17, ''), (1, 2, 18, ''), (1, 2, 19, ''), (1, 2, 20, ''), (1, 2, 21, ''), (1, 2, 22, ''), (1, 2, 23, ''), (1, 2, 24, ''),
    (1, 2, 25, '一般'), (1, 2, 26, '計'),
    (1, 3, 27, '訪問看護療養費'),
    (2, 0, 0, '合計'),
    (2, 0, 1, ''), (2, 0, 2, ''), (2, 0, 3, ''), (2, 0, 4, ''), (2, 0, 5, ''), (2, 0, 6, ''), (2, 0, 7, ''), (2, 0, 8, ''), (2, 0, 9, ''),
    (2, 0, 10, '一般'),
    (2, 1, 11, '減免額'),
    (3, 0, 0, '小計'), (3, 0, 1, '診療費'), (3, 0, 2, '補装具'), (3, 0, 3, '柔道整復師'), (3, 0, 4, 'アンマ・マッサージ'),
    (3, 0, 5, 'ハリ・キュウ'), (3, 0, 6, 'その他'),
    (3, 1, 7, '出納計算書単月支出額'),
    (4, 0, 0, '移送費'),
    (4, 1, 1, '出納計算書単月支出額'),
    (5, 0, 0, '合計'), (5, 1, 1, '一般分'),
    (5, 2, 2, ''), (5, 2, 3, ''), (5, 2, 4, ''), (5, 2, 5, ''), (5, 2, 6, ''), (5, 2, 7, ''), (5, 2, 8, ''), (5, 2, 9, ''), (5, 2, 10, ''),
    (5, 2, 11, '計'),
    (5, 3, 12, '療養費'), (5, 3, 13, '移送費'), (5, 3, 14, '訪問看護療養費'),
    (6, 0, 0, '電算集計表'),
    (7, 0, 0, '合計'), (7, 1, 1, '一般分'),
    (7, 2, 2, ''), (7, 2, 3, ''), (7, 2, 4, ''), (7, 2, 5, ''), (7, 2, 6, ''), (7, 2, 7, ''), (7, 2, 8, ''), (7, 2, 9, ''), (7, 2, 10, ''),
    (7, 2, 11, '計'),
    (7, 3, 12, '療養費'), (7, 3, 13, '移送費'), (7, 3, 14, '訪問看護療養費');

-- Seed for the report pages: insurer 05-002 (能代市), DIV 1 (一般), the current month, one row per
-- monthly table with figures found nowhere else (the pages read TUKI = the session month).
INSERT INTO 徴収金 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 17, 770011, 0, current_date);
INSERT INTO 保険給付 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 21, 42, 551234, current_date);
INSERT INTO 秋田療養費 (NENDO, TUKI, TCD, HCD, DIV, RK271, RK272, RK273, RK274, RK275, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 4, 432100, 302470, 129630, 0, current_date);
INSERT INTO 秋田移送費 (NENDO, TUKI, TCD, HCD, DIV, IK31, IK32, IK33, IK34, IK35, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 2, 76500, 53550, 22950, 0, current_date);
INSERT INTO 食事差額 (NENDO, TUKI, TCD, HCD, DIV, T111, T114, T115, T116, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 3, 65400, 11200, 900, current_date);
INSERT INTO 高額療養 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 8, 987600, 0, current_date);
INSERT INTO 高介合算 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
VALUES (date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 2, 1, 5, 543200, 0, current_date);

-- Seed for 集計MENU (集計範囲0 = NENDO + 5 .. NENDO + 12 months): insurer 05-002, DIV 1, June and
-- September of the fiscal year inside the range and April outside it. 保険給付 T28x is the 合計 group
-- (保険給付分00 → 内訳CD 0); TFPDDATA is what 電算集計表印 sums (T13: 123450 + 234560 = 358010 in range).
INSERT INTO 保険給付 (NENDO, TUKI, TCD, HCD, DIV, T281, T282, T283, T284, T285, T286, CDATE)
SELECT n.NENDO, (n.NENDO + s.M * interval '1 month')::date, 5, 2, 1, s.K, s.K * 2, s.Y, s.Y * 0.7, s.Y * 0.3, 0, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n
CROSS JOIN (VALUES (5, 31, 1110000), (8, 32, 2220000), (3, 33, 9990000)) AS s (M, K, Y);
INSERT INTO TFPDDATA (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT n.NENDO, (n.NENDO + s.M * interval '1 month')::date, 5, 2, 1, s.K, s.K * 2, s.Y, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n
CROSS JOIN (VALUES (5, 11, 123450), (8, 12, 234560), (3, 13, 500000)) AS s (M, K, Y);
-- The other tables 集計MENU breaks down, in June of the fiscal year (inside 集計範囲0): 食事差額 T11x (合計)
-- and T121/T131/T141 (減免額), 秋田療養費 RK27x (小計) and RK301 (出納額), 秋田移送費 IK3x and IK41 (出納額),
-- 高額療養 / 高介合算 T1x (一般分).
INSERT INTO 食事差額 (NENDO, TUKI, TCD, HCD, DIV, T111, T114, T115, T116, T121, T131, T141, CDATE)
SELECT n.NENDO, (n.NENDO + interval '5 months')::date, 5, 2, 1, 9, 61700, 8800, 500, 4100, 4200, 4300, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n;
INSERT INTO 秋田療養費 (NENDO, TUKI, TCD, HCD, DIV, RK271, RK272, RK273, RK274, RK275, RK301, CDATE)
SELECT n.NENDO, (n.NENDO + interval '5 months')::date, 5, 2, 1, 6, 318600, 223020, 95580, 0, 271800, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n;
INSERT INTO 秋田移送費 (NENDO, TUKI, TCD, HCD, DIV, IK31, IK32, IK33, IK34, IK35, IK41, CDATE)
SELECT n.NENDO, (n.NENDO + interval '5 months')::date, 5, 2, 1, 1, 38200, 26740, 11460, 0, 36900, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n;
INSERT INTO 高額療養 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT n.NENDO, (n.NENDO + interval '5 months')::date, 5, 2, 1, 7, 815300, 0, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n;
INSERT INTO 高介合算 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT n.NENDO, (n.NENDO + interval '5 months')::date, 5, 2, 1, 4, 629100, 0, current_date
FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n;
