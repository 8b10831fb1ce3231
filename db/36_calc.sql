-- calc: what 算出MENU and CSV_MENU need beyond 23_sanshutsu.sql. Loaded after the other db files.
-- KLNENDO (db/35_update.sql): the target years of the 変更申請 (KLHEN), 実績報告 (KLJIS) and 変更決定
-- (CHHEN); the row goes in only when the table is empty.
INSERT INTO KLNENDO (KLHEN, KLJIS, CHHEN)
SELECT y, y, y FROM (SELECT extract(year FROM current_date - interval '5 months')::integer AS y) AS n
WHERE NOT EXISTS (SELECT 1 FROM KLNENDO);

-- 算出表Ｂ / チェックシート補助表Ｂ need the year's 退職被保険者振替整理簿 entered (地単状況F DIV 'N', 更新F 1) for
-- insurer 05-001, which the seed figures of 23_sanshutsu.sql belong to (35_update.sql may have put it already).
INSERT INTO 地単状況F (NENDO, TCD, HCD, DIV, 更新F)
SELECT n.NENDO, 5, 1, 'N', 1 FROM (SELECT date_trunc('year', current_date - interval '5 months')::date AS NENDO) AS n
WHERE NOT EXISTS (SELECT 1 FROM 地単状況F WHERE NENDO = n.NENDO AND TCD = 5 AND HCD = 1 AND DIV = 'N');
