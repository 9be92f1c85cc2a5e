-- Stand-in data (not part of the product): counters and one open purchase order for company 1.
-- Loaded by stubs/start.sh after stubs/sample.sql (products in SYOHN come from there).
SET NAMES utf8mb4;

DELETE FROM COUNTER; DELETE FROM HACY; DELETE FROM HACYM; DELETE FROM TAGTR; DELETE FROM SITZ; DELETE FROM SITZM;

-- 採番 (最後に使った番号)
INSERT INTO COUNTER (KAISYA, CNTKEY, CNTNO) VALUES
 (1, 'SIRTZ_DENP', 0),
 (1, 'SITZ_SEQ',   0),
 (1, 'HACY_SEQ',   1),
 (1, 'JAN',        0);

-- 発注伝票 500 (仕入先 1 東京商事、店舗 1 本店、発注日 2026/12/01)
INSERT INTO HACY (SEQ, KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, DDATE, MEMO1) VALUES
 (1, 1, 20261201, 1, 1, 1, 500, 20261201, 'サンプル発注');

-- 発注明細: 2 行目は 6 個中 2 個入荷済 (一部入荷)
INSERT INTO HACYM (KAISYA, SEQ, GYO, MGYO, TANTO, MAKER, BUMON, JAN, HINBAN, COLONO, COLONAME, SIZENO, SIZENAME, SIZEPAT,
                   KISETU, TOKUBAI, HAHOU, ITAK, TAXKUBN, TAXNO, TAXRATE, TAXNO_D, TAXRATE_D, KOSU, DKIN, DKINS, UKIN, UKINS,
                   GENKA, PRES, LABELNO, NDATE, NDATE1, SIKOSU, SIDATE, SIDENP, SIENDDATE, MEMO1, MEMO2) VALUES
 (1, 1, 1, 0, 1, 11, 10, 4901234500013, 'TS-100', 1, 'ホワイト', 2, 'M', 0, 2, 0, 2, 0, 0, 1, 10, 1, 10,
  10, 1000, 1100, 2000, 2200, 1000, 0, 1, 20261210, 0,  0,        0, 0, 0, '', ''),
 (1, 1, 2, 0, 1, 11, 10, 4901234500037, 'PS-200', 4, 'ブルー',   3, 'L', 0, 2, 0, 2, 0, 0, 1, 10, 1, 10,
   6, 1800, 1980, 4000, 4400, 1800, 0, 1, 20261210, 0,  2, 20261205, 0, 0, '', ''),
 (1, 1, 3, 0, 1, 12, 20, 4901234500044, 'MG-300', 0, '',         0, '',  0, 9, 0, 2, 0, 0, 1, 10, 1, 10,
  12,  500,  550, 1200, 1320,  500, 0, 0, 20261210, 0,  0,        0, 0, 0, '', '');

-- 発注 1 行目のタグ (DENPNO 33、SEQ = 発注の伝票番号)
INSERT INTO TAGTR (DENPNO, KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, SEQ, GYO, MGYO, HDATE, LABELNO, KOSU, CM1, CM2, TEIKA, MEMO1, MEMO2) VALUES
 (33, 1, 20261201, 1, 1, 1, 500, 500, 1, 0, 0, 1, 10, 2, 0, 2200, '新商品', '');
