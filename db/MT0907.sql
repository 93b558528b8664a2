-- MT0907 売掛繰越 (締日処理): tables, sequence and messages (PostgreSQL in place of the Oracle server)
CREATE TABLE SYSTM (KAISYA integer NOT NULL, HAJIME integer NOT NULL, SIME integer NOT NULL, PRIMARY KEY (KAISYA));
CREATE TABLE TENPO (KAISYA integer NOT NULL, CD integer NOT NULL, NAME varchar(40) NOT NULL, PRIMARY KEY (KAISYA, CD));
CREATE TABLE KMF (KAISYA integer NOT NULL, CD bigint NOT NULL, NAME varchar(40) NOT NULL, SIME integer NOT NULL, PRIMARY KEY (KAISYA, CD));
-- DKUBN: 1 売上, 2 返品 (stored negative), 3 入金, 100 繰越 (DATA1 = balance carried)
CREATE TABLE URTZT (
    KAISYA integer NOT NULL, TENPO integer NOT NULL, KUBN integer NOT NULL, KYAKU bigint NOT NULL, CCD bigint NOT NULL,
    S_DATE integer NOT NULL, DDATE integer NOT NULL, DENP integer NOT NULL, DKUBN integer NOT NULL, DATA1 numeric(15, 2) NOT NULL,
    TANTO bigint NOT NULL, TNMTNO integer NOT NULL, PGMID varchar(10) NOT NULL);
CREATE INDEX URTZT_IDX_1 ON URTZT (KYAKU, TENPO, DDATE);
CREATE TABLE MSG (NO integer NOT NULL PRIMARY KEY, MSG varchar(100) NOT NULL);
CREATE SEQUENCE URIITZ_SEQ_999;
INSERT INTO MSG (NO, MSG) VALUES
 (15, '該当データがありません'), (20, '保存できませんでした'), (21, '担当者が設定されていません'),
 (22, 'パス名が存在しません'), (23, 'ファイル指定を中止しました'), (26, 'ＣＳＶ書込み中です'),
 (27, 'ＣＳＶ書込みが終了しました'), (29, '保存しました'), (37, 'データ抽出中です'), (38, '売掛繰越中です'),
 (90, '画面定義ファイルが読めません');
