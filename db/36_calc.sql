-- calc: what 算出MENU and CSV_MENU need beyond 23_sanshutsu.sql. Loaded after the other db files.
-- KLNENDO (shared klkyo database, here the same database kokuho): the target years of the 変更申請 (KLHEN),
-- 実績報告 (KLJIS) and 変更決定 (CHHEN) as years; the menus take January 1st of each (the form gﾈﾝﾄﾞ has) and
-- use it when it is not later than the session's fiscal year. 更新MENU reads the same table, so it may
-- already exist; the row goes in only when the table is empty.
CREATE TABLE IF NOT EXISTS KLNENDO (
    KLHEN    integer      NOT NULL,
    KLJIS    integer      NOT NULL,
    CHHEN    integer      NOT NULL
);
INSERT INTO KLNENDO (KLHEN, KLJIS, CHHEN)
SELECT y, y, y FROM (SELECT extract(year FROM current_date - interval '5 months')::integer AS y) AS n
WHERE NOT EXISTS (SELECT 1 FROM KLNENDO);

-- 算出表Ｂ / チェックシート補助表Ｂ need the year's 退職被保険者振替整理簿 entered (地単状況F DIV 'N', 更新F 1) for
-- insurer 05-001, which the seed figures of 23_sanshutsu.sql belong to (35_update.sql may have put it already).
INSERT INTO 地単状況F (NENDO, TCD, HCD, DIV, 更新F)
SELECT n.NENDO, 5, 1, 'N', 1 FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n
WHERE NOT EXISTS (SELECT 1 FROM 地単状況F WHERE NENDO = n.NENDO AND TCD = 5 AND HCD = 1 AND DIV = 'N');
