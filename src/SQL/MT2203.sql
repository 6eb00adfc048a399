-- MT2203 schema for PostgreSQL, which stands in for the store system's Oracle server.
-- Dates are yyyyMMdd integers, as the program hands them over.

CREATE TABLE msgmf (                -- message texts
    msg_no   integer PRIMARY KEY,
    msg_text varchar(200) NOT NULL
);

CREATE TABLE systm (                -- system master
    kaisya integer PRIMARY KEY,     -- company
    hajime integer NOT NULL,        -- first month of the fiscal year (1-12)
    sime   integer NOT NULL         -- monthly closing day (0 or 31 = month end)
);

CREATE TABLE tenpo (                -- store master
    tenpo    integer PRIMARY KEY,
    tenpo_nm varchar(40) NOT NULL
);

CREATE TABLE classmf (              -- class master
    kaisya   integer NOT NULL,
    class    integer NOT NULL,
    class_nm varchar(40) NOT NULL,
    PRIMARY KEY (kaisya, class)
);

CREATE TABLE tanto (                -- operator master
    tanto       integer PRIMARY KEY,
    tanto_nm    varchar(40) NOT NULL,
    tanto_level integer NOT NULL
);

CREATE TABLE urtzm (                -- sales
    urdate integer NOT NULL,        -- yyyyMMdd
    tenpo  integer NOT NULL,
    dbnri  integer NOT NULL DEFAULT 0,  -- 大分類
    bunri  integer NOT NULL DEFAULT 0,  -- 分類
    bumon  integer NOT NULL DEFAULT 0,  -- 部門
    siire  integer NOT NULL DEFAULT 0,  -- 仕入先
    maker  bigint  NOT NULL DEFAULT 0,  -- メーカー
    class  integer NOT NULL,            -- クラス
    syohn  bigint  NOT NULL DEFAULT 0,  -- 商品
    tanto  integer NOT NULL DEFAULT 0,  -- 担当者
    tokui  bigint  NOT NULL DEFAULT 0,  -- 得意先
    report integer NOT NULL DEFAULT 0,  -- レポート
    itaku  integer NOT NULL DEFAULT 0,  -- 委託
    regi   integer NOT NULL DEFAULT 0,  -- レジ
    kosu   numeric(15,2) NOT NULL DEFAULT 0,  -- quantity
    urkei  numeric(15,0) NOT NULL DEFAULT 0,  -- sales
    dkei   numeric(15,0) NOT NULL DEFAULT 0   -- cost
);
CREATE INDEX urtzm_idx_1 ON urtzm (urdate, tenpo, class);

CREATE TABLE yosan (                -- sales budget
    ysdate    integer NOT NULL,     -- yyyyMMdd
    tenpo     integer NOT NULL,
    class     integer NOT NULL,
    yos_urkei numeric(15,0) NOT NULL DEFAULT 0
);

CREATE TABLE prtseq (               -- print sequence number per program (1-999)
    pgmid  varchar(10) PRIMARY KEY,
    seq_no integer NOT NULL
);

INSERT INTO msgmf VALUES
 (15, 'データが存在しません。'),
 (17, '入力エラーがあります。'),
 (20, 'ファイル書き込みエラーです。'),
 (21, 'ファイルの種類が違います。'),
 (22, '処理を中止しました。'),
 (23, '処理を中止しました。'),
 (24, '印刷中です。'),
 (25, '印刷が終了しました。'),
 (26, 'ファイル出力中です。'),
 (27, 'ファイル出力しました。'),
 (28, 'ファイル出力中です。'),
 (29, 'ＰＤＦ出力中です。'),
 (90, 'xml定義ファイルを読込中にエラーが発生しました。');

INSERT INTO systm VALUES (1, 4, 0);
INSERT INTO prtseq VALUES ('MT2203', 0);
