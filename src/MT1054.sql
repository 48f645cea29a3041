-- MT1054 お誕生日リスト: the schema (Oracle SQL that also runs on PostgreSQL), the DUAL view,
-- and the rows a run needs: messages, the company's system row, area names, its store and staff.
-- Load with: psql -U mt1054 -h localhost -d mt1054 -f src/MT1054.sql
SET client_min_messages = warning;
DROP VIEW IF EXISTS DUAL;
DROP TABLE IF EXISTS MSGMF, SYSTM, SNAME, TENPO, TANTO, KMF, URTZM;

CREATE TABLE MSGMF (
    MSGNO   NUMERIC(4)   PRIMARY KEY,
    MSG     VARCHAR(200) NOT NULL
);
CREATE TABLE SYSTM (
    KAISYA  NUMERIC(3)   PRIMARY KEY,
    NM      VARCHAR(40)  NOT NULL,
    HAJIME  NUMERIC(2)   NOT NULL,          -- 期首月
    SIME    NUMERIC(2)   NOT NULL           -- 締日
);
CREATE TABLE SNAME (                        -- 科目名称 (MAIN 20: 地区)
    KAISYA  NUMERIC(3)   NOT NULL,
    MAIN    NUMERIC(3)   NOT NULL,
    SUB     NUMERIC(10)  NOT NULL,
    NM      VARCHAR(40)  NOT NULL,
    NM2     VARCHAR(40)  DEFAULT ' ' NOT NULL,
    PRIMARY KEY (KAISYA, MAIN, SUB)
);
CREATE TABLE TENPO (
    KAISYA  NUMERIC(3)   NOT NULL,
    TENPO   NUMERIC(5)   NOT NULL,
    NM      VARCHAR(40)  NOT NULL,
    PRIMARY KEY (KAISYA, TENPO)
);
CREATE TABLE TANTO (
    KAISYA  NUMERIC(3)   NOT NULL,
    TANTO   NUMERIC(5)   NOT NULL,
    NM      VARCHAR(40)  NOT NULL,
    PRIMARY KEY (KAISYA, TANTO)
);
CREATE TABLE KMF (                          -- 顧客
    KAISYA   NUMERIC(3)  NOT NULL,
    KYAKU    NUMERIC(13) NOT NULL,
    NM       VARCHAR(40) NOT NULL,
    ZIP      VARCHAR(8)  DEFAULT ' ' NOT NULL,
    ADDR1    VARCHAR(40) DEFAULT ' ' NOT NULL,
    ADDR2    VARCHAR(40) DEFAULT ' ' NOT NULL,
    ADDR3    VARCHAR(40) DEFAULT ' ' NOT NULL,
    TEL      VARCHAR(20) DEFAULT ' ' NOT NULL,
    TENPO    NUMERIC(5)  NOT NULL,
    CHIKU_CD NUMERIC(5)  DEFAULT 0 NOT NULL,
    TYMD     NUMERIC(8)  DEFAULT 0 NOT NULL,   -- 誕生日 yyyymmdd
    UDATE    NUMERIC(8)  DEFAULT 0 NOT NULL,   -- 最終売上日 yyyymmdd
    PRIMARY KEY (KAISYA, KYAKU)
);
CREATE TABLE URTZM (                        -- 売上
    KAISYA   NUMERIC(3)  NOT NULL,
    TENPO    NUMERIC(5)  NOT NULL,
    UDATE    NUMERIC(8)  NOT NULL,
    GKAYKU   NUMERIC(13) NOT NULL,             -- 顧客
    BUNRI    NUMERIC(4)  DEFAULT 0 NOT NULL,
    BUMON    NUMERIC(4)  DEFAULT 0 NOT NULL,
    SYOHN    NUMERIC(13) DEFAULT 0 NOT NULL,
    URKEI    NUMERIC(11) DEFAULT 0 NOT NULL,
    OTAX     NUMERIC(11) DEFAULT 0 NOT NULL,
    ITAX     NUMERIC(11) DEFAULT 0 NOT NULL,
    H_URKEI  NUMERIC(11) DEFAULT 0 NOT NULL,   -- 返品
    H_OTAX   NUMERIC(11) DEFAULT 0 NOT NULL,
    H_ITAX   NUMERIC(11) DEFAULT 0 NOT NULL
);
CREATE INDEX urtzm_idx_1 ON URTZM (KAISYA, TENPO, UDATE);
CREATE VIEW DUAL AS SELECT CAST('X' AS VARCHAR(1)) AS DUMMY;

INSERT INTO MSGMF (MSGNO, MSG) VALUES
 (11, '入力値が範囲外です。'),
 (12, '開始が終了より大きくなっています。'),
 (13, '担当者マスタに登録されていません。'),
 (15, '該当するデータがありません。'),
 (17, '入力エラーがあります。入力内容を確認してください。'),
 (20, 'ファイルの書込みでエラーが発生しました。'),
 (21, 'ファイルの指定をキャンセルしました。'),
 (22, 'ファイルの指定に誤りがあります。'),
 (23, 'ＰＤＦファイルの指定に誤りがあります。'),
 (26, 'ＣＳＶファイルを指定してください。'),
 (27, 'ＣＳＶファイルを書き出しました。'),
 (28, 'ＰＤＦファイルを指定してください。'),
 (29, 'ＰＤＦファイルを作成しています。'),
 (37, '処理中です。しばらくお待ちください。'),
 (90, '画面定義ファイルが読めません。');
INSERT INTO SYSTM (KAISYA, NM, HAJIME, SIME) VALUES (1, '本社', 4, 31);
INSERT INTO SNAME (KAISYA, MAIN, SUB, NM) VALUES
 (1, 20, 1, '中央地区'), (1, 20, 2, '北地区'), (1, 20, 3, '南地区'), (1, 20, 4, '東地区'), (1, 20, 5, '西地区');
INSERT INTO TENPO (KAISYA, TENPO, NM) VALUES (1, 1, '本店');
INSERT INTO TANTO (KAISYA, TANTO, NM) VALUES (1, 1, '店長');
