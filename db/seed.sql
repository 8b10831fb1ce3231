-- BRINOVAN seed data: the masters the start needs. Loaded by scripts/db.sh after schema.sql.
-- The sign-in stand-in (stubs/KLKYO/login.aspx) pre-fills prefecture 05 and insurer 001.

-- Eras as GetWareki reads them: the row whose SDATE <= 'yyyyMMdd' <= EDATE; era year = year - SDATE year + 1
INSERT INTO GENGO (GENGO, SDATE, EDATE) VALUES
    ('明治', '18680125', '19120729'),
    ('大正', '19120730', '19261224'),
    ('昭和', '19261225', '19890107'),
    ('平成', '19890108', '20190430'),
    ('令和', '20190501', '99991231');

-- Eras by era-year text (GetSeireki: 'yy/MM/dd' of the current era + ADDNEN)
INSERT INTO GENGO2 (GENGO, SDATE, EDATE, ADDNEN) VALUES
    ('令和', '01/05/01', '99/12/31', 2018);

INSERT INTO 都道府県ﾏｽﾀ (TCD, TNM) VALUES
    (5, '秋田県');

INSERT INTO 保険者マスタ (TCD, HCD, HNM, TNM, DIV, SEL, OLDHCD, NEWHCD, ADD1, ADD2) VALUES
    (5, 1, '秋田市', '秋田県', 0, 0, 0, 0, '秋田県秋田市山王一丁目１番１号', ''),
    (5, 2, '能代市', '秋田県', 0, 0, 0, 0, '秋田県能代市上町１番３号', ''),
    (5, 3, '横手市', '秋田県', 0, 0, 0, 0, '秋田県横手市条里一丁目１番１号', '');

INSERT INTO 地単事業名 (TCD, HCD, NO, CD, 事業名)
SELECT 5, h.HCD, n.NO, n.CD, n.事業名
FROM (VALUES (1), (2), (3)) AS h (HCD)
CROSS JOIN (VALUES (1, 1, '高齢身体障害者医療'),
                   (2, 2, '重度心身障害者医療'),
                   (3, 3, '乳幼児医療'),
                   (4, 4, '母子家庭等医療'),
                   (5, 5, '父子家庭医療'),
                   (6, 6, '単独事業'),
                   (7, 7, 'その他')) AS n (NO, CD, 事業名);

-- 地単事業設定 for the current fiscal year as TMENU computes it (months 1-5 belong to the previous
-- year; NENDO is January 1st of that year). Insurer 001 has its 一般被保険者数 set, so TMENU shows
-- no 注意 line; insurer 002 has rows with 一般被保険者数 0 and insurer 003 none, so TMENU shows it.
INSERT INTO 地単事業設定 (TCD, HCD, NENDO, NO, CD, 事業名, 一般被保険者数, 地単被保険者数01, 地単給付割合)
SELECT m.TCD, m.HCD,
       date_trunc('year', current_date - interval '5 months')::date,
       m.NO, m.CD, m.事業名,
       CASE m.HCD WHEN 1 THEN 52000 ELSE 0 END,
       CASE m.HCD WHEN 1 THEN 1200 ELSE 0 END,
       CASE m.HCD WHEN 1 THEN 0.9 ELSE 0 END
FROM 地単事業名 AS m
WHERE m.HCD IN (1, 2) AND m.NO <= 3;
