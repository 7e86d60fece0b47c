-- SK5020 品番別ベストランキング: database (PostgreSQL)

-- メッセージ
CREATE TABLE msg (
    msgno integer PRIMARY KEY,
    msg   varchar(100) NOT NULL
);

-- システム（会社ごと：期首月、締日 0 は月末）
CREATE TABLE systm (
    kaisya integer PRIMARY KEY,
    hajime integer NOT NULL,
    sime   integer NOT NULL
);

-- 店舗、部門、メーカー
CREATE TABLE tenpo (kaisya integer, tenpo integer, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, tenpo));
CREATE TABLE bumon (kaisya integer, bumon integer, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, bumon));
CREATE TABLE maker (kaisya integer, maker integer, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, maker));

-- 名称（main 8:カラー 6:サイズ）
CREATE TABLE sname (kaisya integer, main integer, cd integer, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, main, cd));

-- 規格名称（kikakcd 1:部門S 2:季節）
CREATE TABLE kikak (
    kaisya    integer,
    bumon     integer,
    kikakcd   integer,
    kikakmeis integer,
    nm        varchar(40) NOT NULL,
    PRIMARY KEY (kaisya, bumon, kikakcd, kikakmeis)
);

-- 品番
CREATE TABLE hinban (
    maker    integer,
    hinban   varchar(15),
    nm       varchar(40)   NOT NULL,
    ukin     numeric(11)   NOT NULL,       -- 上代
    kikakcd1 integer       NOT NULL,       -- 部門S
    kikakcd2 integer       NOT NULL,       -- 季節
    PRIMARY KEY (maker, hinban)
);

-- 移動（kind 1:期首在庫 7:入荷 8:移動 9:返品 10:調整 11:売上数（在庫） 51:売上）
CREATE TABLE idou (
    kind    integer     NOT NULL,
    hiduke  integer     NOT NULL,          -- yyyyMMdd
    tenpo   integer     NOT NULL,
    daibun  integer     NOT NULL DEFAULT 0,
    bunrui  integer     NOT NULL DEFAULT 0,
    bumon   integer     NOT NULL,
    siire   integer     NOT NULL DEFAULT 0,
    maker   integer     NOT NULL,
    kurasu  integer     NOT NULL DEFAULT 0,
    shohin  bigint      NOT NULL DEFAULT 0,
    tanto   integer     NOT NULL DEFAULT 0,
    tokui   integer     NOT NULL DEFAULT 0,
    itaku   integer     NOT NULL DEFAULT 0,
    regi    integer     NOT NULL DEFAULT 0,
    hinban  varchar(15) NOT NULL,
    color   integer     NOT NULL,
    size    integer     NOT NULL,
    kisetu  integer     NOT NULL DEFAULT 0,
    kosu    numeric(11) NOT NULL DEFAULT 0,
    urkei   numeric(13) NOT NULL DEFAULT 0,
    dkei    numeric(13) NOT NULL DEFAULT 0
);
CREATE INDEX idou_idx_1 ON idou (hiduke, kind);

INSERT INTO msg VALUES
    (15, '該当するデータがありません。'),
    (17, '入力内容に誤りがあります。確認してください。'),
    (20, 'ファイルの書込みに失敗しました。'),
    (21, 'ＣＳＶファイルを作成できませんでした。'),
    (22, 'ファイルの書出しを行いませんでした。'),
    (23, 'ＰＤＦ書出しを中止しました。'),
    (24, '印刷中です。しばらくお待ちください。'),
    (25, '印刷が終了しました。'),
    (26, 'ＣＳＶ書出し中です。'),
    (27, 'ＣＳＶ書出しが終了しました。'),
    (28, 'ＰＤＦ書出し中です。'),
    (29, 'ＰＤＦ書出しが終了しました。'),
    (37, 'データを集計しています。しばらくお待ちください。'),
    (90, '画面定義ファイルを読み込めませんでした。');

INSERT INTO systm VALUES (1, 4, 0);
