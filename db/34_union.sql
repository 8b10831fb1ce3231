-- Union data (連合): TG00画, TGFD画, TGFD印 / TPRINT P=TR, TFDMENU, FDDTDISP.
-- TFPDDATA itself is in 24_misc.sql, 地単有無表 in 20_tanclass.sql.

-- SRTWKDSP: the work rows of an FD import (PelneniaTransferCsvExporter.SaveSortWorkSelection inserts
-- one per record read, all text but SEL).
CREATE TABLE IF NOT EXISTS SRTWKDSP (
    NENDO  varchar(20),
    TUKI   varchar(20),
    TCD    varchar(10),
    HCD    varchar(10),
    KIND   varchar(10),
    YMKIND varchar(10),
    DIV    varchar(10),
    SEL    integer DEFAULT 0,
    年度   varchar(20),
    年月   varchar(20)
);

-- SRTWK: FDDTDISP lists "select * from SRTWK" (年度, 年月, TCD, HCD, YMKIND, KIND): the sort work's
-- rows, which the importer keeps in SRTWKDSP (the exporter's FieldLayouts name the sort work SRTWK and
-- give it the same 年度/年月 columns).
CREATE OR REPLACE VIEW SRTWK AS
SELECT NENDO, TUKI, TCD, HCD, KIND, YMKIND, DIV, SEL, 年度, 年月 FROM SRTWKDSP;

-- Seed: insurer 05-003 (横手市), the current month, DIV 1 (一般) entered figures, so that TG00画 shows
-- 一般 as 有 and TPRINT P=TR / TGFD印 print them. NENDO as TG00画 computes it (months 1-5 belong to the
-- year before).
INSERT INTO TFPDDATA (NENDO, TUKI, TCD, HCD, DIV, T11, T12, T13, T51, T52, T53, T281, T282, T283, SEL, CDATE)
SELECT date_trunc('year', date_trunc('month', current_date) - interval '5 months')::date,
       date_trunc('month', current_date)::date, 5, 3, 1, 7, 14, 777000, 7, 14, 777000, 7, 14, 777000, 0, current_date;
