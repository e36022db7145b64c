-- SK5108 schema for PostgreSQL, with its fixed rows. Dates are yyyyMMdd integers; movement
-- amounts carry their sign.
SET client_min_messages = warning;
DROP TABLE IF EXISTS system, message, tenpo, bumon, siire, maker, kisetu, tanto, sname, syohin, urtzm, sitzm, idotz, zaikm;

CREATE TABLE system  (kaisya integer PRIMARY KEY, hajime integer NOT NULL, sime integer NOT NULL);
CREATE TABLE message (msgno integer PRIMARY KEY, msg text NOT NULL);
CREATE TABLE tenpo   (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE bumon   (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE siire   (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE maker   (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE kisetu  (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE tanto   (cd integer PRIMARY KEY, name text NOT NULL);
-- name master: the 品区分 names
CREATE TABLE sname   (cd integer PRIMARY KEY, name text NOT NULL);
CREATE TABLE syohin  (jan bigint PRIMARY KEY, hinkubn integer NOT NULL, bumon integer NOT NULL, siire integer NOT NULL,
                      maker integer NOT NULL, class integer NOT NULL, hinban varchar(15) NOT NULL, color integer NOT NULL,
                      size integer NOT NULL, kisetu integer NOT NULL, itaku integer NOT NULL, tounyu integer NOT NULL);
CREATE TABLE urtzm   (date integer NOT NULL, tenpo integer NOT NULL, jan bigint NOT NULL, tanto integer NOT NULL,
                      tokui bigint NOT NULL, regi integer NOT NULL, dkei numeric NOT NULL, ukei numeric NOT NULL,
                      urkei numeric NOT NULL, sori numeric NOT NULL);
CREATE TABLE sitzm   (date integer NOT NULL, tenpo integer NOT NULL, jan bigint NOT NULL, kubun integer NOT NULL,
                      dkei numeric NOT NULL, ukei numeric NOT NULL);
CREATE TABLE idotz   (date integer NOT NULL, tenpo integer NOT NULL, jan bigint NOT NULL, kubun integer NOT NULL,
                      dkei numeric NOT NULL, ukei numeric NOT NULL);
CREATE TABLE zaikm   (date integer NOT NULL, tenpo integer NOT NULL, jan bigint NOT NULL, dkei numeric NOT NULL, ukei numeric NOT NULL);
CREATE INDEX urtzm_idx_3 ON urtzm (date, tenpo);
CREATE INDEX sitzm_idx_3 ON sitzm (date, tenpo);
CREATE INDEX idotz_idx_3 ON idotz (date, tenpo);

INSERT INTO system VALUES (1, 3, 20);
INSERT INTO sname VALUES (97, 'アウトレット'), (98, 'アウトレット雑貨'), (999, 'アウトレット合計');
INSERT INTO message VALUES
 (15, '該当するデータがありません。'),
 (17, '入力エラーがあります。'),
 (20, 'ファイルの書込みでエラーが発生しました。'),
 (21, 'ファイルが選択されませんでした。'),
 (22, 'ファイルの拡張子が正しくありません。'),
 (23, 'ファイル名が正しくありません。'),
 (24, '印刷を開始します。'),
 (25, '印刷が終了しました。'),
 (26, 'ＣＳＶ書出しを開始します。'),
 (27, 'ＣＳＶファイルを書き出しました。'),
 (28, 'ＰＤＦ変換を開始します。'),
 (29, 'ＰＤＦファイルを作成します。'),
 (37, 'データを取得しています。'),
 (90, '画面定義ファイルが読めません。');
