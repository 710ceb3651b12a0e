-- B8ProDB.sql: the host's database B8ProDB.mdb as SQLite SQL (built with `sqlite3 B8ProDB.mdb < B8ProDB.sql`).
-- Only the tables and columns that OutputHP reads. The saved Jet queries (Q_...) are views.
-- Declared types (read by the OleDb stand-in): YESNO Boolean stored 1/0, LONG Int32, SHORT Int16, DOUBLE Double,
-- CURRENCY Decimal, DATETIME text 'yyyy-MM-dd HH:mm:ss', TEXT/MEMO String, COUNTER autonumber (Int32).
-- Dates the code compares as text keep the host's text layout: 登録日 and 確認日 'yy/MM/dd', 価格履歴マスタ.日付
-- 'yyyy/MM/dd', 引渡年月 'yyyy/MM/dd', 西暦築年月 'yyyy/MM'. Dates relative to today are computed when the file is
-- built (strftime/datetime with 'localtime'), so new listings and recent price changes are recent on a run the
-- same day. 特選コード is 200 characters of 0/1: character n flags the n-th 特選 (by 表示順番) of the listing's
-- 切替フラグ group (種別 0-2: group 0, 種別 3-4: group 1).
-- Text columns hold '' rather than NULL, numbers 0, so CStr/CInt/CDbl of a cell never meets DBNull.

BEGIN TRANSACTION;

-- ============================== 物件 ==============================
-- 取扱物件 (listings in hand). 物件分類 0 空き, 1 商談中, 2 成約, 3 公開終了/売止め; 公開オプション 0 一般公開, 1 メール会員, 2 会員限定, 3 非公開(予約)
CREATE TABLE B_取扱物件 (
  物件番号 LONG DEFAULT 0,
  物件コード TEXT DEFAULT '',
  種別 LONG DEFAULT 0,
  種目 TEXT DEFAULT '',
  物件分類 LONG DEFAULT 0,
  公開オプション LONG DEFAULT 0,
  HP公開 YESNO DEFAULT 0,
  画像公開方式 LONG DEFAULT 0,
  登録日 TEXT DEFAULT '',
  編集日 DATETIME,
  確認日 TEXT DEFAULT '',
  確認予定日 DATETIME,
  特選コード TEXT DEFAULT '',
  特色 TEXT DEFAULT '',
  物件名 TEXT DEFAULT '',
  住所1 TEXT DEFAULT '',
  価格 DOUBLE DEFAULT 0,
  坪単価 DOUBLE DEFAULT 0,
  年間収入 DOUBLE DEFAULT 0,
  利回り DOUBLE DEFAULT 0,
  現状・予想 TEXT DEFAULT '',
  沿線番号 LONG DEFAULT 0,
  駅番号 LONG DEFAULT 0,
  沿線 TEXT DEFAULT '',
  駅名 TEXT DEFAULT '',
  バス LONG DEFAULT 0,
  徒歩 LONG DEFAULT 0,
  車 LONG DEFAULT 0,
  沿線番号2 LONG DEFAULT 0,
  駅番号2 LONG DEFAULT 0,
  沿線2 TEXT DEFAULT '',
  駅名2 TEXT DEFAULT '',
  バス2 LONG DEFAULT 0,
  徒歩2 LONG DEFAULT 0,
  車2 LONG DEFAULT 0,
  沿線番号3 LONG DEFAULT 0,
  駅番号3 LONG DEFAULT 0,
  沿線3 TEXT DEFAULT '',
  駅名3 TEXT DEFAULT '',
  バス3 LONG DEFAULT 0,
  徒歩3 LONG DEFAULT 0,
  車3 LONG DEFAULT 0,
  バス停種別 TEXT DEFAULT '',
  バス停名 TEXT DEFAULT '',
  バス停時間 LONG DEFAULT 0,
  バス停手段 TEXT DEFAULT '',
  最寄施設距離 LONG DEFAULT 0,
  小学校区 TEXT DEFAULT '',
  小学校距離 LONG DEFAULT 0,
  中学校区 TEXT DEFAULT '',
  中学校距離 LONG DEFAULT 0,
  土地面積 DOUBLE DEFAULT 0,
  建物面積 DOUBLE DEFAULT 0,
  私道面積 DOUBLE DEFAULT 0,
  バルコニ面積 DOUBLE DEFAULT 0,
  部屋数 LONG DEFAULT 0,
  間取 TEXT DEFAULT '',
  間取番号 LONG DEFAULT 0,
  間取予備 TEXT DEFAULT '',
  間取詳細 TEXT DEFAULT '',
  建物構造 TEXT DEFAULT '',
  地上階 LONG DEFAULT 0,
  地下階 LONG DEFAULT 0,
  階建 LONG DEFAULT 0,
  棟総戸数 LONG DEFAULT 0,
  方向 TEXT DEFAULT '',
  西暦築年月 TEXT DEFAULT '',
  和暦築年月 TEXT DEFAULT '',
  引渡年月 TEXT DEFAULT '',
  引渡時期 TEXT DEFAULT '',
  取引態様 TEXT DEFAULT '',
  現況 TEXT DEFAULT '',
  地目 TEXT DEFAULT '',
  土地権利 TEXT DEFAULT '',
  用途地域1 TEXT DEFAULT '',
  用途地域2 TEXT DEFAULT '',
  建ぺい率1 DOUBLE DEFAULT 0,
  建ぺい率2 DOUBLE DEFAULT 0,
  容積率1 DOUBLE DEFAULT 0,
  容積率2 DOUBLE DEFAULT 0,
  都市計画 TEXT DEFAULT '',
  建築条件 TEXT DEFAULT '',
  国土法届出 TEXT DEFAULT '',
  地勢 TEXT DEFAULT '',
  借地期間年 LONG DEFAULT 0,
  借地期間月 LONG DEFAULT 0,
  借地期限年 LONG DEFAULT 0,
  借地期限月 LONG DEFAULT 0,
  借地料 DOUBLE DEFAULT 0,
  セットバック区分 TEXT DEFAULT '',
  セットバック面積 DOUBLE DEFAULT 0,
  セットバック距離 DOUBLE DEFAULT 0,
  管理費 DOUBLE DEFAULT 0,
  修繕積立費 DOUBLE DEFAULT 0,
  管理形態 TEXT DEFAULT '',
  駐車場 TEXT DEFAULT '',
  駐車場月額 DOUBLE DEFAULT 0,
  評価点 DOUBLE DEFAULT 0,
  Webコメント MEMO DEFAULT '',
  携帯Webコメント MEMO DEFAULT '',
  備考 MEMO DEFAULT '',
  フリーテキスト MEMO DEFAULT '',
  フリー1 TEXT DEFAULT '',
  フリー2 TEXT DEFAULT '',
  フリー3 TEXT DEFAULT '',
  YoutubeID TEXT DEFAULT '',
  元付業者No LONG DEFAULT 0,
  客付業者No LONG DEFAULT 0,
  PRIMARY KEY (物件番号)
);

-- 不要物件 (closed listings). Same columns in the same order as B_取扱物件 (the code UNIONs and Merges them).
CREATE TABLE B_不要物件 (
  物件番号 LONG DEFAULT 0,
  物件コード TEXT DEFAULT '',
  種別 LONG DEFAULT 0,
  種目 TEXT DEFAULT '',
  物件分類 LONG DEFAULT 0,
  公開オプション LONG DEFAULT 0,
  HP公開 YESNO DEFAULT 0,
  画像公開方式 LONG DEFAULT 0,
  登録日 TEXT DEFAULT '',
  編集日 DATETIME,
  確認日 TEXT DEFAULT '',
  確認予定日 DATETIME,
  特選コード TEXT DEFAULT '',
  特色 TEXT DEFAULT '',
  物件名 TEXT DEFAULT '',
  住所1 TEXT DEFAULT '',
  価格 DOUBLE DEFAULT 0,
  坪単価 DOUBLE DEFAULT 0,
  年間収入 DOUBLE DEFAULT 0,
  利回り DOUBLE DEFAULT 0,
  現状・予想 TEXT DEFAULT '',
  沿線番号 LONG DEFAULT 0,
  駅番号 LONG DEFAULT 0,
  沿線 TEXT DEFAULT '',
  駅名 TEXT DEFAULT '',
  バス LONG DEFAULT 0,
  徒歩 LONG DEFAULT 0,
  車 LONG DEFAULT 0,
  沿線番号2 LONG DEFAULT 0,
  駅番号2 LONG DEFAULT 0,
  沿線2 TEXT DEFAULT '',
  駅名2 TEXT DEFAULT '',
  バス2 LONG DEFAULT 0,
  徒歩2 LONG DEFAULT 0,
  車2 LONG DEFAULT 0,
  沿線番号3 LONG DEFAULT 0,
  駅番号3 LONG DEFAULT 0,
  沿線3 TEXT DEFAULT '',
  駅名3 TEXT DEFAULT '',
  バス3 LONG DEFAULT 0,
  徒歩3 LONG DEFAULT 0,
  車3 LONG DEFAULT 0,
  バス停種別 TEXT DEFAULT '',
  バス停名 TEXT DEFAULT '',
  バス停時間 LONG DEFAULT 0,
  バス停手段 TEXT DEFAULT '',
  最寄施設距離 LONG DEFAULT 0,
  小学校区 TEXT DEFAULT '',
  小学校距離 LONG DEFAULT 0,
  中学校区 TEXT DEFAULT '',
  中学校距離 LONG DEFAULT 0,
  土地面積 DOUBLE DEFAULT 0,
  建物面積 DOUBLE DEFAULT 0,
  私道面積 DOUBLE DEFAULT 0,
  バルコニ面積 DOUBLE DEFAULT 0,
  部屋数 LONG DEFAULT 0,
  間取 TEXT DEFAULT '',
  間取番号 LONG DEFAULT 0,
  間取予備 TEXT DEFAULT '',
  間取詳細 TEXT DEFAULT '',
  建物構造 TEXT DEFAULT '',
  地上階 LONG DEFAULT 0,
  地下階 LONG DEFAULT 0,
  階建 LONG DEFAULT 0,
  棟総戸数 LONG DEFAULT 0,
  方向 TEXT DEFAULT '',
  西暦築年月 TEXT DEFAULT '',
  和暦築年月 TEXT DEFAULT '',
  引渡年月 TEXT DEFAULT '',
  引渡時期 TEXT DEFAULT '',
  取引態様 TEXT DEFAULT '',
  現況 TEXT DEFAULT '',
  地目 TEXT DEFAULT '',
  土地権利 TEXT DEFAULT '',
  用途地域1 TEXT DEFAULT '',
  用途地域2 TEXT DEFAULT '',
  建ぺい率1 DOUBLE DEFAULT 0,
  建ぺい率2 DOUBLE DEFAULT 0,
  容積率1 DOUBLE DEFAULT 0,
  容積率2 DOUBLE DEFAULT 0,
  都市計画 TEXT DEFAULT '',
  建築条件 TEXT DEFAULT '',
  国土法届出 TEXT DEFAULT '',
  地勢 TEXT DEFAULT '',
  借地期間年 LONG DEFAULT 0,
  借地期間月 LONG DEFAULT 0,
  借地期限年 LONG DEFAULT 0,
  借地期限月 LONG DEFAULT 0,
  借地料 DOUBLE DEFAULT 0,
  セットバック区分 TEXT DEFAULT '',
  セットバック面積 DOUBLE DEFAULT 0,
  セットバック距離 DOUBLE DEFAULT 0,
  管理費 DOUBLE DEFAULT 0,
  修繕積立費 DOUBLE DEFAULT 0,
  管理形態 TEXT DEFAULT '',
  駐車場 TEXT DEFAULT '',
  駐車場月額 DOUBLE DEFAULT 0,
  評価点 DOUBLE DEFAULT 0,
  Webコメント MEMO DEFAULT '',
  携帯Webコメント MEMO DEFAULT '',
  備考 MEMO DEFAULT '',
  フリーテキスト MEMO DEFAULT '',
  フリー1 TEXT DEFAULT '',
  フリー2 TEXT DEFAULT '',
  フリー3 TEXT DEFAULT '',
  YoutubeID TEXT DEFAULT '',
  元付業者No LONG DEFAULT 0,
  客付業者No LONG DEFAULT 0,
  PRIMARY KEY (物件番号)
);

-- 諸費用 and 接道 rows (up to 4 per listing, 番号 1..4); the Q_ views give one row per listing and number.
CREATE TABLE B_取扱物件諸費用 (
  物件番号 LONG DEFAULT 0,
  番号 LONG DEFAULT 0,
  諸費用名 TEXT DEFAULT '',
  諸費用額 DOUBLE DEFAULT 0,
  PRIMARY KEY (物件番号,番号)
);

CREATE TABLE B_取扱物件接道 (
  物件番号 LONG DEFAULT 0,
  番号 LONG DEFAULT 0,
  接道方向 TEXT DEFAULT '',
  幅員 DOUBLE DEFAULT 0,
  接道種別 TEXT DEFAULT '',
  位置指定 TEXT DEFAULT '',
  接面 DOUBLE DEFAULT 0,
  PRIMARY KEY (物件番号,番号)
);

CREATE TABLE B_不要物件諸費用 (
  物件番号 LONG DEFAULT 0,
  番号 LONG DEFAULT 0,
  諸費用名 TEXT DEFAULT '',
  諸費用額 DOUBLE DEFAULT 0,
  PRIMARY KEY (物件番号,番号)
);

CREATE TABLE B_不要物件接道 (
  物件番号 LONG DEFAULT 0,
  番号 LONG DEFAULT 0,
  接道方向 TEXT DEFAULT '',
  幅員 DOUBLE DEFAULT 0,
  接道種別 TEXT DEFAULT '',
  位置指定 TEXT DEFAULT '',
  接面 DOUBLE DEFAULT 0,
  PRIMARY KEY (物件番号,番号)
);

CREATE VIEW Q_取扱物件諸費用1 AS SELECT 物件番号 AS 諸費用物件番号1, 諸費用名 AS 諸費用名1, 諸費用額 AS 諸費用額1 FROM B_取扱物件諸費用 WHERE 番号 = 1;
CREATE VIEW Q_取扱物件諸費用2 AS SELECT 物件番号 AS 諸費用物件番号2, 諸費用名 AS 諸費用名2, 諸費用額 AS 諸費用額2 FROM B_取扱物件諸費用 WHERE 番号 = 2;
CREATE VIEW Q_取扱物件諸費用3 AS SELECT 物件番号 AS 諸費用物件番号3, 諸費用名 AS 諸費用名3, 諸費用額 AS 諸費用額3 FROM B_取扱物件諸費用 WHERE 番号 = 3;
CREATE VIEW Q_取扱物件諸費用4 AS SELECT 物件番号 AS 諸費用物件番号4, 諸費用名 AS 諸費用名4, 諸費用額 AS 諸費用額4 FROM B_取扱物件諸費用 WHERE 番号 = 4;
CREATE VIEW Q_取扱物件接道1 AS SELECT 物件番号 AS 接道物件番号1, 接道方向 AS 接道方向1, 幅員 AS 幅員1, 接道種別 AS 接道種別1, 位置指定 AS 位置指定1, 接面 AS 接面1 FROM B_取扱物件接道 WHERE 番号 = 1;
CREATE VIEW Q_取扱物件接道2 AS SELECT 物件番号 AS 接道物件番号2, 接道方向 AS 接道方向2, 幅員 AS 幅員2, 接道種別 AS 接道種別2, 位置指定 AS 位置指定2, 接面 AS 接面2 FROM B_取扱物件接道 WHERE 番号 = 2;
CREATE VIEW Q_取扱物件接道3 AS SELECT 物件番号 AS 接道物件番号3, 接道方向 AS 接道方向3, 幅員 AS 幅員3, 接道種別 AS 接道種別3, 位置指定 AS 位置指定3, 接面 AS 接面3 FROM B_取扱物件接道 WHERE 番号 = 3;
CREATE VIEW Q_取扱物件接道4 AS SELECT 物件番号 AS 接道物件番号4, 接道方向 AS 接道方向4, 幅員 AS 幅員4, 接道種別 AS 接道種別4, 位置指定 AS 位置指定4, 接面 AS 接面4 FROM B_取扱物件接道 WHERE 番号 = 4;
CREATE VIEW Q_不要物件諸費用1 AS SELECT 物件番号 AS 諸費用物件番号1, 諸費用名 AS 諸費用名1, 諸費用額 AS 諸費用額1 FROM B_不要物件諸費用 WHERE 番号 = 1;
CREATE VIEW Q_不要物件諸費用2 AS SELECT 物件番号 AS 諸費用物件番号2, 諸費用名 AS 諸費用名2, 諸費用額 AS 諸費用額2 FROM B_不要物件諸費用 WHERE 番号 = 2;
CREATE VIEW Q_不要物件諸費用3 AS SELECT 物件番号 AS 諸費用物件番号3, 諸費用名 AS 諸費用名3, 諸費用額 AS 諸費用額3 FROM B_不要物件諸費用 WHERE 番号 = 3;
CREATE VIEW Q_不要物件諸費用4 AS SELECT 物件番号 AS 諸費用物件番号4, 諸費用名 AS 諸費用名4, 諸費用額 AS 諸費用額4 FROM B_不要物件諸費用 WHERE 番号 = 4;
CREATE VIEW Q_不要物件接道1 AS SELECT 物件番号 AS 接道物件番号1, 接道方向 AS 接道方向1, 幅員 AS 幅員1, 接道種別 AS 接道種別1, 位置指定 AS 位置指定1, 接面 AS 接面1 FROM B_不要物件接道 WHERE 番号 = 1;
CREATE VIEW Q_不要物件接道2 AS SELECT 物件番号 AS 接道物件番号2, 接道方向 AS 接道方向2, 幅員 AS 幅員2, 接道種別 AS 接道種別2, 位置指定 AS 位置指定2, 接面 AS 接面2 FROM B_不要物件接道 WHERE 番号 = 2;
CREATE VIEW Q_不要物件接道3 AS SELECT 物件番号 AS 接道物件番号3, 接道方向 AS 接道方向3, 幅員 AS 幅員3, 接道種別 AS 接道種別3, 位置指定 AS 位置指定3, 接面 AS 接面3 FROM B_不要物件接道 WHERE 番号 = 3;
CREATE VIEW Q_不要物件接道4 AS SELECT 物件番号 AS 接道物件番号4, 接道方向 AS 接道方向4, 幅員 AS 幅員4, 接道種別 AS 接道種別4, 位置指定 AS 位置指定4, 接面 AS 接面4 FROM B_不要物件接道 WHERE 番号 = 4;

-- 業者 (agents); B_取扱物件.元付業者No / 客付業者No refer to 業者番号 through Q_元付業者 / Q_客付業者.
CREATE TABLE 業者マスタ (
  業者番号 LONG DEFAULT 0,
  業者名 TEXT DEFAULT '',
  PRIMARY KEY (業者番号)
);

CREATE VIEW Q_元付業者 AS SELECT 業者番号 AS 元付業者番号, 業者名 AS 元付業者名 FROM 業者マスタ;
CREATE VIEW Q_客付業者 AS SELECT 業者番号 AS 客付業者番号, 業者名 AS 客付業者名 FROM 業者マスタ;

-- 座標: 物件ID = 物件番号 for a listing's map point; 物件ID = 0 for 地域情報 (local info), 分類ID = ランクマスタ.番号 (切替フラグ 21), 0 = 未分類.
CREATE TABLE 緯度経度マスタ (
  ID LONG DEFAULT 0,
  物件ID LONG DEFAULT 0,
  分類ID LONG DEFAULT 0,
  名称 TEXT DEFAULT '',
  緯度 DOUBLE DEFAULT 0,
  経度 DOUBLE DEFAULT 0,
  コメント MEMO DEFAULT '',
  GoogleMap公開 YESNO DEFAULT 0,
  会員公開 YESNO DEFAULT 0,
  PRIMARY KEY (ID)
);

-- ランク: 切替フラグ 21 are the local-info categories (map icons); other 切替フラグ values are not read.
CREATE TABLE ランクマスタ (
  番号 LONG DEFAULT 0,
  ランク名称 TEXT DEFAULT '',
  切替フラグ LONG DEFAULT 0,
  表示順位 LONG DEFAULT 0,
  PRIMARY KEY (切替フラグ,番号)
);

-- 画像: 種類 1 間取, 2 写真(外観), 5 動画/パノラマ; 画像公開 1 = member-only picture; 公開 1 = in use. Files: B_Html\[kaiin\]<dir>\<k|m|t|z|i><物件番号>p<dir>.jpg (dir: 間取 表示順 1-2 -> 1-2, 3.. -> +8; 写真 表示順 1-5 -> +3, 6.. -> +7), movies B_Html\[kaiin\]a\<sym><物件番号>pa.* or a\<物件番号>\gopano\gopano.html.
CREATE TABLE 画像マスタ (
  物件番号 LONG DEFAULT 0,
  種類 LONG DEFAULT 0,
  表示順 LONG DEFAULT 0,
  画像公開 LONG DEFAULT 0,
  公開 LONG DEFAULT 0,
  コメント TEXT DEFAULT '',
  簡易コメント TEXT DEFAULT '',
  PRIMARY KEY (物件番号,種類,表示順)
);

-- 価格履歴 (price changes): 日付 'yyyy/MM/dd'.
CREATE TABLE 価格履歴マスタ (
  ID LONG DEFAULT 0,
  物件No LONG DEFAULT 0,
  属性 TEXT DEFAULT '',
  金額 DOUBLE DEFAULT 0,
  金額変更前 DOUBLE DEFAULT 0,
  単位 TEXT DEFAULT '',
  日付 TEXT DEFAULT '',
  HP掲載 YESNO DEFAULT 0,
  コメント TEXT DEFAULT '',
  PRIMARY KEY (ID)
);

-- ============================== 沿線・駅・エリア ==============================
CREATE TABLE 沿線マスタ (
  沿線番号 LONG DEFAULT 0,
  沿線名 TEXT DEFAULT '',
  レインズ沿線番号 TEXT DEFAULT '',
  表示名 TEXT DEFAULT '',
  表示順位 LONG DEFAULT 0,
  PRIMARY KEY (沿線番号)
);

-- 駅: HP表示 = shown on the 居住用 site (種別 0-2), HP表示J = on the 事業用 site (種別 3-4). Listings match stations by 駅名/駅名2/駅名3 text.
CREATE TABLE 駅名マスタ (
  沿線番号 LONG DEFAULT 0,
  駅番号 LONG DEFAULT 0,
  駅名 TEXT DEFAULT '',
  レインズ駅番号 TEXT DEFAULT '',
  HP表示 YESNO DEFAULT 0,
  HP表示J YESNO DEFAULT 0,
  表示順位 LONG DEFAULT 0,
  表示名 TEXT DEFAULT '',
  PRIMARY KEY (沿線番号,駅番号)
);

CREATE TABLE エリアマスタ (
  エリア番号 LONG DEFAULT 0,
  エリア名 TEXT DEFAULT '',
  HP表示 YESNO DEFAULT 0,
  HP表示J YESNO DEFAULT 0,
  表示順 LONG DEFAULT 0,
  PRIMARY KEY (エリア番号)
);

CREATE TABLE エリア駅 (
  エリア番号 LONG DEFAULT 0,
  沿線番号 LONG DEFAULT 0,
  駅番号 LONG DEFAULT 0,
  PRIMARY KEY (エリア番号,沿線番号,駅番号)
);

-- ============================== 特選・検索条件・固定キー・表示設定 ==============================
-- 特選: 切替フラグ 0 居住用 / 1 事業用; 特選No counts from 0 in 表示順番 order (表示順番 = 特選No + 1), which is the position in 特選コード.
CREATE TABLE 特選マスタ (
  特選No LONG DEFAULT 0,
  特選名称 TEXT DEFAULT '',
  ファイル名 TEXT DEFAULT '',
  HP表示 YESNO DEFAULT 0,
  表示順番 LONG DEFAULT 0,
  切替フラグ LONG DEFAULT 0,
  PRIMARY KEY (切替フラグ,特選No)
);

CREATE TABLE 特色マスタ (
  種別番号 LONG DEFAULT 0,
  特色No LONG DEFAULT 0,
  特色名称 TEXT DEFAULT '',
  表示順番 LONG DEFAULT 0,
  PRIMARY KEY (種別番号,特色No)
);

-- 検索条件: 検索SQL in Jet syntax (the code takes the part after WHERE); 分類 bits 1 = 物件分類 0, 2 = 1, 4 = 2 (2 or 4 adds B_不要物件); グループ番号 0 = no group.
CREATE TABLE 検索条件マスタ (
  番号 LONG DEFAULT 0,
  タイトル TEXT DEFAULT '',
  検索SQL MEMO DEFAULT '',
  並び順 LONG DEFAULT 0,
  物件モード LONG DEFAULT 0,
  物件種別 LONG DEFAULT 0,
  表示名 TEXT DEFAULT '',
  ファイル名 TEXT DEFAULT '',
  ページ公開 YESNO DEFAULT 0,
  HP表示 YESNO DEFAULT 0,
  グループ番号 LONG DEFAULT 0,
  title TEXT DEFAULT '',
  description TEXT DEFAULT '',
  keywords TEXT DEFAULT '',
  分類 LONG DEFAULT 0,
  PRIMARY KEY (番号)
);

-- 検索条件グループ: 種別 0 居住用 / 1 事業用 page.
CREATE TABLE 検索条件グループマスタ (
  グループ番号 LONG DEFAULT 0,
  タイトル TEXT DEFAULT '',
  説明 TEXT DEFAULT '',
  表示順 LONG DEFAULT 0,
  表示名 TEXT DEFAULT '',
  グループ名 TEXT DEFAULT '',
  種別 LONG DEFAULT 0,
  HP表示 YESNO DEFAULT 0,
  PRIMARY KEY (グループ番号)
);

-- 固定キー: 固定キー is the whole tag '[[ %name% ]]'. モード 0: 定義 is a Jet SELECT, the tag becomes its row count; 1: tags joined by full-width space and ＋/－; 2: 定型文 text (may hold tags).
CREATE TABLE 固定キーマスタ (
  固定キー名称 TEXT DEFAULT '',
  固定キー TEXT DEFAULT '',
  固定キー定義 MEMO DEFAULT '',
  モード LONG DEFAULT 0,
  PRIMARY KEY (固定キー)
);

-- 追加タグ: 画面タイプ 0 物件一覧, 1 駅別一覧, 2 詳細, -1 携帯一覧(PC tag rows); 配置位置 0 top / 1 bottom; モード 0 PC (会員タイプ, 物件タイプ 0 居住用 / 1 事業用 match) / 1 携帯.
CREATE TABLE HP追加タグマスタ (
  画面タイプ LONG DEFAULT 0,
  配置位置 LONG DEFAULT 0,
  モード LONG DEFAULT 0,
  会員タイプ LONG DEFAULT 0,
  物件タイプ LONG DEFAULT 0,
  追加テキスト MEMO DEFAULT ''
);

-- 一覧表示項目: rows chosen by 切替フラグ (0 居住用 / 1 事業用) AND 種別No, or AND 特選No for 特選 lists (-1 = not that kind); 項目 = field list, 表示項目名 = captions, paired by position ('/' stacks two in one cell). Without a row the built-in defaults apply.
CREATE TABLE 駅別一覧表示マスタ (
  切替フラグ LONG DEFAULT 0,
  種別No LONG DEFAULT 0,
  特選No LONG DEFAULT 0,
  項目 MEMO DEFAULT '',
  表示項目名 MEMO DEFAULT ''
);

-- 詳細表示項目 per 種別 (0-4); without a row the built-in defaults apply.
CREATE TABLE 詳細画面表示マスタ (
  種別No LONG DEFAULT 0,
  項目 MEMO DEFAULT '',
  表示項目名 MEMO DEFAULT '',
  PRIMARY KEY (種別No)
);

CREATE TABLE B_種別マスタ (
  種別番号 LONG DEFAULT 0,
  種別 TEXT DEFAULT '',
  PRIMARY KEY (種別番号)
);

-- 間取: a listing's 間取番号 is (部屋数 - 1) * 100 + this 間取番号, e.g. 3LDK = 204.
CREATE TABLE B_間取マスタ (
  間取番号 LONG DEFAULT 0,
  間取 TEXT DEFAULT '',
  PRIMARY KEY (間取番号)
);

-- ============================== 棟 ==============================
-- 棟 (buildings / developments). 棟物件名フリガナ in katakana sets the kana-row grouping; 写真1-5 say which of B_Html\g\<n>\<棟番号>p<n>.jpg (n = 4..8) to show.
CREATE TABLE 棟マスタ (
  棟番号 LONG DEFAULT 0,
  棟コード TEXT DEFAULT '',
  棟物件名 TEXT DEFAULT '',
  棟物件名フリガナ TEXT DEFAULT '',
  種別 LONG DEFAULT 0,
  種目 TEXT DEFAULT '',
  HP公開 YESNO DEFAULT 0,
  住所1 TEXT DEFAULT '',
  沿線 TEXT DEFAULT '',
  駅名 TEXT DEFAULT '',
  バス LONG DEFAULT 0,
  徒歩 LONG DEFAULT 0,
  車 LONG DEFAULT 0,
  沿線2 TEXT DEFAULT '',
  駅名2 TEXT DEFAULT '',
  バス2 LONG DEFAULT 0,
  徒歩2 LONG DEFAULT 0,
  車2 LONG DEFAULT 0,
  沿線3 TEXT DEFAULT '',
  駅名3 TEXT DEFAULT '',
  バス3 LONG DEFAULT 0,
  徒歩3 LONG DEFAULT 0,
  車3 LONG DEFAULT 0,
  バス停種別 TEXT DEFAULT '',
  バス停名 TEXT DEFAULT '',
  バス停時間 LONG DEFAULT 0,
  バス停手段 TEXT DEFAULT '',
  最寄施設距離 LONG DEFAULT 0,
  棟総戸数 LONG DEFAULT 0,
  建物構造 TEXT DEFAULT '',
  地上階 LONG DEFAULT 0,
  地下階 LONG DEFAULT 0,
  階建 LONG DEFAULT 0,
  西暦築年月 TEXT DEFAULT '',
  和暦築年月 TEXT DEFAULT '',
  Webコメント MEMO DEFAULT '',
  Webコメント2 MEMO DEFAULT '',
  取引態様 TEXT DEFAULT '',
  地目 TEXT DEFAULT '',
  土地権利 TEXT DEFAULT '',
  用途地域1 TEXT DEFAULT '',
  都市計画 TEXT DEFAULT '',
  国土法届出 TEXT DEFAULT '',
  建築確認番号 TEXT DEFAULT '',
  管理組合 TEXT DEFAULT '',
  管理形態 TEXT DEFAULT '',
  管理人状況 TEXT DEFAULT '',
  管理会社 TEXT DEFAULT '',
  写真1 YESNO DEFAULT 0,
  写真2 YESNO DEFAULT 0,
  写真3 YESNO DEFAULT 0,
  写真4 YESNO DEFAULT 0,
  写真5 YESNO DEFAULT 0,
  PRIMARY KEY (棟番号)
);

-- 棟物件: which listings (B_取扱物件 or B_不要物件) belong to which 棟.
CREATE TABLE 棟物件 (
  棟番号 LONG DEFAULT 0,
  物件番号 LONG DEFAULT 0,
  PRIMARY KEY (棟番号,物件番号)
);

-- ============================== データ ==============================
-- 物件: 1001-1008 戸建, 1011-1015 マンション, 1021-1023 土地, 1031-1033 建物全部, 1041-1043 建物一部 (B_取扱物件);
-- 1009,1010,1016-1018,1024,1034,1035,1044,1045 (B_不要物件). HP公開 False: 1007, 1015, 1018, 1035 (deleted from the
-- work copy B8ProDBWorkHp.mdb, still in B8ProDBCopyHp.mdb). 物件分類 3: 1008, 1017, 1045.
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,画像公開方式,登録日,編集日,確認日,確認予定日,特選コード,特色,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,沿線番号2,駅番号2,沿線2,駅名2,バス2,徒歩2,車2,バス停種別,バス停名,バス停時間,バス停手段,最寄施設距離,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,私道面積,部屋数,間取,間取番号,間取予備,間取詳細,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場,評価点,Webコメント,携帯Webコメント,備考,フリーテキスト,フリー1,フリー2,フリー3,YoutubeID,元付業者No,客付業者No) VALUES (1001,'A1001',0,'新築戸建',0,0,1,0,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','+10 days'),substr('110' || hex(zeroblob(100)), 1, 200),'南道路・角地','青葉台二丁目 新築戸建','さくら市青葉区青葉台二丁目',4980.0,1,1,'さくら線','青葉台',0,8,0,2,1,'みなと線','中央',12,3,0,'最寄','青葉台駅前',3,'徒歩',200,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,120.55,98.72,0.0,4,'LDK',304,'S','LDK18帖 洋6帖 洋6帖 洋5.5帖 和6帖','木造',2,2,strftime('%Y/%m','now','localtime','start of month','-3 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-3 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-3 months') AS INTEGER) || '月','即時','売主','完成済','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）',4.5,'南道路に面した陽当たり良好の新築戸建です。当社の新築戸建は[[ %新築戸建件数% ]]件。','新築・南道路','オール電化','[[ %会社名% ]]の売主物件です。[[ %営業時間% ]]','なし','提携ローンあり','可','aBcDeF12345',1,2);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,私道面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,借地期間年,借地期間月,借地期限年,借地期限月,借地料,セットバック区分,セットバック面積,セットバック距離,駐車場,Webコメント,携帯Webコメント,元付業者No) VALUES (1002,'A1002',0,'中古戸建',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-3 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('011' || hex(zeroblob(100)), 1, 200),'桜町中古戸建','さくら市青葉区桜町一丁目',3280.0,1,2,'さくら線','桜町',10,3,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,110.0,92.5,12.3,3,'LDK',204,'木造',2,2,'2005/06','平成17年6月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域',30,6,2050,3,12000.0,'有',3.25,0.45,'有（2台）','駅まで平坦な道のりです。','駅まで平坦',2);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場,Webコメント,元付業者No) VALUES (1003,'A1003',0,'中古戸建',1,0,1,substr(strftime('%Y/%m/%d','now','localtime','-20 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'東町の家','さくら市中央区東町三丁目',2680.0,2,2,'みなと線','東町',0,12,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,99.17,85.3,3,'DK',203,'木造',2,2,'1998/03','平成10年3月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）','商談中です。',3);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場,Webコメント) VALUES (1004,'A1004',0,'新築戸建',0,2,1,substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('100' || hex(zeroblob(100)), 1, 200),'中央五丁目 会員限定戸建','さくら市中央区中央五丁目',5480.0,2,1,'みなと線','中央',0,6,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,130.0,105.0,4,'LDK',304,'木造',2,2,strftime('%Y/%m','now','localtime','start of month','-1 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-1 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-1 months') AS INTEGER) || '月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）','会員様限定の未公開物件です。');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場) VALUES (1005,'A1005',0,'中古戸建',0,1,1,substr(strftime('%Y/%m/%d','now','localtime','-8 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'青葉台五丁目 メール会員戸建','さくら市青葉区青葉台五丁目',2980.0,1,1,'さくら線','青葉台',0,15,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,100.0,88.0,3,'LDK',204,'木造',2,2,'2010/09','平成22年9月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場) VALUES (1006,'A1006',0,'中古戸建',0,3,1,substr(strftime('%Y/%m/%d','now','localtime','-1 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'桜町二丁目 公開予約戸建','さくら市青葉区桜町二丁目',3880.0,1,2,'さくら線','桜町',0,9,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,105.0,95.0,4,'DK',303,'木造',2,2,'2012/04','平成24年4月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場) VALUES (1007,'A1007',0,'中古戸建',0,0,0,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'青葉台 HP非公開戸建','さくら市青葉区青葉台一丁目',3100.0,1,1,'さくら線','青葉台',0,11,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,100.0,90.0,3,'LDK',204,'木造','2001/11','平成13年11月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場) VALUES (1008,'A1008',0,'中古戸建',3,0,1,substr(strftime('%Y/%m/%d','now','localtime','-30 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'青葉台 売止め戸建','さくら市青葉区青葉台三丁目',3600.0,1,1,'さくら線','青葉台',0,7,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,115.0,96.0,4,'LDK',304,'木造','2008/02','平成20年2月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,バルコニ面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額,Webコメント,携帯Webコメント,フリーテキスト,元付業者No,客付業者No) VALUES (1011,'A1011',1,'新築マンション',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('100' || hex(zeroblob(100)), 1, 200),'グランシティ青葉台 305号室','さくら市中央区中央二丁目',2980.0,2,1,'みなと線','中央',0,5,0,70.25,12.5,3,'LDK',204,'鉄筋コンクリート造',3,10,48,'南',strftime('%Y/%m','now','localtime','start of month','-6 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-6 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-6 months') AS INTEGER) || '月',strftime('%Y/%m/%d','now','localtime','start of month','+3 months','-1 day'),'期日指定','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',12000.0,8500.0,'全部委託・日勤','有（空き要確認）',15000.0,'[[ %会社名% ]]がおすすめする新築マンションです。[[ %居住用件数% ]]件の居住用物件を公開中。','駅5分の新築','[[ %会社案内% ]]　[[ %営業時間% ]]',1,3);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,画像公開方式,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,沿線番号2,駅番号2,沿線2,駅名2,バス2,徒歩2,車2,建物面積,バルコニ面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額,Webコメント,元付業者No) VALUES (1012,'A1012',1,'中古マンション',0,0,1,2,substr(strftime('%Y/%m/%d','now','localtime','-5 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('010' || hex(zeroblob(100)), 1, 200),'グランシティ青葉台 802号室','さくら市中央区中央二丁目',3580.0,2,1,'みなと線','中央',0,5,0,1,4,'さくら線','本町',0,9,0,75.8,14.0,3,'LDK',204,'鉄筋コンクリート造',8,10,48,'南',strftime('%Y/%m','now','localtime','start of month','-30 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-30 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-30 months') AS INTEGER) || '月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',13500.0,9200.0,'全部委託・日勤','有（空き要確認）',15000.0,'高層階・眺望良好。会員様は間取図をご覧いただけます。',1);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,バルコニ面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額,Webコメント) VALUES (1013,'A1013',1,'中古マンション',0,2,1,substr(strftime('%Y/%m/%d','now','localtime','-4 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'グランシティ青葉台 101号室','さくら市中央区中央二丁目',2480.0,2,2,'みなと線','東町',0,4,0,65.1,10.0,2,'LDK',104,'鉄筋コンクリート造',1,10,48,'南',strftime('%Y/%m','now','localtime','start of month','-30 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-30 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-30 months') AS INTEGER) || '月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',11000.0,7800.0,'全部委託・日勤','有（空き要確認）',15000.0,'会員様限定公開。');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,バルコニ面積,部屋数,間取,間取番号,建物構造,地上階,地下階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額,Webコメント,元付業者No) VALUES (1014,'A1014',1,'中古マンション',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-45 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'アーバンレジデンス桜町 201号室','さくら市青葉区桜町三丁目',1980.0,1,2,'さくら線','桜町',0,2,0,55.4,8.2,2,'DK',103,'鉄筋コンクリート造',2,1,7,32,'南','1998/10','平成10年10月','2024/03/31','','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',9800.0,0.0,'全部委託・日勤','有（空き要確認）',15000.0,'駅徒歩2分の好立地。',2);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額) VALUES (1015,'A1015',1,'中古マンション',0,0,0,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'アーバンレジデンス桜町 502号室','さくら市青葉区桜町三丁目',2280.0,1,2,'さくら線','桜町',0,2,0,60.0,3,'DK',203,'鉄筋コンクリート造',5,7,32,'南','1998/10','平成10年10月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',10500.0,6000.0,'全部委託・日勤','有（空き要確認）',15000.0);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,坪単価,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,沿線番号2,駅番号2,沿線2,駅名2,バス2,徒歩2,車2,沿線番号3,駅番号3,沿線3,駅名3,バス3,徒歩3,車3,土地面積,私道面積,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,建築条件,国土法届出,地勢,セットバック区分,Webコメント,携帯Webコメント,元付業者No,客付業者No) VALUES (1021,'A1021',2,'売地',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-1 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('010' || hex(zeroblob(100)), 1, 200),'みどり野分譲地 1号地','さくら市西区緑ヶ丘四丁目',2480.0,49.6,1,3,'さくら線','緑ヶ丘',0,15,0,2,3,'みなと線','西町',8,2,0,1,2,'さくら線','桜町',0,0,5,165.3,15.0,'即時','仲介','更地','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','なし','不要','平坦','済','整形地・建築条件なし。','整形地',3,1);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,坪単価,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,建築条件,国土法届出,地勢,セットバック区分,セットバック面積,セットバック距離,Webコメント) VALUES (1022,'A1022',2,'売地',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-12 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'みどり野分譲地 2号地','さくら市西区緑ヶ丘四丁目',1980.0,49.5,2,3,'みなと線','西町',15,4,0,132.0,'即時','仲介','更地','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','あり','不要','平坦','有',2.5,0.3,'セットバック要。');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,坪単価,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,建築条件,国土法届出,地勢) VALUES (1023,'A1023',2,'売地',0,1,1,substr(strftime('%Y/%m/%d','now','localtime','-6 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'西町三丁目 売地','さくら市西区西町三丁目',3200.0,52.9,2,3,'みなと線','西町',0,10,0,200.0,'即時','仲介','更地','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','なし','不要','平坦');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,現状・予想,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,建物面積,建物構造,地上階,地下階,階建,棟総戸数,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出,Webコメント,携帯Webコメント,元付業者No) VALUES (1031,'A1031',3,'売ビル',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-25 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('10' || hex(zeroblob(100)), 1, 200),'第2中央ビル','さくら市中央区本町一丁目',15800.0,1200.0,7.59,'現行',1,4,'さくら線','本町',0,4,0,210.5,520.8,'鉄骨造',5,1,5,10,'1990/04','平成2年4月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要','満室稼働中の一棟ビルです。','満室稼働中',2);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,現状・予想,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,建物面積,建物構造,地上階,階建,棟総戸数,西暦築年月,和暦築年月,引渡年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出,Webコメント) VALUES (1032,'A1032',3,'売アパート',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('11' || hex(zeroblob(100)), 1, 200),'東町新築アパート','さくら市中央区東町一丁目',8800.0,620.0,7.05,'予想',2,2,'みなと線','東町',0,7,0,150.0,180.0,'鉄骨造',2,2,6,strftime('%Y/%m','now','localtime','start of month','+8 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','+8 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','+8 months') AS INTEGER) || '月',strftime('%Y/%m/%d','now','localtime','start of month','+10 months','-1 day'),'期日指定','仲介','建築中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要','新築一棟アパート（建築中）。');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1033,'A1033',3,'売ビル',0,2,1,substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'中央三丁目 会員限定ビル','さくら市中央区中央三丁目',23000.0,1500.0,6.52,2,1,'みなと線','中央',0,3,0,180.0,610.0,'鉄骨造',7,7,'2000/07','平成12年7月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,現状・予想,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,建物構造,地上階,階建,棟総戸数,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出,管理費,修繕積立費,Webコメント,元付業者No) VALUES (1041,'A1041',4,'売店舗',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-15 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('10' || hex(zeroblob(100)), 1, 200),'KSビル 1階店舗','さくら市中央区中央一丁目',1880.0,150.0,7.98,'現行',2,1,'みなと線','中央',0,3,0,45.6,'鉄骨造',1,8,20,'2003/01','平成15年1月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要',15000.0,5000.0,'駅前の路面店舗です。',3);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出,管理費,修繕積立費) VALUES (1042,'A1042',4,'売事務所',0,0,1,substr(strftime('%Y/%m/%d','now','localtime','-9 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'西町オフィス 3階','さくら市西区西町一丁目',1250.0,96.0,7.68,2,3,'みなと線','西町',0,6,0,38.2,'鉄骨造',3,6,'1995/05','平成7年5月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要',8000.0,4000.0);
INSERT INTO B_取扱物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1043,'A1043',4,'売事務所',0,3,1,substr(strftime('%Y/%m/%d','now','localtime','-1 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'本町 公開予約オフィス','さくら市中央区本町二丁目',980.0,1,4,'さくら線','本町',0,5,0,30.0,'鉄骨造',2,5,'1989/08','平成元年8月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');

INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場,Webコメント) VALUES (1009,'A1009',0,'中古戸建',2,0,1,substr(strftime('%Y/%m/%d','now','localtime','-60 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'青葉台 成約済戸建','さくら市青葉区青葉台四丁目',3380.0,1,1,'さくら線','青葉台',0,10,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,108.0,93.0,4,'DK',303,'木造',2,2,'2006/03','平成18年3月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）','ご成約ありがとうございました。');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,小学校区,小学校距離,中学校区,中学校距離,土地面積,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,駐車場) VALUES (1010,'A1010',0,'中古戸建',1,0,1,substr(strftime('%Y/%m/%d','now','localtime','-14 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'東町 商談中戸建','さくら市中央区東町二丁目',2880.0,2,2,'みなと線','東町',0,9,0,'さくら市立青葉台小学校',450,'さくら市立青葉中学校',1200,98.0,80.0,3,'LDK',204,'木造',2,2,'2003/12','平成15年12月','相談','売主','空家','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','有（2台）');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額) VALUES (1016,'A1016',1,'中古マンション',2,0,1,substr(strftime('%Y/%m/%d','now','localtime','-40 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'グランシティ青葉台 503号室','さくら市中央区中央二丁目',3180.0,2,1,'みなと線','中央',0,5,0,70.25,3,'LDK',204,'鉄筋コンクリート造',5,10,48,'南',strftime('%Y/%m','now','localtime','start of month','-30 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-30 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-30 months') AS INTEGER) || '月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',12500.0,8800.0,'全部委託・日勤','有（空き要確認）',15000.0);
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,棟総戸数,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理費,修繕積立費,管理形態,駐車場,駐車場月額) VALUES (1017,'A1017',1,'中古マンション',3,0,1,substr(strftime('%Y/%m/%d','now','localtime','-90 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'グランシティ青葉台 701号室','さくら市中央区中央二丁目',3480.0,2,1,'みなと線','中央',0,5,0,72.0,3,'LDK',204,'鉄筋コンクリート造',7,10,48,'南',strftime('%Y/%m','now','localtime','start of month','-30 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-30 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-30 months') AS INTEGER) || '月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域',13000.0,9000.0,'全部委託・日勤','有（空き要確認）',15000.0);
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,部屋数,間取,間取番号,建物構造,地上階,階建,方向,西暦築年月,和暦築年月,引渡時期,取引態様,現況,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,管理形態,駐車場,駐車場月額) VALUES (1018,'A1018',1,'中古マンション',2,0,0,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'アーバンレジデンス桜町 HP非公開','さくら市青葉区桜町三丁目',1780.0,1,2,'さくら線','桜町',0,3,0,50.0,1,'LDK',4,'鉄筋コンクリート造',3,7,'南','1998/10','平成10年10月','相談','仲介','居住中','所有権','第一種住居地域',60.0,200.0,'市街化区域','全部委託・日勤','有（空き要確認）',15000.0);
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,坪単価,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,引渡時期,取引態様,現況,地目,土地権利,用途地域1,建ぺい率1,容積率1,都市計画,建築条件,国土法届出,地勢) VALUES (1024,'A1024',2,'売地',1,0,1,substr(strftime('%Y/%m/%d','now','localtime','-50 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'みどり野分譲地 3号地','さくら市西区緑ヶ丘四丁目',2080.0,49.1,2,3,'みなと線','西町',15,4,0,140.0,'即時','仲介','更地','宅地','所有権','第一種低層住居専用地域',50.0,100.0,'市街化区域','なし','不要','平坦');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,年間収入,利回り,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1034,'A1034',3,'売アパート',2,0,1,substr(strftime('%Y/%m/%d','now','localtime','-120 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'本町 成約済アパート','さくら市中央区本町三丁目',6500.0,480.0,7.38,1,4,'さくら線','本町',0,6,0,160.0,200.0,'鉄骨造',2,2,'1997/02','平成9年2月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,土地面積,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1035,'A1035',3,'売ビル',2,0,0,substr(strftime('%Y/%m/%d','now','localtime','-0 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'東町 HP非公開ビル','さくら市中央区東町四丁目',12000.0,2,2,'みなと線','東町',0,8,0,190.0,450.0,'鉄骨造',4,4,'1993/06','平成5年6月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,建物構造,地上階,階建,棟総戸数,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1044,'A1044',4,'売店舗',2,2,1,substr(strftime('%Y/%m/%d','now','localtime','-70 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'KSビル 2階店舗（成約）','さくら市中央区中央一丁目',1580.0,2,1,'みなと線','中央',0,3,0,40.0,'鉄骨造',2,8,20,'2003/01','平成15年1月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');
INSERT INTO B_不要物件 (物件番号,物件コード,種別,種目,物件分類,公開オプション,HP公開,登録日,編集日,確認日,確認予定日,特選コード,物件名,住所1,価格,沿線番号,駅番号,沿線,駅名,バス,徒歩,車,建物面積,建物構造,地上階,階建,西暦築年月,和暦築年月,引渡時期,取引態様,現況,地目,土地権利,用途地域1,用途地域2,建ぺい率1,建ぺい率2,容積率1,容積率2,都市計画,国土法届出) VALUES (1045,'A1045',4,'売事務所',3,0,1,substr(strftime('%Y/%m/%d','now','localtime','-200 days'), 3),datetime('now','localtime','-1 days'),substr(strftime('%Y/%m/%d','now','localtime','-2 days'), 3),datetime('now','localtime','-2 days'),substr('0' || hex(zeroblob(100)), 1, 200),'西町オフィス 5階（公開終了）','さくら市西区西町一丁目',1150.0,2,3,'みなと線','西町',0,6,0,36.0,'鉄骨造',5,6,'1995/05','平成7年5月','相談','仲介','賃貸中','宅地','所有権','近隣商業地域','第一種住居地域',80.0,60.0,300.0,200.0,'市街化区域','要');

INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1001,1,'水道加入金',330000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1001,2,'登記費用',250000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1001,3,'ローン事務手数料',55000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1001,4,'火災保険料',120000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1011,1,'修繕積立基金',420000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1011,2,'管理準備金',24000.0);
INSERT INTO B_取扱物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1021,1,'水道負担金',0.0);

INSERT INTO B_不要物件諸費用 (物件番号,番号,諸費用名,諸費用額) VALUES (1009,1,'登記費用',200000.0);

INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1001,1,'南',6.0,'公道','',10.5);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1001,2,'東',4.0,'私道','有',12.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1002,1,'北',4.0,'公道','',8.2);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1021,1,'南',5.5,'公道','',11.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1021,2,'西',4.0,'公道','',15.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1021,3,'北',4.0,'私道','有',11.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1021,4,'東',2.7,'私道','',15.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1022,1,'東',3.6,'公道','',9.0);
INSERT INTO B_取扱物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1031,1,'西',12.0,'公道','',18.0);

INSERT INTO B_不要物件接道 (物件番号,番号,接道方向,幅員,接道種別,位置指定,接面) VALUES (1024,1,'南',5.5,'公道','',10.0);

INSERT INTO 業者マスタ (業者番号,業者名) VALUES (1,'青葉不動産販売株式会社');
INSERT INTO 業者マスタ (業者番号,業者名) VALUES (2,'さくらハウジング株式会社');
INSERT INTO 業者マスタ (業者番号,業者名) VALUES (3,'みなと地所有限会社');

-- 緯度経度: listing points (物件ID = 物件番号) and 地域情報 (物件ID = 0) around さくら市 (35.59-35.61 N, 139.60-139.63 E).
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (1,1001,0,'',35.5921,139.6112,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (2,1002,0,'',35.5958,139.6163,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (3,1003,0,'',35.6031,139.6248,'',0,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (4,1004,0,'',35.6005,139.6201,'',1,1);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (5,1011,0,'',35.6012,139.6215,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (6,1012,0,'',35.6013,139.6216,'',1,1);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (7,1013,0,'',35.6011,139.6214,'',1,1);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (8,1014,0,'',35.5962,139.6171,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (9,1021,0,'',35.5889,139.6052,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (10,1022,0,'',35.5891,139.6049,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (11,1031,0,'',35.6048,139.6287,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (12,1032,0,'',35.6036,139.6259,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (13,1041,0,'',35.6009,139.6207,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (14,1009,0,'',35.5934,139.6098,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (15,1016,0,'',35.6012,139.6215,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (101,0,1,'さくら市立青葉台小学校',35.593,139.6125,'徒歩圏内の公立小学校です。
学童保育あり。',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (102,0,2,'さくら中央総合病院',35.6021,139.623,'救急指定病院',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (103,0,3,'スーパーさくら 青葉台店',35.5935,139.613,'9:00～22:00営業',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (104,0,4,'桜町公園',35.5975,139.6175,'',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (105,0,0,'さくら市役所 中央出張所',35.6003,139.6201,'各種証明書の発行',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (106,0,3,'スーパーさくら 港南店',35.65,139.7,'地図の範囲外の施設',1,0);
INSERT INTO 緯度経度マスタ (ID,物件ID,分類ID,名称,緯度,経度,コメント,GoogleMap公開,会員公開) VALUES (107,0,2,'非公開の施設',35.6,139.62,'GoogleMap公開 False',0,0);

INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (1,'学校',21,1);
INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (2,'病院',21,2);
INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (3,'スーパー',21,3);
INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (4,'公園',21,4);
INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (1,'Aランク',1,1);
INSERT INTO ランクマスタ (番号,ランク名称,切替フラグ,表示順位) VALUES (2,'Bランク',1,2);

-- 画像: 1001 間取+写真2枚+動画, 1011 間取+写真, 1012 写真+会員限定間取 (画像公開方式 2), 1021 写真, 1031 間取+写真, 1041 間取, 1009 写真;
-- 1002 has a picture with 公開 0 (not loaded).
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1001,1,1,0,1,'1階・2階間取図','間取図');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1001,2,1,0,1,'南側外観','外観');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1001,2,2,0,1,'リビング18帖','リビング');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1001,5,1,0,1,'室内動画','動画');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1002,2,1,0,0,'準備中の写真','外観');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1011,1,1,0,1,'3LDK 間取図','間取図');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1011,2,1,0,1,'エントランス','外観');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1012,1,1,1,1,'会員様限定の間取図','間取図');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1012,2,1,0,1,'眺望','眺望');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1021,2,1,0,1,'現地写真','現地');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1031,1,1,0,1,'基準階平面図','平面図');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1031,2,1,0,1,'建物外観','外観');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1041,1,1,0,1,'店舗平面図','平面図');
INSERT INTO 画像マスタ (物件番号,種類,表示順,画像公開,公開,コメント,簡易コメント) VALUES (1009,2,1,0,1,'外観','外観');

-- 価格履歴: HP掲載 rows at 0-60 days before the build date (default windows: list 7 days, icon 30 days).
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (1,1001,'価格',4980.0,5280.0,'万円',strftime('%Y/%m/%d','now','localtime','-2 days'),1,'価格改定しました');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (2,1012,'価格',3580.0,3780.0,'万円',strftime('%Y/%m/%d','now','localtime','-1 days'),1,'');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (3,1021,'価格',2480.0,2680.0,'万円',strftime('%Y/%m/%d','now','localtime','-5 days'),1,'値下げしました');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (4,1031,'価格',15800.0,16800.0,'万円',strftime('%Y/%m/%d','now','localtime','-20 days'),1,'収益改善につき価格見直し');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (5,1002,'価格',3280.0,3480.0,'万円',strftime('%Y/%m/%d','now','localtime','-60 days'),1,'');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (6,1041,'価格',1880.0,1980.0,'万円',strftime('%Y/%m/%d','now','localtime','-3 days'),0,'掲載しない履歴');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (7,1009,'価格',3380.0,3580.0,'万円',strftime('%Y/%m/%d','now','localtime','-1 days'),1,'');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (8,1042,'価格',1250.0,1350.0,'万円',strftime('%Y/%m/%d','now','localtime','-0 days'),1,'本日価格変更');
INSERT INTO 価格履歴マスタ (ID,物件No,属性,金額,金額変更前,単位,日付,HP掲載,コメント) VALUES (9,1001,'価格',5280.0,5480.0,'万円',strftime('%Y/%m/%d','now','localtime','-25 days'),1,'初回値下げ');

INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (1,'さくら線','0101','さくら線',1);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (2,'みなと線','0102','みなと線',2);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (3,'かえで線','0103','かえで線',3);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (4,'新線（仮称）','0104','新線（仮称）',4);
-- Lines 5-8 (one 居住用 station each, no listings) make six shown lines, so the phone list pages bukken.html and bukken_1.html (five lines a page).
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (5,'ひばり線','0105','ひばり線',5);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (6,'つばめ線','0106','つばめ線',6);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (7,'かもめ線','0107','かもめ線',7);
INSERT INTO 沿線マスタ (沿線番号,沿線名,レインズ沿線番号,表示名,表示順位) VALUES (8,'すずめ線','0108','すずめ線',8);

INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,1,'青葉台','01001',1,1,1,'青葉台駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,2,'桜町','01002',1,1,2,'桜町駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,3,'緑ヶ丘','01003',1,0,3,'緑ヶ丘駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,4,'本町','01004',0,1,4,'本町駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (2,1,'中央','02001',1,1,1,'中央駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (2,2,'東町','02002',1,1,2,'東町駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (2,3,'西町','02003',1,1,3,'西町駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (3,1,'港南','03001',0,0,1,'港南駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (3,2,'海浜公園','03002',0,0,2,'海浜公園駅');
-- さくら線 5-7 (居住用, no listings) make six shown stations on the line, so the phone line pages e1.html and e1_1.html (five stations a page).
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,5,'若葉町','01005',1,0,5,'若葉町駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,6,'松風台','01006',1,0,6,'松風台駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (1,7,'川端','01007',1,0,7,'川端駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (5,1,'ひばりが丘','05001',1,0,1,'ひばりが丘駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (6,1,'つばめ台','06001',1,0,1,'つばめ台駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (7,1,'かもめ浜','07001',1,0,1,'かもめ浜駅');
INSERT INTO 駅名マスタ (沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名) VALUES (8,1,'すずめ野','08001',1,0,1,'すずめ野駅');

INSERT INTO エリアマスタ (エリア番号,エリア名,HP表示,HP表示J,表示順) VALUES (1,'青葉区',1,1,1);
INSERT INTO エリアマスタ (エリア番号,エリア名,HP表示,HP表示J,表示順) VALUES (2,'中央区',1,1,2);
INSERT INTO エリアマスタ (エリア番号,エリア名,HP表示,HP表示J,表示順) VALUES (3,'西区',1,0,3);
INSERT INTO エリアマスタ (エリア番号,エリア名,HP表示,HP表示J,表示順) VALUES (4,'湾岸エリア',0,0,4);

INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (1,1,1);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (1,1,2);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (2,2,1);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (2,2,2);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (2,1,4);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (3,2,3);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (3,1,3);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (4,3,1);
INSERT INTO エリア駅 (エリア番号,沿線番号,駅番号) VALUES (4,3,2);

INSERT INTO 特選マスタ (特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ) VALUES (0,'新築物件','shinchiku',1,1,0);
INSERT INTO 特選マスタ (特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ) VALUES (1,'駅近物件','ekichika',1,2,0);
INSERT INTO 特選マスタ (特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ) VALUES (2,'リフォーム済物件','reform',0,3,0);
INSERT INTO 特選マスタ (特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ) VALUES (0,'高利回り物件','rimawari',1,1,1);
INSERT INTO 特選マスタ (特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ) VALUES (1,'新築収益物件','shinchiku_j',1,2,1);

INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (0,1,'南向き',1);
INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (0,2,'角地',2);
INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (1,1,'ペット可',1);
INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (1,2,'オートロック',2);
INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (2,1,'整形地',1);
INSERT INTO 特色マスタ (種別番号,特色No,特色名称,表示順番) VALUES (3,1,'満室稼働',1);

-- 検索条件: 1, 2, 4, 5, 6, 9 are filtered in memory (DtBukken.Select); 3 (特選コード) and 7 (EXISTS) go to the database;
-- 9 names 元付業者名 (joins Q_元付業者/Q_客付業者 on the database path); 8 has ページ公開 False (not loaded).
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (1,'3500万円以下の戸建','SELECT * FROM B_取扱物件 WHERE 種別=0 AND 価格<=3500',1,0,0,'3500万円以下の戸建','srch_kodate3500',1,1,0,'3500万円以下の戸建','3500万円以下の売戸建一覧','戸建,3500万円以下',3);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (2,'駅徒歩5分以内のマンション','SELECT * FROM B_取扱物件 WHERE 種別=1 AND 徒歩<=5 AND 徒歩>0',1,0,1,'駅徒歩5分以内','srch_ekichika',1,1,1,'駅徒歩5分以内のマンション','駅徒歩5分以内の売マンション一覧','マンション,駅近',1);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (3,'新築の戸建','SELECT * FROM B_取扱物件 WHERE 種別=0 AND 特選コード LIKE ''1*''',2,0,0,'新築戸建','srch_shinchiku',1,1,1,'新築の戸建','新築戸建の一覧','新築,戸建',1);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (4,'100㎡以上の土地','SELECT * FROM B_取扱物件 WHERE 種別=2 AND 土地面積>=100',1,0,2,'100㎡以上の土地','srch_tochi100',1,1,0,'100㎡以上の土地','100㎡以上の売土地一覧','土地,100㎡',7);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (5,'利回り7%以上','SELECT * FROM B_取扱物件 WHERE 種別=3 AND 利回り>=7',1,0,3,'利回り7%以上の一棟物件','srch_rimawari7',1,1,2,'利回り7%以上の一棟物件','利回り7%以上の売建物一覧','収益,利回り',1);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (6,'中央駅の区分物件','SELECT * FROM B_取扱物件 WHERE 種別=4 AND 駅名=''中央''',2,0,4,'中央駅の区分物件','srch_chuo',1,1,0,'中央駅の区分物件','中央駅の売建物一部一覧','中央駅,店舗,事務所',1);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (7,'価格変更のあった戸建','SELECT * FROM B_取扱物件 WHERE 種別=0 AND EXISTS (SELECT * FROM 価格履歴マスタ WHERE 価格履歴マスタ.物件No=B_取扱物件.物件番号 AND 価格履歴マスタ.HP掲載=True)',3,0,0,'価格変更のあった戸建','srch_kakaku',1,1,0,'価格変更のあった戸建','価格変更のあった売戸建一覧','戸建,価格変更',3);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (8,'非公開の条件','SELECT * FROM B_取扱物件 WHERE 種別=0',4,0,0,'非公開の条件','srch_hidden',0,1,0,'','','',1);
INSERT INTO 検索条件マスタ (番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,HP表示,グループ番号,title,description,keywords,分類) VALUES (9,'青葉不動産販売の物件','SELECT * FROM B_取扱物件 WHERE 種別=1 AND 元付業者名 LIKE ''*青葉*''',2,0,1,'青葉不動産販売の物件','srch_aoba',1,1,1,'青葉不動産販売の物件','青葉不動産販売が元付の物件','青葉不動産販売',1);

INSERT INTO 検索条件グループマスタ (グループ番号,タイトル,説明,表示順,表示名,グループ名,種別,HP表示) VALUES (1,'駅近・新築特集','駅から近い物件や新築物件を集めました。',1,'駅近・新築特集','居住用おすすめ',0,1);
INSERT INTO 検索条件グループマスタ (グループ番号,タイトル,説明,表示順,表示名,グループ名,種別,HP表示) VALUES (2,'収益物件特集','利回りの高い一棟物件です。',1,'収益物件特集','事業用おすすめ',1,1);
INSERT INTO 検索条件グループマスタ (グループ番号,タイトル,説明,表示順,表示名,グループ名,種別,HP表示) VALUES (3,'非表示グループ','',2,'非表示グループ','非表示',0,0);

-- 固定キー: each モード. 固定キー定義 of モード 0 goes to the database as written (OLE DB LIKE: % and _). 1001's Webコメント uses [[ %新築戸建件数% ]] (0),
-- its フリーテキスト [[ %営業時間% ]] (2; list pages leave モード 2 keys of a comment in place, as ReplaceKey(..., True) does), 1011's Webコメント [[ %居住用件数% ]] (1 = 0 + 0).
INSERT INTO 固定キーマスタ (固定キー名称,固定キー,固定キー定義,モード) VALUES ('新築戸建件数','[[ %新築戸建件数% ]]','SELECT 物件番号 FROM B_取扱物件 WHERE 種別=0 AND HP公開=True AND 物件分類<>3 AND 種目 LIKE ''%新築%''',0);
INSERT INTO 固定キーマスタ (固定キー名称,固定キー,固定キー定義,モード) VALUES ('マンション件数','[[ %マンション件数% ]]','SELECT 物件番号 FROM B_取扱物件 WHERE 種別=1 AND HP公開=True AND 物件分類=0 AND 公開オプション=0',0);
INSERT INTO 固定キーマスタ (固定キー名称,固定キー,固定キー定義,モード) VALUES ('居住用件数','[[ %居住用件数% ]]','[[ %新築戸建件数% ]]　＋　[[ %マンション件数% ]]',1);
INSERT INTO 固定キーマスタ (固定キー名称,固定キー,固定キー定義,モード) VALUES ('営業時間','[[ %営業時間% ]]','営業時間 10:00～19:00（水曜定休）',2);
INSERT INTO 固定キーマスタ (固定キー名称,固定キー,固定キー定義,モード) VALUES ('会社案内','[[ %会社案内% ]]','[[ %会社名% ]] TEL：[[ %TEL% ]]',2);

INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,0,0,0,0,'<div class="addtag">[[ %会社案内% ]] 掲載物件 [[ %HP公開数% ]]件（新着 [[ %新着全物件数% ]]件）</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,1,0,0,0,'<div class="addtag">[[ %営業時間% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,0,0,0,1,'<div class="addtag">事業用物件 [[ %会社案内% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,0,0,1,0,'<div class="addtag">会員様専用ページです。[[ %会員物件数% ]]件の会員限定物件があります。</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (1,0,0,0,0,'<div class="addtag">駅別の物件一覧です。[[ %居住用件数% ]]件</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (1,1,0,0,0,'<div class="addtag">空き [[ %空き物件数% ]]件・商談中 [[ %商談中件数% ]]件・成約 [[ %成約物件数% ]]件</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,0,0,0,0,'<div class="addtag">[[ %Symbol% ]][[ %Number% ]] [[ %物件名% ]] [[ %Price% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,1,0,0,0,'<div class="addtag">お問い合わせは [[ %TEL% ]] まで</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,0,0,0,1,'<div class="addtag">[[ %物件名% ]]（事業用）</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (-1,0,0,0,1,'<div>[[ %会社名% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,0,1,0,0,'<div>[[ %会社名% ]] 携帯サイト</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (0,1,1,0,0,'<div>[[ %営業時間% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (1,0,1,0,0,'<div>駅から探す</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,0,1,0,0,'<div>[[ %物件名% ]]</div>');
INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,1,1,0,0,'<div>TEL [[ %TEL% ]]</div>');

-- 一覧表示項目: マンション (種別No 1) of the 居住用 site gets its own station-list columns; the rest use the built-in defaults.
INSERT INTO 駅別一覧表示マスタ (切替フラグ,種別No,特選No,項目,表示項目名) VALUES (0,1,-1,'物件番号,住所1,価格,交通,建物面積/バルコニ面積,間取/階／階建,管理費/修繕積立費,和暦築年月/引渡時期','物件番号,所在地,価格,交通,専有面積/バルコニー,間取/所在階,管理費/修繕積立金,築年月/引渡時期');

-- 詳細表示項目: 種別 4 (建物一部) gets its own detail fields; 種別 1 the default マンション fields plus Webコメント and フリーテキスト
-- (1011 shows 固定キー of each モード there); 0, 2, 3 use the built-in defaults.
INSERT INTO 詳細画面表示マスタ (種別No,項目,表示項目名) VALUES (1,'物件番号,種目,価格,交通,住所1,建物面積㎡(坪),間取,棟総戸数,階／階建,管理費,修繕積立費,駐車場,駐車場月額,建物構造,用途地域1,方向,バルコニ面積,和暦築年月,取引態様,引渡時期,管理形態,特色,,Webコメント,,フリーテキスト','物件番号,種目,価格,交通,所在地,専有面積,間取,総戸数,階／階建,管理費,修繕費,駐車場,駐車場月額,構造,用途地域,バルコニ方向,バルコニ面積,築年月,取引態様,引渡時期,管理形態,特色,,コメント,,フリーテキスト');
INSERT INTO 詳細画面表示マスタ (種別No,項目,表示項目名) VALUES (4,'物件番号,種目,価格,利回り,年間収入,交通(距離),住所1,建物面積㎡(坪),間取,階／階建,和暦築年月(築年数),建物構造,管理費,修繕積立費,取引態様,引渡時期,価格履歴,学区,他法条例,YoutubeURL,確認日,確認予定日,備考,特色','物件番号,種目,価格,利回り,年間収入,交通,所在地,専有面積,間取,所在階,築年月,構造,管理費,修繕積立金,取引態様,引渡時期,価格履歴,学区,他法条例,動画,情報確認日,次回更新予定日,備考,特色');

INSERT INTO B_種別マスタ (種別番号,種別) VALUES (0,'売戸建');
INSERT INTO B_種別マスタ (種別番号,種別) VALUES (1,'売マンション');
INSERT INTO B_種別マスタ (種別番号,種別) VALUES (2,'売土地');
INSERT INTO B_種別マスタ (種別番号,種別) VALUES (3,'売建物全部');
INSERT INTO B_種別マスタ (種別番号,種別) VALUES (4,'売建物一部');

INSERT INTO B_間取マスタ (間取番号,間取) VALUES (1,'R');
INSERT INTO B_間取マスタ (間取番号,間取) VALUES (2,'K');
INSERT INTO B_間取マスタ (間取番号,間取) VALUES (3,'DK');
INSERT INTO B_間取マスタ (間取番号,間取) VALUES (4,'LDK');
INSERT INTO B_間取マスタ (間取番号,間取) VALUES (5,'SDK');
INSERT INTO B_間取マスタ (間取番号,間取) VALUES (6,'SLDK');

-- 棟: 1-6, 8, 9 shown (HP公開), 7 not. Kana rows: 2 ｱ, 1 and 8 ｶ, 3 ｻ, 4 ﾏ; 6 starts with a Latin letter, 5 has no furigana (both その他);
-- 9's furigana starts with a symbol (listed last, under その他). 8 and 9 have no listings.
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,沿線2,駅名2,徒歩2,棟総戸数,建物構造,地上階,階建,西暦築年月,和暦築年月,Webコメント,Webコメント2,写真1,写真2,写真3,写真4,写真5) VALUES (1,'T001','グランシティ青葉台','グランシティアオバダイ',1,'マンション',1,'さくら市中央区中央二丁目','みなと線','中央',5,'さくら線','本町',9,48,'鉄筋コンクリート造',10,10,strftime('%Y/%m','now','localtime','start of month','-30 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-30 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-30 months') AS INTEGER) || '月','駅徒歩5分の大規模マンション。[[ %会社名% ]]','管理体制良好',1,1,0,0,0);
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,棟総戸数,建物構造,地下階,階建,西暦築年月,和暦築年月,Webコメント,写真1) VALUES (2,'T002','アーバンレジデンス桜町','アーバンレジデンスサクラマチ',1,'マンション',1,'さくら市青葉区桜町三丁目','さくら線','桜町',2,32,'鉄骨鉄筋コンクリート造',1,7,'1998/10','平成10年10月','駅徒歩2分。',1);
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,バス停種別,バス停名,バス停時間,バス停手段,最寄施設距離,棟総戸数,建物構造,階建,西暦築年月,和暦築年月,Webコメント) VALUES (3,'T003','さくら台ガーデンタウン','サクラダイガーデンタウン',0,'新築戸建',1,'さくら市青葉区青葉台二丁目','さくら線','青葉台',8,'最寄','青葉台駅前',3,'徒歩',200,12,'木造',2,strftime('%Y/%m','now','localtime','start of month','-3 months'),'令和' || (CAST(strftime('%Y','now','localtime','start of month','-3 months') AS INTEGER) - 2018) || '年' || CAST(strftime('%m','now','localtime','start of month','-3 months') AS INTEGER) || '月','全12棟の分譲住宅。');
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,沿線2,駅名2,バス2,徒歩2,棟総戸数,Webコメント) VALUES (4,'T004','みどり野分譲地','ミドリノブンジョウチ',2,'売地',1,'さくら市西区緑ヶ丘四丁目','さくら線','緑ヶ丘',15,'みなと線','西町',8,2,8,'全8区画の分譲地。');
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,棟総戸数,建物構造,地上階,地下階,階建,西暦築年月,和暦築年月,Webコメント) VALUES (5,'T005','第2中央ビル','',3,'売ビル',1,'さくら市中央区本町一丁目','さくら線','本町',4,10,'鉄骨造',5,1,5,'1990/04','平成2年4月','一棟売りビル。');
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,棟総戸数,建物構造,階建,西暦築年月,和暦築年月,Webコメント) VALUES (6,'T006','KSビル','KSビル',4,'店舗・事務所',1,'さくら市中央区中央一丁目','みなと線','中央',3,20,'鉄骨鉄筋コンクリート造',8,'2003/01','平成15年1月','駅前の複合ビル。');
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩) VALUES (7,'T007','非公開の棟','ヒコウカイ',0,'新築戸建',0,'さくら市青葉区桜町一丁目','さくら線','桜町',6);
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,棟総戸数,建物構造,階建,Webコメント) VALUES (8,'T008','コーポさくら','コーポサクラ',1,'マンション',1,'さくら市青葉区桜町二丁目','さくら線','桜町',6,24,'鉄筋コンクリート造',5,'現在販売中の住戸はありません。');
INSERT INTO 棟マスタ (棟番号,棟コード,棟物件名,棟物件名フリガナ,種別,種目,HP公開,住所1,沿線,駅名,徒歩,棟総戸数,Webコメント) VALUES (9,'T009','（仮称）さくら台二期','（カショウ）サクラダイニキ',0,'新築戸建',1,'さくら市青葉区青葉台三丁目','さくら線','青葉台',10,6,'近日販売開始。');
-- 棟 outline fields read by the smartphone 棟 page (cTouDetail.GetTouItemPh); 4 has no 建築確認番号.
UPDATE 棟マスタ SET 取引態様='仲介',地目='宅地',土地権利='所有権',用途地域1='第一種住居地域',都市計画='市街化区域',国土法届出='不要',建築確認番号='第R03確認00123号',管理組合='有',管理形態='全部委託',管理人状況='日勤',管理会社='さくら管理株式会社' WHERE 棟番号=1;
UPDATE 棟マスタ SET 取引態様='仲介',地目='宅地',土地権利='所有権',用途地域1='第一種住居地域',都市計画='市街化区域',国土法届出='不要',建築確認番号='第H09確認00456号',管理組合='有',管理形態='全部委託',管理人状況='巡回',管理会社='桜町管理サービス' WHERE 棟番号=2;
UPDATE 棟マスタ SET 取引態様='売主',地目='宅地',土地権利='所有権',用途地域1='第一種低層住居専用地域',都市計画='市街化区域',国土法届出='不要',建築確認番号='第R06確認00789号' WHERE 棟番号=3;
UPDATE 棟マスタ SET 取引態様='売主',地目='宅地',土地権利='所有権',用途地域1='第一種低層住居専用地域',都市計画='市街化区域',国土法届出='不要' WHERE 棟番号=4;
UPDATE 棟マスタ SET 取引態様='仲介',地目='宅地',土地権利='所有権',用途地域1='近隣商業地域',都市計画='市街化区域',国土法届出='要',建築確認番号='第H01確認00321号' WHERE 棟番号=5;
UPDATE 棟マスタ SET 取引態様='仲介',地目='宅地',土地権利='所有権',用途地域1='近隣商業地域',都市計画='市街化区域',国土法届出='要',建築確認番号='第H14確認00654号',管理組合='有',管理形態='一部委託',管理人状況='常駐',管理会社='KSビルマネジメント' WHERE 棟番号=6;

INSERT INTO 棟物件 (棟番号,物件番号) VALUES (1,1011);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (1,1012);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (1,1013);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (1,1016);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (1,1017);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (2,1014);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (2,1015);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (2,1018);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (3,1001);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (3,1004);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (3,1006);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (4,1021);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (4,1022);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (4,1024);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (5,1031);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (6,1041);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (6,1044);
INSERT INTO 棟物件 (棟番号,物件番号) VALUES (7,1007);

COMMIT;
