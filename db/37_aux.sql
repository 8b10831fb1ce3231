-- 37_aux: 補助MENU (事業登録, 基本設定, 変更設定01, 実績設定01, 選択画面, CSV_ATMN)

-- 番号表: row numbers 1..99 (SubsidyData.事業登録前 takes NO 1-9; the CSV exporters NO = 1)
CREATE TABLE IF NOT EXISTS 番号表 (
    NO integer NOT NULL
);
INSERT INTO 番号表 (NO)
SELECT g FROM generate_series(1, 99) AS g
WHERE NOT EXISTS (SELECT 1 FROM 番号表 AS t WHERE t.NO = g);

-- 事業M: the standard programme names SubsidyData.事業登録前 copies into 地単事業名 for a new insurer
CREATE TABLE IF NOT EXISTS 事業M (
    NO     integer     NOT NULL,
    CD     integer     NOT NULL DEFAULT 0,
    事業名 varchar(60) NOT NULL DEFAULT ''
);
INSERT INTO 事業M (NO, CD, 事業名)
SELECT n.NO, n.CD, n.事業名
FROM (VALUES (1, 1, '高齢身体障害者医療'), (2, 2, '重度心身障害者医療'), (3, 3, '乳幼児医療'),
             (4, 4, '母子家庭等医療'), (5, 5, '父子家庭医療'), (6, 6, '単独事業'), (7, 7, 'その他'),
             (8, 0, ''), (9, 0, '')) AS n (NO, CD, 事業名)
WHERE NOT EXISTS (SELECT 1 FROM 事業M);

-- 附表大区分: the annex's main items (変更設定01 / 実績設定01 show 大名称 and pick 大CD on 選択画面)
CREATE TABLE IF NOT EXISTS 附表大区分 (
    NENDO  date,
    区分   integer     NOT NULL DEFAULT 0,
    大CD   varchar(10) NOT NULL DEFAULT '',
    大名称 varchar(60) NOT NULL DEFAULT ''
);

-- 附表事業名 (db/35_update.sql): item names and 調整率 by 大CD / 中CD / 小CD (NENDO '0001/01/01' = every year)
ALTER TABLE 附表事業名 ADD COLUMN IF NOT EXISTS 大CD     varchar(10) NOT NULL DEFAULT '';
ALTER TABLE 附表事業名 ADD COLUMN IF NOT EXISTS 中CD     varchar(10) NOT NULL DEFAULT '';
ALTER TABLE 附表事業名 ADD COLUMN IF NOT EXISTS 小CD     varchar(10) NOT NULL DEFAULT '';
ALTER TABLE 附表事業名 ADD COLUMN IF NOT EXISTS 市組区分 integer     NOT NULL DEFAULT 0;

-- seed for the current fiscal year (as TMENU computes NENDO: January 1st of year(today - 5 months)),
-- 区分 1 = 変更申請, 2 = 実績報告
INSERT INTO 附表大区分 (NENDO, 区分, 大CD, 大名称)
SELECT date_trunc('year', current_date - interval '5 months')::date, k.区分, d.大CD, d.大名称
FROM (VALUES (1), (2)) AS k (区分)
CROSS JOIN (VALUES ('01', '療養の給付等'), ('02', '高額療養費')) AS d (大CD, 大名称);

INSERT INTO 附表事業名 (NENDO, 区分, CD, 大CD, 中CD, 小CD, 中名称, 調整率, 市組区分)
SELECT date_trunc('year', current_date - interval '5 months')::date, k.区分,
       d.大CD || d.中CD || d.小CD, d.大CD, d.中CD, d.小CD, d.中名称, d.調整率, 0
FROM (VALUES (1), (2)) AS k (区分)
CROSS JOIN (VALUES ('01', '01', '01', '一般医療', 0.9860),
                   ('01', '01', '02', '一般医療', 0.9720),
                   ('01', '01', '11', '一般医療', 0.9910),
                   ('01', '01', '19', '一般医療', 0.9950),
                   ('01', '01', '30', '一般医療', 0.9930),
                   ('01', '02', '01', '老人医療', 0.9800),
                   ('02', '01', '01', '高額療養', 0.9500)) AS d (大CD, 中CD, 小CD, 中名称, 調整率);

-- 実績報告 (区分 2) reads its 70歳現役 column from 小CD 23-29 (実績設定01), 変更申請 from 19-25;
-- 大CD 24-26 are insurer 001's rows 4-6 (db/35_update.sql)
INSERT INTO 附表事業名 (NENDO, 区分, CD, 大CD, 中CD, 小CD, 中名称, 調整率, 市組区分)
VALUES (date_trunc('year', current_date - interval '5 months')::date, 2, '010123', '01', '01', '23', '一般医療', 0.9950, 0),
       (date_trunc('year', current_date - interval '5 months')::date, 2, '240123', '24', '01', '23', '母子家庭等医療', 0.9000, 0),
       (date_trunc('year', current_date - interval '5 months')::date, 2, '250123', '25', '01', '23', '父子家庭医療', 0.9000, 0),
       (date_trunc('year', current_date - interval '5 months')::date, 2, '260123', '26', '01', '23', '単独事業', 0.9000, 0);

-- db/seed.sql loads after this file: the rows below name their values themselves.
-- 地単事業名 holds NO 1-9 for every insurer (SubsidyData.事業登録前 makes all nine; 事業登録 saves
-- all nine by NO): NO 8 and 9, which db/seed.sql leaves out, empty.
INSERT INTO 地単事業名 (TCD, HCD, NO, CD, 事業名)
SELECT 5, h.HCD, n.NO, 0, ''
FROM (VALUES (1), (2), (3)) AS h (HCD) CROSS JOIN (VALUES (8), (9)) AS n (NO)
WHERE NOT EXISTS (SELECT 1 FROM 地単事業名 AS m WHERE m.TCD = 5 AND m.HCD = h.HCD AND m.NO = n.NO);

-- 地単事業設定 of the current year for insurers 1 and 2: NO 4-9 (SubsidyData.基本設定前 copies all
-- nine 地単事業名 rows; db/seed.sql has NO 1-3).
INSERT INTO 地単事業設定 (TCD, HCD, NENDO, NO, CD, 事業名, 一般被保険者数)
SELECT 5, h.HCD, date_trunc('year', current_date - interval '5 months')::date, n.NO, n.CD, n.事業名,
       CASE h.HCD WHEN 1 THEN 52000 ELSE 0 END
FROM (VALUES (1), (2)) AS h (HCD)
CROSS JOIN (VALUES (4, 4, '母子家庭等医療'), (5, 5, '父子家庭医療'), (6, 6, '単独事業'), (7, 7, 'その他'),
                   (8, 0, ''), (9, 0, '')) AS n (NO, CD, 事業名)
WHERE NOT EXISTS (SELECT 1 FROM 地単事業設定 AS s WHERE s.TCD = 5 AND s.HCD = h.HCD AND s.NO = n.NO
                    AND s.NENDO = date_trunc('year', current_date - interval '5 months')::date);

-- The previous year's settings of insurer 2 (基本設定's 前年転記 copies them into the current year).
INSERT INTO 地単事業設定 (TCD, HCD, NENDO, NO, CD, 事業名, 一般被保険者数, 地単被保険者数01, 地単被保険者数02,
                          地単給付割合, 変更申請_大CD, 変更申請_中CD, 実績報告_大CD, 実績報告_中CD, 該当１号２号区分, 給付割合01)
SELECT 5, 2, (date_trunc('year', current_date - interval '5 months') - interval '1 year')::date,
       n.NO, n.CD, n.事業名, 48000,
       CASE n.NO WHEN 1 THEN 930 WHEN 2 THEN 410 ELSE 0 END,
       CASE n.NO WHEN 1 THEN 120 ELSE 0 END,
       CASE n.NO WHEN 1 THEN 0.8 ELSE 0 END,
       CASE n.NO WHEN 1 THEN '01' ELSE '' END, CASE n.NO WHEN 1 THEN '01' ELSE '' END,
       CASE n.NO WHEN 1 THEN '01' ELSE '' END, CASE n.NO WHEN 1 THEN '01' ELSE '' END,
       CASE n.NO WHEN 1 THEN 1 ELSE 0 END,
       CASE n.NO WHEN 1 THEN 0.8 ELSE 0 END
FROM (VALUES (1, 1, '高齢身体障害者医療'), (2, 2, '重度心身障害者医療'), (3, 3, '乳幼児医療'),
             (4, 4, '母子家庭等医療'), (5, 5, '父子家庭医療'), (6, 6, '単独事業'), (7, 7, 'その他'),
             (8, 0, ''), (9, 0, '')) AS n (NO, CD, 事業名)
WHERE NOT EXISTS (SELECT 1 FROM 地単事業設定 AS s WHERE s.TCD = 5 AND s.HCD = 2 AND s.NO = n.NO
                    AND s.NENDO = (date_trunc('year', current_date - interval '5 months') - interval '1 year')::date);

-- 附表事業名 rows that carry the code only as CD (大CD & 中CD & 小CD, two digits each): the parts too,
-- as 変更設定01 / 実績設定01 look them up by 大CD, 中CD and 小CD.
UPDATE 附表事業名
SET 大CD = substr(CD, 1, 2), 中CD = substr(CD, 3, 2), 小CD = substr(CD, 5, 2)
WHERE 大CD = '' AND length(CD) = 6;

-- 運用環境: the installation's settings CSV_ATMN reads on opening (network selection / report / network
-- use; none here)
CREATE TABLE IF NOT EXISTS 運用環境 (
    NETSELECT varchar(10) NOT NULL DEFAULT '0',
    NETREPORT varchar(10) NOT NULL DEFAULT '0',
    NETWORK   varchar(10) NOT NULL DEFAULT '0'
);
ALTER TABLE 運用環境 ADD COLUMN IF NOT EXISTS NETSELECT varchar(10) NOT NULL DEFAULT '0';
ALTER TABLE 運用環境 ADD COLUMN IF NOT EXISTS NETREPORT varchar(10) NOT NULL DEFAULT '0';
ALTER TABLE 運用環境 ADD COLUMN IF NOT EXISTS NETWORK   varchar(10) NOT NULL DEFAULT '0';
INSERT INTO 運用環境 (NETSELECT, NETREPORT, NETWORK)
SELECT '0', '0', '0' WHERE NOT EXISTS (SELECT 1 FROM 運用環境);
