-- BRINOVAN database schema (PostgreSQL 15). One CREATE TABLE per table, names and columns as the
-- code's SQL writes them (unquoted: PostgreSQL folds the ASCII letters to lower case, as the code
-- expects, e.g. GetSchema(pTable.ToLower) and COLUMN_NAME = pItem.ToLower).
-- Loaded by scripts/db.sh into a freshly created database kokuho (owner kokuho).

-- 都道府県ﾏｽﾀ: prefecture master (ClsCommon.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = nn"), left join tm1)
CREATE TABLE 都道府県ﾏｽﾀ (
    TCD     integer      NOT NULL PRIMARY KEY,
    TNM     varchar(20)  NOT NULL DEFAULT ''
);

-- 保険者マスタ: insurer master (Refer HNM/ADD1/ADD2, SEL subqueries, hm1 joins, 保険者マスタ_READ)
CREATE TABLE 保険者マスタ (
    TCD     integer      NOT NULL,
    HCD     integer      NOT NULL,
    HNM     varchar(40)  NOT NULL DEFAULT '',
    TNM     varchar(20)  NOT NULL DEFAULT '',
    DIV     integer      NOT NULL DEFAULT 0,
    SEL     integer      NOT NULL DEFAULT 0,
    OLDHCD  integer,
    NEWHCD  integer,
    ADD1    varchar(60)  NOT NULL DEFAULT '',
    ADD2    varchar(60)  NOT NULL DEFAULT '',
    PRIMARY KEY (TCD, HCD)
);

-- GENGO: eras; SDATE/EDATE compared as 'yyyyMMdd' text (GetWareki, GetWarekiR, GetGengou, gm1 joins)
CREATE TABLE GENGO (
    GENGO   varchar(10)  NOT NULL,
    SDATE   varchar(8)   NOT NULL,
    EDATE   varchar(8)   NOT NULL,
    PRIMARY KEY (SDATE)
);

-- GENGO2: eras by era-year text 'yy/MM/dd' (GetSeireki: Western year = era year + ADDNEN)
CREATE TABLE GENGO2 (
    GENGO   varchar(10)  NOT NULL,
    SDATE   varchar(8)   NOT NULL,
    EDATE   varchar(8)   NOT NULL,
    ADDNEN  integer      NOT NULL,
    PRIMARY KEY (SDATE)
);

-- 地単事業名: local subsidy programme names per insurer (SubsidyData.基本設定前 copies them per year)
CREATE TABLE 地単事業名 (
    TCD     integer      NOT NULL,
    HCD     integer      NOT NULL,
    NO      integer      NOT NULL,
    CD      integer      NOT NULL DEFAULT 0,
    事業名  varchar(60)  NOT NULL DEFAULT '',
    PRIMARY KEY (TCD, HCD, NO)
);

-- 地単事業設定: programme settings per fiscal year (NENDO = yyyy/01/01 as TMENU computes it)
CREATE TABLE 地単事業設定 (
    TCD               integer      NOT NULL,
    HCD               integer      NOT NULL,
    NENDO             date         NOT NULL,
    NO                integer      NOT NULL,
    CD                integer      NOT NULL DEFAULT 0,
    事業名            varchar(60)  NOT NULL DEFAULT '',
    一般被保険者数    integer      NOT NULL DEFAULT 0,
    地単被保険者数01  integer      NOT NULL DEFAULT 0,
    地単被保険者数02  integer      NOT NULL DEFAULT 0,
    地単被保険者数03  integer      NOT NULL DEFAULT 0,
    地単被保険者数04  integer      NOT NULL DEFAULT 0,
    地単被保険者数05  integer      NOT NULL DEFAULT 0,
    地単被保険者数06  integer      NOT NULL DEFAULT 0,
    地単被保険者数07  integer      NOT NULL DEFAULT 0,
    地単被保険者数08  integer      NOT NULL DEFAULT 0,
    地単被保険者数09  integer      NOT NULL DEFAULT 0,
    地単被保険者数10  integer      NOT NULL DEFAULT 0,
    地単給付割合      numeric(6,3) NOT NULL DEFAULT 0,
    変更申請_大CD     varchar(10)  NOT NULL DEFAULT '',
    変更申請_中CD     varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD01   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD02   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD03   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD04   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD05   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD06   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD07   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD08   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD09   varchar(10)  NOT NULL DEFAULT '',
    変更申請_小CD10   varchar(10)  NOT NULL DEFAULT '',
    実績報告_大CD     varchar(10)  NOT NULL DEFAULT '',
    実績報告_中CD     varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD01   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD02   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD03   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD04   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD05   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD06   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD07   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD08   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD09   varchar(10)  NOT NULL DEFAULT '',
    実績報告_小CD10   varchar(10)  NOT NULL DEFAULT '',
    現物償還区分      integer      NOT NULL DEFAULT 0,
    該当１号２号区分  integer      NOT NULL DEFAULT 0,
    給付割合01        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合02        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合03        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合04        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合05        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合06        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合07        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合08        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合09        numeric(6,3) NOT NULL DEFAULT 0,
    給付割合10        numeric(6,3) NOT NULL DEFAULT 0,
    PRIMARY KEY (TCD, HCD, NENDO, NO)
);

-- log情報: operation log (ClsCommon.Log_Put; deleted by NENDO/TUKI, 業務, 動作内容)
CREATE TABLE log情報 (
    id        varchar(20)  NOT NULL DEFAULT '',
    nendo     varchar(30)  NOT NULL DEFAULT '',
    tuki      varchar(30)  NOT NULL DEFAULT '',
    hnm       varchar(60)  NOT NULL DEFAULT '',
    業務      varchar(40)  NOT NULL DEFAULT '',
    動作内容  varchar(200) NOT NULL DEFAULT '',
    日付      date,
    時間      time,
    削除flg   varchar(2)   NOT NULL DEFAULT ''
);

-- 調log情報: operation log of the 調整 work (ClsCommon.CyouLog_Put; deleted by NENDO1)
CREATE TABLE 調log情報 (
    id        varchar(20)  NOT NULL DEFAULT '',
    nendo1    varchar(30)  NOT NULL DEFAULT '',
    nendo2    varchar(30)  NOT NULL DEFAULT '',
    hnm       varchar(60)  NOT NULL DEFAULT '',
    業務      varchar(40)  NOT NULL DEFAULT '',
    動作内容  varchar(200) NOT NULL DEFAULT '',
    日付      date,
    時間      time,
    削除flg   varchar(2)   NOT NULL DEFAULT ''
);
