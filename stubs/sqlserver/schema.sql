-- Stand-in for the suite's SQL Server databases (none can be had here): the SQLite script that
-- creates every table DALLAVIK reads or writes, with the columns as it names them. Amounts are
-- 64-bit integers and dates yyyymmdd integers. Used by the tests and the example through Mono's
-- provider Mono.Data.Sqlite (appSettings DbProvider); one file serves every connection string.

-- 共通DB
CREATE TABLE CF000 (
  ID INTEGER PRIMARY KEY, 年表示 INTEGER,
  年号1年号名称 TEXT, 年号1西暦変換数値 INTEGER, 年号1西暦日付範囲開始年月日 INTEGER, 年号1西暦日付範囲終了年月日 INTEGER,
  年号2年号名称 TEXT, 年号2西暦変換数値 INTEGER, 年号2西暦日付範囲開始年月日 INTEGER, 年号2西暦日付範囲終了年月日 INTEGER,
  年号3年号名称 TEXT, 年号3西暦変換数値 INTEGER, 年号3西暦日付範囲開始年月日 INTEGER, 年号3西暦日付範囲終了年月日 INTEGER,
  年号4年号名称 TEXT, 年号4西暦変換数値 INTEGER, 年号4西暦日付範囲開始年月日 INTEGER, 年号4西暦日付範囲終了年月日 INTEGER,
  年号5年号名称 TEXT, 年号5西暦変換数値 INTEGER, 年号5西暦日付範囲開始年月日 INTEGER, 年号5西暦日付範囲終了年月日 INTEGER
);
CREATE TABLE KF22 (
  工事コード INTEGER PRIMARY KEY, 工事名 TEXT, 略名称 TEXT, 登録月数 INTEGER, 契約区分 INTEGER,
  未成工事取扱区分 INTEGER, 契約登録件数 INTEGER, 実行予算率 INTEGER
);
CREATE TABLE VERINFO (メジャー INTEGER, マイナー INTEGER, ビルド INTEGER, リビジョン INTEGER);

-- 経理DB
CREATE TABLE KF02 (
  ID INTEGER PRIMARY KEY, 会社名 TEXT, 経理現在年度 INTEGER, 本年期首年月日 INTEGER, 本年期末年月日 INTEGER,
  予定原価月数 INTEGER, 現在月数システム3 INTEGER, 現在月数システム4 INTEGER, 現在月数システム5 INTEGER,
  処理区分端数処理 INTEGER
);
CREATE TABLE KF05 (処理月数 INTEGER PRIMARY KEY, 年月 INTEGER, 処理日範囲月初 INTEGER, 処理日範囲月末 INTEGER);
CREATE TABLE KF06 (データ区分 INTEGER PRIMARY KEY, システム区分名 TEXT);
CREATE TABLE KF08 (ID INTEGER PRIMARY KEY, 権限パスワード TEXT);
CREATE TABLE KF10 (
  内部科目コード INTEGER PRIMARY KEY, 科目コード INTEGER, 科目名 TEXT, 工事要素区分 INTEGER, 貸借区分 INTEGER,
  工事入力区分 INTEGER
);
CREATE TABLE KF12 (内部科目コード INTEGER, 補助コード INTEGER, 補助名称 TEXT, 略名称 TEXT, PRIMARY KEY (内部科目コード, 補助コード));
CREATE TABLE KF13 (発注者コード INTEGER PRIMARY KEY, 発注者名 TEXT);
CREATE TABLE KF20 (業種コード INTEGER PRIMARY KEY, 業種名 TEXT);
CREATE TABLE KF21 (担当者コード INTEGER PRIMARY KEY, 担当者名 TEXT);
CREATE TABLE KF25 (
  工事コード INTEGER, 登録月数 INTEGER, 契約No INTEGER, 契約日 INTEGER, 請負金 INTEGER, 消費税 INTEGER,
  工期開始 INTEGER, 工期終了 INTEGER, 実行予算材料 INTEGER, 実行予算仮設 INTEGER, 実行予算労務 INTEGER,
  実行予算外注 INTEGER, 実行予算重機 INTEGER, 実行予算経費 INTEGER, 実行予算合計 INTEGER, 税率区分 INTEGER,
  前期末入金残 INTEGER
);
CREATE TABLE KF30 (ID INTEGER PRIMARY KEY, 消費税率１適用終了日 INTEGER, 消費税率１税率１率 INTEGER, 消費税率２税率１率 INTEGER);
CREATE TABLE KF71 (
  データ区分 INTEGER, 月数 INTEGER, 伝票日付 INTEGER, 伝票No INTEGER, 工事コード INTEGER, 工種コード INTEGER,
  品名コード TEXT, 科目コード INTEGER, 未払科目コード INTEGER, 金額 INTEGER, 内税消費税 INTEGER, 外税消費税 INTEGER,
  削除ＦＬＧ INTEGER
);
CREATE TABLE KF72 (
  データ区分 INTEGER, 月数 INTEGER, 伝票日付 INTEGER, 伝票No INTEGER, 工事コード INTEGER, 工種コード INTEGER,
  品名コード TEXT, 科目コード INTEGER, 未払科目コード INTEGER, 金額 INTEGER, 内税消費税 INTEGER, 外税消費税 INTEGER,
  削除ＦＬＧ INTEGER
);
-- The suite's collation is width-insensitive, so 削除FLG is the same column as 削除ＦＬＧ.
CREATE TABLE KF76 (
  データ区分 INTEGER, 月数 INTEGER, 伝票日付 INTEGER, 伝票No INTEGER, 品名摘要コード TEXT,
  借方工事コード INTEGER, 借方工種コード INTEGER, 借方科目コード INTEGER, 借方金額 INTEGER,
  借方内税消費税 INTEGER, 借方外税消費税 INTEGER,
  貸方工事コード INTEGER, 貸方工種コード INTEGER, 貸方科目コード INTEGER, 貸方金額 INTEGER,
  貸方内税消費税 INTEGER, 貸方外税消費税 INTEGER,
  削除ＦＬＧ INTEGER, 削除FLG INTEGER GENERATED ALWAYS AS (削除ＦＬＧ)
);
CREATE TABLE KF77 (区分 INTEGER, 月数 INTEGER, Ｎｏ INTEGER, 日 INTEGER, 工事コード INTEGER, 工種コード INTEGER, 品名コード TEXT);
CREATE TABLE KF80 (
  工事コード INTEGER, 内部科目コード INTEGER, 借方 INTEGER, 貸方 INTEGER, 借方未成 INTEGER, 貸方未成 INTEGER,
  消費税 INTEGER
);
CREATE TABLE KF710 (
  データ区分 INTEGER, 月数 INTEGER, 伝票No INTEGER, 登録入力日時 TEXT, 登録入力端末 TEXT, 修正入力日時 TEXT,
  修正入力端末 TEXT
);

-- 重機DB
CREATE TABLE JF000 (ID INTEGER PRIMARY KEY, 現在月数 INTEGER);
CREATE TABLE JF100 (コード INTEGER PRIMARY KEY, 機種コード TEXT);
CREATE TABLE JF200 (月数 INTEGER, 伝票番号 INTEGER, 重機 INTEGER, 日付 INTEGER, 工事 INTEGER, 工種 INTEGER);

-- 給与DB
CREATE TABLE SF000 (ID INTEGER PRIMARY KEY, 現在処理会社コード INTEGER);
CREATE TABLE SF001 (
  会社コード INTEGER PRIMARY KEY, 現在処理月 INTEGER, 現在給与処理月数 INTEGER, 現在賞与処理月数 INTEGER, 区分2 INTEGER,
  年月1 INTEGER, 年月2 INTEGER, 年月3 INTEGER, 年月4 INTEGER, 年月5 INTEGER, 年月6 INTEGER, 年月7 INTEGER, 年月8 INTEGER, 年月9 INTEGER, 年月10 INTEGER, 年月11 INTEGER, 年月12 INTEGER, 年月13 INTEGER, 年月14 INTEGER, 年月15 INTEGER, 年月16 INTEGER, 年月17 INTEGER, 年月18 INTEGER, 年月19 INTEGER,
  年月21 INTEGER, 年月22 INTEGER, 年月23 INTEGER, 年月24 INTEGER, 年月25 INTEGER, 年月26 INTEGER, 年月27 INTEGER, 年月28 INTEGER, 年月29 INTEGER, 年月30 INTEGER, 年月31 INTEGER, 年月32 INTEGER, 年月33 INTEGER, 年月34 INTEGER, 年月35 INTEGER, 年月36 INTEGER, 年月37 INTEGER, 年月38 INTEGER, 年月39 INTEGER,
  年月41 INTEGER, 年月42 INTEGER, 年月43 INTEGER, 年月44 INTEGER, 年月45 INTEGER, 年月46 INTEGER, 年月47 INTEGER, 年月48 INTEGER, 年月49 INTEGER, 年月50 INTEGER, 年月51 INTEGER, 年月52 INTEGER, 年月53 INTEGER, 年月54 INTEGER, 年月55 INTEGER, 年月56 INTEGER, 年月57 INTEGER, 年月58 INTEGER, 年月59 INTEGER,
  年度20 INTEGER, 年度40 INTEGER, 年度60 INTEGER
);
CREATE TABLE SF010 (会社コード INTEGER, 処理月数 INTEGER, 時間換算区分 INTEGER);
CREATE TABLE SF020 (会社コード INTEGER, 処理月数 INTEGER, 銀行コード INTEGER, 支店コード INTEGER, 名称 TEXT);
CREATE TABLE SF030 (会社コード INTEGER, 処理月数 INTEGER, 部コード INTEGER, 課コード INTEGER, 所属名 TEXT);
CREATE TABLE SF200 (会社コード INTEGER, 処理月数 INTEGER, 社員コード INTEGER, 社員名 TEXT);
CREATE TABLE SF600 (処理月数 INTEGER, データNo INTEGER, 社員No INTEGER, 作業日付 INTEGER, 工事コード INTEGER);

-- 管理DB
CREATE TABLE Dbf010 (会社コード TEXT PRIMARY KEY, 会社名 TEXT);
