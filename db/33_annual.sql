-- annual: seed rows for the annual menu (年次, TNMENU) and the delete menu (削除MENU).
-- The annual tables (退職振替, 地単有無表, 地単状況F) are created in 21_getsunen.sql / 20_tanclass.sql and
-- 退職振替 is seeded there for insurer 05-001 (KBN 1 and 2, DIV 1-5); TNMENU makes the DIV 0 / KBN 3
-- rows and the status rows itself.
--
-- Delete menu: insurer 05-002 (能代市) gets one DIV 1 row in each monthly table that 削除MENU empties
-- (TFPDDATA, 徴収金, 保険給付, 食事差額, 秋田療養費, 秋田移送費, 高額療養, 高介合算) for the months 24, 25
-- and 26 months back, and a 退職振替 row (KBN 1, DIV 1) for the fiscal year of the month 24 months back
-- and the year before it. Old months, so that no other part's rows (this year's) are in the range: a
-- delete of the months 25-24 back and of that fiscal year (年度) leaves the oldest month and year.
-- NENDO is January 1st of the fiscal year as TMENU computes it (months 1-5 belong to the year before).

INSERT INTO TFPDDATA (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 3, 6, 33000 + m.N, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 徴収金 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 2, 31000 + m.N, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 保険給付 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 4, 8, 32000 + m.N, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 食事差額 (NENDO, TUKI, TCD, HCD, DIV, T111, T114, T115, T116, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 1, 34000 + m.N, 0, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 秋田療養費 (NENDO, TUKI, TCD, HCD, DIV, RK271, RK272, RK273, RK274, RK275, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 1, 35000 + m.N, 0, 0, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 秋田移送費 (NENDO, TUKI, TCD, HCD, DIV, IK31, IK32, IK33, IK34, IK35, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 1, 36000 + m.N, 0, 0, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 高額療養 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 1, 37000 + m.N, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 高介合算 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, CDATE)
SELECT date_trunc('year', m.TUKI - interval '5 months')::date, m.TUKI, 5, 2, 1, 1, 38000 + m.N, 0, current_date
FROM (SELECT (date_trunc('month', current_date) - n * interval '1 month')::date AS TUKI, n AS N
      FROM generate_series(24, 26) AS n) AS m;

INSERT INTO 退職振替 (NENDO, TCD, HCD, KBN, DIV, T11, T12, T13, CDATE)
SELECT (date_trunc('year', current_date - interval '29 months') - y * interval '1 year')::date, 5, 2, 1, 1,
       39000 + y, 10, 5000, current_date
FROM generate_series(0, 1) AS y;
