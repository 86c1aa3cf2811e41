-- H7633DK 発注入庫残集計：読み込むテーブル（PostgreSQL）
DROP TABLE IF EXISTS SYSTM, MSGMF, TENPO, MAKER, KISETU, HACYU;

-- システム（会社ごとの期首月・締日 0 = 月末）
CREATE TABLE SYSTM (
    KAISYA  INTEGER PRIMARY KEY,
    HAJIME  INTEGER NOT NULL,
    SIME    INTEGER NOT NULL
);

-- メッセージ
CREATE TABLE MSGMF (
    MSG_NO  INTEGER PRIMARY KEY,
    MSG     VARCHAR(100) NOT NULL
);

-- 店舗・ブランド・季節マスタ
CREATE TABLE TENPO  (TENPO  INTEGER PRIMARY KEY, TNAME VARCHAR(40) NOT NULL);
CREATE TABLE MAKER  (MAKER  INTEGER PRIMARY KEY, MNAME VARCHAR(40) NOT NULL);
CREATE TABLE KISETU (KISETU INTEGER PRIMARY KEY, KNAME VARCHAR(40) NOT NULL);

-- 発注明細（NDATE = 納期 yyyyMMdd、KOSU = 発注数、SIKOSU = 入庫数、UKIN = 売単価）
CREATE TABLE HACYU (
    ID      SERIAL PRIMARY KEY,
    TENPO   INTEGER NOT NULL,
    MAKER   INTEGER NOT NULL,
    KISETU  INTEGER NOT NULL,
    NDATE   INTEGER NOT NULL,
    KOSU    INTEGER NOT NULL,
    SIKOSU  INTEGER NOT NULL,
    UKIN    NUMERIC(11, 2) NOT NULL
);
CREATE INDEX HACYU_NDATE ON HACYU (NDATE);

INSERT INTO SYSTM VALUES (1, 3, 0);

INSERT INTO MSGMF VALUES
    (15, '該当するデータがありません。'),
    (17, '入力エラーがあります。確認してください。'),
    (20, 'ファイルの書込みに失敗しました。'),
    (21, '出力を中止しました。'),
    (22, 'ＰＤＦファイル名（.pdf）を指定してください。'),
    (23, 'ＣＳＶファイル名（.csv）を指定してください。'),
    (26, 'ＣＳＶ出力中です。'),
    (27, 'ＣＳＶ出力が終了しました。'),
    (28, 'ＰＤＦ作成中です。'),
    (29, 'ＰＤＦ出力中です。'),
    (37, '集計中です。'),
    (90, '画面定義ファイルが読めません。');
