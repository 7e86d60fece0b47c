-- Stand-in data (stubs/): a small company's masters and movements to try SK5020 with.
-- Movements are dated from current_date when loaded, so that today's week has sales.

INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店');
INSERT INTO bumon VALUES (1, 10, 'レディース'), (1, 20, 'メンズ'), (1, 30, 'キッズ');
INSERT INTO maker VALUES (1, 101, 'アルファ'), (1, 102, 'ブラボー'), (1, 103, 'チャーリー');
INSERT INTO sname VALUES
    (1, 8, 1, 'ホワイト'), (1, 8, 2, 'ブラック'), (1, 8, 3, 'ネイビー'),
    (1, 6, 1, 'Ｓサイズ'), (1, 6, 2, 'Ｍサイズ'), (1, 6, 3, 'Ｌサイズ');
INSERT INTO kikak
    SELECT 1, b, 1, s, nm FROM (VALUES (10, 1, 'トップス'), (10, 2, 'ボトムス'), (20, 1, 'シャツ'),
                                       (20, 2, 'パンツ'), (30, 1, 'ベビー'), (30, 2, 'ジュニア')) v(b, s, nm);
INSERT INTO kikak
    SELECT 1, b, 2, s, nm FROM (VALUES (10), (20), (30)) d(b),
                               (VALUES (1, '春'), (2, '夏'), (3, '秋'), (4, '冬')) k(s, nm);

CREATE TEMP TABLE s_hin (maker int, hinban varchar(15), nm varchar(40), ukin int, kikakcd1 int, kikakcd2 int, bumon int, no int);
INSERT INTO s_hin VALUES
    (101, 'A-1001', 'コットンＴシャツ',   2900, 1, 1, 10,  1),
    (101, 'A-1002', 'リネンブラウス',     5900, 1, 2, 10,  2),
    (101, 'A-2001', 'テーパードパンツ',   6900, 2, 3, 10,  3),
    (101, 'A-3001', 'ボーダーシャツ',     3900, 1, 4, 20,  4),
    (102, 'B-1001', 'オックスフォードシャツ', 4900, 1, 3, 20,  5),
    (102, 'B-2001', 'チノパンツ',         5900, 2, 3, 20,  6),
    (102, 'B-2002', 'デニムパンツ',       7900, 2, 4, 20,  7),
    (102, 'B-3001', 'ロゴスウェット',     4500, 1, 4, 10,  8),
    (103, 'C-1001', 'ベビーロンパース',   2500, 1, 1, 30,  9),
    (103, 'C-1002', 'ベビーカーディガン', 3500, 1, 3, 30, 10),
    (103, 'C-2001', 'キッズハーフパンツ', 2200, 2, 2, 30, 11),
    (103, 'C-2002', 'キッズジーンズ',     3200, 2, 4, 30, 12);
INSERT INTO hinban SELECT maker, hinban, nm, ukin, kikakcd1, kikakcd2 FROM s_hin;

-- 在庫単位（品番 x カラー２色 x サイズ３種 x 店舗３店）
CREATE TEMP TABLE s_sku AS
    SELECT h.*, c.color, z.size, t.tenpo, (h.no * 6 + c.n * 3 + z.size) AS sku
      FROM s_hin h,
           (VALUES (0), (1)) c0(n) CROSS JOIN LATERAL (SELECT c0.n, (h.no + c0.n) % 3 + 1 AS color) c,
           (VALUES (1), (2), (3)) z(size),
           (VALUES (1), (2), (3)) t(tenpo);

CREATE TEMP VIEW s_day AS SELECT d, to_char(current_date - d, 'YYYYMMDD')::int AS hiduke FROM generate_series(0, 400) d;

-- 期首在庫（400日前）、入荷（60日前）
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT 1, (SELECT hiduke FROM s_day WHERE d = 400), tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2, 80, 0, 0 FROM s_sku;
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT 7, (SELECT hiduke FROM s_day WHERE d = 60), tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2, 20 + sku % 4, 0, 0 FROM s_sku;
-- 店舗移動（本店 → 駅前店、30日前）、返品、調整
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT 8, (SELECT hiduke FROM s_day WHERE d = 30), tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2,
           CASE tenpo WHEN 1 THEN -2 ELSE 2 END, 0, 0 FROM s_sku WHERE tenpo IN (1, 2) AND sku % 5 = 0;
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT 9, (SELECT hiduke FROM s_day WHERE d = 10), tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2, 1, 0, 0 FROM s_sku WHERE sku % 7 = 0;
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT 10, (SELECT hiduke FROM s_day WHERE d = 5), tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2, -1, 0, 0 FROM s_sku WHERE sku % 11 = 0;

-- 売上（売上 51 と在庫の売上数 11、同じ数量）
CREATE TEMP TABLE s_uri AS
    SELECT s.*, y.hiduke, 1 + (y.d + s.sku) % 2 AS kosu
      FROM s_sku s, s_day y
     WHERE y.d <= 380 AND (y.d + s.sku + s.tenpo * 2 + s.no) % 12 = 0;
INSERT INTO idou (kind, hiduke, tenpo, daibun, bunrui, bumon, siire, maker, kurasu, tanto, regi, hinban, color, size, kisetu, kosu, urkei, dkei)
    SELECT k, hiduke, tenpo, bumon / 10, bumon, bumon, maker, maker, kikakcd1, 1, tenpo, hinban, color, size, kikakcd2, kosu,
           CASE k WHEN 51 THEN kosu * ukin ELSE 0 END, CASE k WHEN 51 THEN kosu * round(ukin * 0.45) ELSE 0 END
      FROM s_uri, (VALUES (51), (11)) kk(k);
