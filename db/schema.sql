-- MT2901 顧客企画実績表: the tables the program reads (PostgreSQL, standing in for the original
-- server), with the rows a start needs. Safe to run again: nothing is dropped.
CREATE TABLE IF NOT EXISTS tenpo  (kaisya int NOT NULL, cd int NOT NULL, nm varchar(40) NOT NULL DEFAULT '',
                                   PRIMARY KEY (kaisya, cd));                                      -- 店舗
CREATE TABLE IF NOT EXISTS tanto  (kaisya int NOT NULL, cd int NOT NULL, nm varchar(40) NOT NULL DEFAULT '',
                                   PRIMARY KEY (kaisya, cd));                                      -- 担当者
CREATE TABLE IF NOT EXISTS sname  (kaisya int NOT NULL, main int NOT NULL, sub bigint NOT NULL,
                                   nm varchar(40) NOT NULL DEFAULT '', value1 numeric(15,2) NOT NULL DEFAULT 0,
                                   PRIMARY KEY (kaisya, main, sub));                               -- その他名称
CREATE TABLE IF NOT EXISTS systm  (kaisya int PRIMARY KEY, hajime int NOT NULL, sime int NOT NULL); -- システム(期首月、締日)
CREATE TABLE IF NOT EXISTS kmf    (kaisya int NOT NULL, cd int NOT NULL, nm varchar(40) NOT NULL DEFAULT '',
                                   nyukai int NOT NULL, taikai int NOT NULL DEFAULT 0,
                                   PRIMARY KEY (kaisya, cd));                                      -- 顧客(入会日、退会日 0=在籍)
CREATE TABLE IF NOT EXISTS kikamf (kaisya int NOT NULL, tenpo int NOT NULL, cd int NOT NULL, nm varchar(40) NOT NULL DEFAULT '',
                                   strdate int NOT NULL, enddate int NOT NULL, keihi int NOT NULL DEFAULT 0,
                                   memo1 varchar(60) NOT NULL DEFAULT '', PRIMARY KEY (kaisya, tenpo, cd)); -- 企画(店舗 99999=全店)
CREATE TABLE IF NOT EXISTS kikatr (kaisya int NOT NULL, tenpo int NOT NULL, cd int NOT NULL, kokyaku int NOT NULL,
                                   PRIMARY KEY (kaisya, tenpo, cd, kokyaku));                     -- 企画対象顧客
CREATE TABLE IF NOT EXISTS urtzm  (kaisya int NOT NULL, tenpo int NOT NULL, sdate int NOT NULL, regno int NOT NULL,
                                   denp int NOT NULL, gyo int NOT NULL, kyaku int NOT NULL DEFAULT 0,
                                   kyakukbn int NOT NULL DEFAULT 0, bunrui int NOT NULL DEFAULT 0, riyu int NOT NULL DEFAULT 0,
                                   kosu int NOT NULL DEFAULT 0, urkei int NOT NULL DEFAULT 0,
                                   PRIMARY KEY (kaisya, tenpo, sdate, regno, denp, gyo));          -- 売上明細(レシート regno/denp)
CREATE INDEX IF NOT EXISTS urtzm_idx_1 ON urtzm (kaisya, sdate, tenpo);
CREATE TABLE IF NOT EXISTS msg    (no int PRIMARY KEY, msg varchar(200) NOT NULL);                -- メッセージ

INSERT INTO msg (no, msg) VALUES
 (15, '該当する企画がありません。'),
 (17, '入力された条件に誤りがあります。'),
 (20, 'ファイルの書出しに失敗しました。'),
 (21, 'ファイルの書出しを取り消しました。'),
 (22, 'ファイルの種類が違います。'),
 (24, '印字しています。'),
 (25, '印字しました。'),
 (26, 'ＣＳＶを書き出しています。'),
 (27, 'ＣＳＶを書き出しました。'),
 (28, 'ＰＤＦの書出し先を選んでください。'),
 (29, 'ＰＤＦを書き出しています。'),
 (37, 'データを集計しています。'),
 (90, '画面定義ファイルが読めません。')
ON CONFLICT (no) DO NOTHING;
INSERT INTO systm (kaisya, hajime, sime) VALUES (1, 3, 31) ON CONFLICT (kaisya) DO NOTHING;
INSERT INTO sname (kaisya, main, sub, nm, value1) VALUES (1, 999, 1, '有効顧客年数', 1) ON CONFLICT DO NOTHING;
