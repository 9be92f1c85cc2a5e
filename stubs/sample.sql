-- Stand-in data (not part of the product): sample masters and system settings for company 1.
-- Loaded by stubs/start.sh after src/sql/*.sql. The open purchase order is in stubs/sample_order.sql.
SET NAMES utf8mb4;

DELETE FROM TENPO;  DELETE FROM MAKER; DELETE FROM SNAME; DELETE FROM SIIRE; DELETE FROM TANTO;
DELETE FROM BUMON;  DELETE FROM TAXMF; DELETE FROM SETMF; DELETE FROM SYOHN; DELETE FROM SYSTM;

-- 店舗
INSERT INTO TENPO (KAISYA, CD, NM) VALUES
 (1, 1, '本店'),
 (1, 2, '駅前店');

-- メーカー
INSERT INTO MAKER (KAISYA, CD, NM) VALUES
 (1, 11, 'サンプルアパレル'),
 (1, 12, 'サンプル雑貨'),
 (1, 13, 'サンプル繊維');

-- 名称 (3:季節 6:サイズ 8:カラー 98:タグコメント)
INSERT INTO SNAME (KAISYA, KUBN, CD, NM) VALUES
 (1, 3, 1, '春'), (1, 3, 2, '夏'), (1, 3, 3, '秋'), (1, 3, 4, '冬'), (1, 3, 9, '通年'),
 (1, 6, 1, 'S'), (1, 6, 2, 'M'), (1, 6, 3, 'L'), (1, 6, 4, 'LL'), (1, 6, 5, 'F'),
 (1, 8, 1, 'ホワイト'), (1, 8, 2, 'ブラック'), (1, 8, 3, 'レッド'), (1, 8, 4, 'ブルー'), (1, 8, 5, 'グレー'),
 (1, 98, 1, 'セール品'), (1, 98, 2, '新商品'), (1, 98, 3, '限定品');

-- 仕入先 (3 は総額=内税)
INSERT INTO SIIRE (KAISYA, CD, NM, SOUGAKU, TAXKUBN, TAXCOMP, HAKUBN, HAHOU, DKEI_COMP, UKEI_COMP) VALUES
 (1, 1, '東京商事',             0, 1, 2, 0, 2, 0, 0),
 (1, 2, '大阪物産',             0, 0, 0, 1, 3, 2, 0),
 (1, 3, '名古屋トレーディング', 1, 1, 0, 0, 1, 0, 0);

-- 担当者 (PASSWORD 0 = 無し)
INSERT INTO TANTO (KAISYA, CD, NM, PASSWORD, TLEVEL) VALUES
 (1, 1, '管理者',    0,    9),
 (1, 2, '山田 太郎', 1234, 5);

-- 部門 (TAXNO 1 = 標準税率, 2 = 軽減税率)
INSERT INTO BUMON (KAISYA, CD, NM, SIRTAX, URITAX, IKUBN, TAXNO1, TAXNO2, TAXNOD) VALUES
 (1, 10, '衣料', 0, 0, 0, 1, 1, 1),
 (1, 20, '雑貨', 0, 0, 0, 1, 1, 1),
 (1, 30, '食品', 0, 0, 0, 2, 2, 2);

-- 税率 (パーセント, SDATE から有効)
INSERT INTO TAXMF (TAXNO, SDATE, RITU) VALUES
 (1, 20140401,  8.00),
 (1, 20191001, 10.00),
 (2, 20140401,  8.00);

-- 商品 (店舗 0 = 全店共通, CD = JAN(EAN-13))
INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, HINBAN, MAKER, BUMON, SIIRE, COLOR, SSIZE, COLONO, SIZENO, KISETU,
                   TEIKA, DKIN, DKINS, UKIN, UKINS, SIRTAX, URITAX, TAXNO1, TAXNO2, TAXNOD, ITAK, SETKUB, DELDATE, SETDATE) VALUES
 (1, 0, 4901234500013, 'Tシャツ ホワイト M',  'TS-100', 11, 10, 1, 'ホワイト', 'M',  1, 2, 2, 2200, 1000, 1100, 2000, 2200, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 4901234500020, 'Tシャツ ブラック L',  'TS-100', 11, 10, 1, 'ブラック', 'L',  2, 3, 2, 2200, 1050, 1155, 2000, 2200, 0, 0, 1, 1, 1, 0, 0, 0,        20240501),
 (1, 0, 4901234500037, 'ポロシャツ ブルー L', 'PS-200', 11, 10, 1, 'ブルー',   'L',  4, 3, 2, 4400, 1800, 1980, 4000, 4400, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 4901234500044, 'マグカップ',          'MG-300', 12, 20, 1, '',         '',   0, 0, 9, 1320,  500,  550, 1200, 1320, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 4901234500051, 'コーヒー豆 200g',     'CF-400', 12, 30, 1, '',         '',   0, 0, 9, 1080,  600,  648, 1000, 1080, 0, 0, 2, 2, 2, 0, 0, 0,        20240401),
 (1, 0, 4901234500068, 'フェイスタオル',      'TW-500', 13, 20, 2, 'グレー',   'F',  5, 5, 9,  880,  300,  330,  800,  880, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 4901234500075, 'ギフトセット',        'GS-600', 11, 20, 1, '',         '',   0, 0, 9, 6600, 2800, 3080, 6000, 6600, 0, 0, 1, 1, 1, 0, 1, 0,        20240401),
 (1, 0, 4901234500082, 'ハンカチ',            'HK-700', 13, 20, 3, 'ホワイト', 'F',  1, 5, 9, 1100,  400,  440, 1000, 1100, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 2000000000015, 'PB 靴下 ブラック F',  'SK-800', 11, 10, 1, 'ブラック', 'F',  2, 5, 4,  550,  200,  220,  500,  550, 0, 0, 1, 1, 1, 0, 0, 0,        20240401),
 (1, 0, 4901234500099, '廃番キャップ',        'CP-900', 11, 10, 1, 'レッド',   'F',  3, 5, 2, 1650,  700,  770, 1500, 1650, 0, 0, 1, 1, 1, 0, 0, 20240301, 20230401);

-- セット商品 4901234500075 = ポロシャツ x1 + マグカップ x2
INSERT INTO SETMF (KAISYA, CD, GYO, BARACD, KOSU) VALUES
 (1, 4901234500075, 1, 4901234500037, 1),
 (1, 4901234500075, 2, 4901234500044, 2);

-- システム設定 (SYSKEY = グローバル変数名, Boolean は '0'/'1')
INSERT INTO SYSTM (KAISYA, SYSKEY, SYSVAL) VALUES
 (1, 'gintJan1Type',              '0'),
 (1, 'gintJan2Type',              '1'),
 (1, 'gintJan1Hedda',             '20'),
 (1, 'gintMAX仕入伝票行',         '99'),
 (1, 'gintTabOrder',              '0'),
 (1, 'gint掛率桁数',              '1'),
 (1, 'gintRITU_ROUND',            '0'),
 (1, 'gint端数処理',              '0'),
 (1, 'gintSyohnTenpoLock',        '1'),
 (1, 'gintMakerZero',             '0'),
 (1, 'gint部門有効',              '1'),
 (1, 'gintTagDisable',            '0'),
 (1, 'gintCheckSDATE',            '3'),
 (1, 'gintCheckDDATE',            '3'),
 (1, 'gintCheck差額',             '0'),
 (1, 'gintLockDate',              '0'),
 (1, 'gint定価は税抜',            '0'),
 (1, 'gint委託NonCheck',          '0'),
 (1, 'gblnEnableLockDate_SDate',  '0'),
 (1, 'gblnEnableLockDate_DDate',  '0'),
 (1, 'gbln開成商事',              '0'),
 (1, 'gblnColorNameType',         '0'),
 (1, 'gblnSizeNameType',          '0'),
 (1, 'gblnDiffSiire',             '1'),
 (1, 'gblnDraroTix',              '0'),
 (1, 'gblnDDATEtoNDATE',          '0'),
 (1, 'gblnSyohnFlag',             '0'),
 (1, 'gblnUse',                   '1'),
 (1, 'gbln数量小数桁',            '0'),
 (1, 'gbln原価小数桁',            '0'),
 (1, 'gbln部門名優先',            '0'),
 (1, 'MultipleTax',               '1');
