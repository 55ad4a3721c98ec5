-- MT2313 仕入先別仕入推移表 のテーブルと初期データ
CREATE TABLE msgmf (
    msg_no  integer PRIMARY KEY,
    msg     varchar(200) NOT NULL
);

CREATE TABLE systm (
    kaisya  integer PRIMARY KEY,
    hajime  integer NOT NULL,   -- 期首月
    sime    integer NOT NULL    -- 締日（0 = 月末）
);

CREATE TABLE tenpo (
    kaisya   integer NOT NULL,
    tenpo    integer NOT NULL,
    tenpo_nm varchar(40) NOT NULL,
    PRIMARY KEY (kaisya, tenpo)
);

CREATE TABLE siire (
    kaisya   integer NOT NULL,
    siire    integer NOT NULL,
    siire_nm varchar(40) NOT NULL,
    PRIMARY KEY (kaisya, siire)
);

-- 日別実績：sirall_* 仕入（数量・原価金額・売価金額）、yos_s_* 予算
CREATE TABLE urtzm (
    hiduke      integer NOT NULL,
    tenpo       integer NOT NULL,
    dbnri       integer NOT NULL DEFAULT 0,
    bunri       integer NOT NULL DEFAULT 0,
    bumon       integer NOT NULL DEFAULT 0,
    siire       integer NOT NULL DEFAULT 0,
    maker       bigint  NOT NULL DEFAULT 0,
    class       integer NOT NULL DEFAULT 0,
    syohn       bigint  NOT NULL DEFAULT 0,
    tanto       integer NOT NULL DEFAULT 0,
    tokui       bigint  NOT NULL DEFAULT 0,
    itaku       integer NOT NULL DEFAULT 0,
    report      integer NOT NULL DEFAULT 0,
    regi        integer NOT NULL DEFAULT 0,
    sirall_kosu numeric(12) NOT NULL DEFAULT 0,
    sirall_dkei numeric(14) NOT NULL DEFAULT 0,
    sirall_ukei numeric(14) NOT NULL DEFAULT 0,
    yos_s_kosu  numeric(12) NOT NULL DEFAULT 0,
    yos_s_dkei  numeric(14) NOT NULL DEFAULT 0,
    yos_s_ukei  numeric(14) NOT NULL DEFAULT 0
);
CREATE INDEX urtzm_idx_1 ON urtzm (hiduke, tenpo, siire);

INSERT INTO systm (kaisya, hajime, sime) VALUES (1, 4, 0);

INSERT INTO msgmf (msg_no, msg) VALUES
    (15, '該当するデータがありません。'),
    (17, '入力に誤りがあります。'),
    (20, 'ファイルの書出しでエラーが発生しました。'),
    (21, '書出しを中止しました。'),
    (22, 'ファイル名の拡張子は .csv にしてください。'),
    (23, 'ファイル名の拡張子は .pdf にしてください。'),
    (24, '印刷中です。'),
    (25, '印刷しました。'),
    (26, 'ＣＳＶ書出し中です。'),
    (27, 'ＣＳＶを書出しました。'),
    (28, 'ＰＤＦ書出し中です。'),
    (29, 'ＰＤＦを書出します。'),
    (90, '画面定義ファイルが読めません。');
