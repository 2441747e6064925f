-- The template Data.mdb: the program's tables, saved queries (views) and fixed rows.
-- The build makes Data.mdb (an SQLite file, opened through the Jet stand-in) from this file with the sqlite3 CLI;
-- frmMain_Load copies it into the user's folder on first start.
-- Jet types: AutoNumber = INTEGER PRIMARY KEY AUTOINCREMENT, Long = INT, Single = REAL,
-- Date/Time = DATETIME (text yyyy-MM-dd HH:mm:ss), Text(255) = TEXT COLLATE NOCASE (Jet ignores case).
BEGIN;

CREATE TABLE グループマスタ (グループID INTEGER PRIMARY KEY AUTOINCREMENT, グループ TEXT COLLATE NOCASE, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 選手マスタ (選手ID INTEGER PRIMARY KEY AUTOINCREMENT, 氏名 TEXT COLLATE NOCASE, ﾌﾘｶﾞﾅ TEXT COLLATE NOCASE, 生年月日 DATETIME, 性別ID INT, グループID INT, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 会場マスタ (会場ID INTEGER PRIMARY KEY AUTOINCREMENT, 会場 TEXT COLLATE NOCASE, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 大会マスタ (大会ID INTEGER PRIMARY KEY AUTOINCREMENT, 大会 TEXT COLLATE NOCASE, 日付 DATETIME, 会場ID INT, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 種目マスタ (種目ID INTEGER PRIMARY KEY AUTOINCREMENT, 種目 TEXT COLLATE NOCASE, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 距離マスタ (距離ID INTEGER PRIMARY KEY AUTOINCREMENT, 距離 REAL, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE レースマスタ (レースID INTEGER PRIMARY KEY AUTOINCREMENT, レース TEXT COLLATE NOCASE, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 競技DB (競技ID INTEGER PRIMARY KEY AUTOINCREMENT, 競技 TEXT COLLATE NOCASE, 種目ID INT, 距離ID INT, ラップ表示ID INT DEFAULT 1, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 記録DB (記録ID INTEGER PRIMARY KEY AUTOINCREMENT, 選手ID INT, 大会ID INT, 競技ID INT, 記録 REAL, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE ラップタイムDB (ラップタイムID INTEGER PRIMARY KEY AUTOINCREMENT, 記録ID INT, レースID INT, 距離 INT, ラップタイム REAL, 風速 REAL, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 表示競技DB (表示競技ID INTEGER PRIMARY KEY AUTOINCREMENT, 選手ID INT, 競技ID INT, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 開催競技DB (開催競技ID INTEGER PRIMARY KEY AUTOINCREMENT, 大会ID INT, 競技ID INT, 登録日時 DATETIME, 登録者ID INT);
CREATE TABLE 性別マスタ (性別ID INTEGER PRIMARY KEY AUTOINCREMENT, 性別 TEXT COLLATE NOCASE);
CREATE TABLE ラップ表示マスタ (ラップ表示ID INTEGER PRIMARY KEY AUTOINCREMENT, ラップ表示 TEXT COLLATE NOCASE);
CREATE TABLE 登録者マスタ (登録者ID INTEGER PRIMARY KEY AUTOINCREMENT, 登録者 TEXT COLLATE NOCASE);

-- Saved queries. In each X情報 the ID comes first and every column of the base table appears under its own name,
-- since データベース管理 writes the rows back by those names.
CREATE VIEW グループ情報 AS
    SELECT グループマスタ.グループID, グループマスタ.グループ, グループマスタ.登録日時, グループマスタ.登録者ID, 登録者マスタ.登録者
    FROM グループマスタ LEFT JOIN 登録者マスタ ON グループマスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY グループマスタ.グループID;
CREATE VIEW 会場情報 AS
    SELECT 会場マスタ.会場ID, 会場マスタ.会場, 会場マスタ.登録日時, 会場マスタ.登録者ID, 登録者マスタ.登録者
    FROM 会場マスタ LEFT JOIN 登録者マスタ ON 会場マスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 会場マスタ.会場ID;
CREATE VIEW 種目情報 AS
    SELECT 種目マスタ.種目ID, 種目マスタ.種目, 種目マスタ.登録日時, 種目マスタ.登録者ID, 登録者マスタ.登録者
    FROM 種目マスタ LEFT JOIN 登録者マスタ ON 種目マスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 種目マスタ.種目ID;
CREATE VIEW 距離情報 AS
    SELECT 距離マスタ.距離ID, 距離マスタ.距離, 距離マスタ.登録日時, 距離マスタ.登録者ID, 登録者マスタ.登録者
    FROM 距離マスタ LEFT JOIN 登録者マスタ ON 距離マスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 距離マスタ.距離ID;
CREATE VIEW レース情報 AS
    SELECT レースマスタ.レースID, レースマスタ.レース, レースマスタ.登録日時, レースマスタ.登録者ID, 登録者マスタ.登録者
    FROM レースマスタ LEFT JOIN 登録者マスタ ON レースマスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY レースマスタ.レースID;
CREATE VIEW 選手情報 AS
    SELECT 選手マスタ.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別,
           選手マスタ.グループID, グループマスタ.グループ, 選手マスタ.登録日時, 選手マスタ.登録者ID, 登録者マスタ.登録者
    FROM ((選手マスタ LEFT JOIN 性別マスタ ON 選手マスタ.性別ID = 性別マスタ.性別ID)
          LEFT JOIN グループマスタ ON 選手マスタ.グループID = グループマスタ.グループID)
          LEFT JOIN 登録者マスタ ON 選手マスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 選手マスタ.選手ID;
CREATE VIEW 大会情報 AS
    SELECT 大会マスタ.大会ID, 大会マスタ.大会, 大会マスタ.日付, 大会マスタ.会場ID, 会場マスタ.会場,
           大会マスタ.登録日時, 大会マスタ.登録者ID, 登録者マスタ.登録者
    FROM (大会マスタ LEFT JOIN 会場マスタ ON 大会マスタ.会場ID = 会場マスタ.会場ID)
          LEFT JOIN 登録者マスタ ON 大会マスタ.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 大会マスタ.大会ID;
CREATE VIEW 競技情報 AS
    SELECT 競技DB.競技ID, 競技DB.競技, 競技DB.種目ID, 種目マスタ.種目, 競技DB.距離ID, 距離マスタ.距離,
           競技DB.ラップ表示ID, ラップ表示マスタ.ラップ表示, 競技DB.登録日時, 競技DB.登録者ID, 登録者マスタ.登録者
    FROM (((競技DB LEFT JOIN 種目マスタ ON 競技DB.種目ID = 種目マスタ.種目ID)
          LEFT JOIN 距離マスタ ON 競技DB.距離ID = 距離マスタ.距離ID)
          LEFT JOIN ラップ表示マスタ ON 競技DB.ラップ表示ID = ラップ表示マスタ.ラップ表示ID)
          LEFT JOIN 登録者マスタ ON 競技DB.登録者ID = 登録者マスタ.登録者ID
    ORDER BY 競技DB.競技ID;
-- One row per record; 競技別ランキング filters it by event, group, sex, birth date and meet date, fastest first.
CREATE VIEW 競技ランキング AS
    SELECT 記録DB.記録ID, 記録DB.競技ID, 競技DB.競技, 記録DB.記録, 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ,
           選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別, 選手マスタ.グループID, グループマスタ.グループ,
           記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付, 会場マスタ.会場
    FROM (((((記録DB LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)
          LEFT JOIN 選手マスタ ON 記録DB.選手ID = 選手マスタ.選手ID)
          LEFT JOIN 性別マスタ ON 選手マスタ.性別ID = 性別マスタ.性別ID)
          LEFT JOIN グループマスタ ON 選手マスタ.グループID = グループマスタ.グループID)
          LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID)
          LEFT JOIN 会場マスタ ON 大会マスタ.会場ID = 会場マスタ.会場ID
    ORDER BY 記録DB.競技ID, 記録DB.記録;
CREATE VIEW 記録情報 AS
    SELECT 記録DB.記録ID, 記録DB.選手ID, 選手マスタ.氏名, 記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付,
           記録DB.競技ID, 競技DB.競技, 記録DB.記録
    FROM ((記録DB LEFT JOIN 選手マスタ ON 記録DB.選手ID = 選手マスタ.選手ID)
          LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID)
          LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID
    ORDER BY 記録DB.記録ID;

-- Fixed rows. Sex IDs run 1..n in list order (the lists use the item index as 性別ID);
-- lap display 1 = every 400 m, 2 = every 1000 m, 3 = every 10000 m; user 0 is the program's own user.
INSERT INTO 性別マスタ (性別ID, 性別) VALUES (1, '男子'), (2, '女子');
INSERT INTO ラップ表示マスタ (ラップ表示ID, ラップ表示) VALUES (1, '400mごと'), (2, '1000mごと'), (3, '10000mごと');
INSERT INTO 登録者マスタ (登録者ID, 登録者) VALUES (0, '');
-- Group 1 and venue 1 are the defaults of new athletes and meets and cannot be deleted.
INSERT INTO グループマスタ (グループID, グループ, 登録日時, 登録者ID) VALUES (1, '一般', '2000-01-01 00:00:00', 0);
INSERT INTO 会場マスタ (会場ID, 会場, 登録日時, 登録者ID) VALUES (1, '陸上競技場', '2000-01-01 00:00:00', 0);
-- 種目 1-5, 距離 1-7 and レース 1-5 are read-only; distances are whole metres (lap columns are named by them).
INSERT INTO 種目マスタ (種目ID, 種目, 登録日時, 登録者ID) VALUES
    (1, '競走', '2000-01-01 00:00:00', 0),
    (2, 'ハードル', '2000-01-01 00:00:00', 0),
    (3, '競歩', '2000-01-01 00:00:00', 0),
    (4, 'リレー', '2000-01-01 00:00:00', 0),
    (5, '室内', '2000-01-01 00:00:00', 0);
INSERT INTO 距離マスタ (距離ID, 距離, 登録日時, 登録者ID) VALUES
    (1, 100, '2000-01-01 00:00:00', 0),
    (2, 200, '2000-01-01 00:00:00', 0),
    (3, 400, '2000-01-01 00:00:00', 0),
    (4, 800, '2000-01-01 00:00:00', 0),
    (5, 1500, '2000-01-01 00:00:00', 0),
    (6, 3000, '2000-01-01 00:00:00', 0),
    (7, 5000, '2000-01-01 00:00:00', 0);
INSERT INTO レースマスタ (レースID, レース, 登録日時, 登録者ID) VALUES
    (1, '予選', '2000-01-01 00:00:00', 0),
    (2, '準々決勝', '2000-01-01 00:00:00', 0),
    (3, '準決勝', '2000-01-01 00:00:00', 0),
    (4, '決勝', '2000-01-01 00:00:00', 0),
    (5, 'タイムレース', '2000-01-01 00:00:00', 0);
-- 競技 1-22 cannot be deleted; 1-18 are the default events of new athletes and meets (Settings).
-- One event per (種目, 距離) pair; a relay's distance is one leg.
INSERT INTO 競技DB (競技ID, 競技, 種目ID, 距離ID, ラップ表示ID, 登録日時, 登録者ID) VALUES
    (1, '100m', 1, 1, 1, '2000-01-01 00:00:00', 0),
    (2, '200m', 1, 2, 1, '2000-01-01 00:00:00', 0),
    (3, '400m', 1, 3, 1, '2000-01-01 00:00:00', 0),
    (4, '800m', 1, 4, 1, '2000-01-01 00:00:00', 0),
    (5, '1500m', 1, 5, 1, '2000-01-01 00:00:00', 0),
    (6, '3000m', 1, 6, 2, '2000-01-01 00:00:00', 0),
    (7, '5000m', 1, 7, 2, '2000-01-01 00:00:00', 0),
    (8, '100mH', 2, 1, 1, '2000-01-01 00:00:00', 0),
    (9, '200mH', 2, 2, 1, '2000-01-01 00:00:00', 0),
    (10, '400mH', 2, 3, 1, '2000-01-01 00:00:00', 0),
    (11, '3000mSC', 2, 6, 1, '2000-01-01 00:00:00', 0),
    (12, '3000mW', 3, 6, 2, '2000-01-01 00:00:00', 0),
    (13, '5000mW', 3, 7, 2, '2000-01-01 00:00:00', 0),
    (14, '4×100mR', 4, 1, 1, '2000-01-01 00:00:00', 0),
    (15, '4×200mR', 4, 2, 1, '2000-01-01 00:00:00', 0),
    (16, '4×400mR', 4, 3, 1, '2000-01-01 00:00:00', 0),
    (17, '4×800mR', 4, 4, 1, '2000-01-01 00:00:00', 0),
    (18, '4×1500mR', 4, 5, 1, '2000-01-01 00:00:00', 0),
    (19, '室内400m', 5, 3, 1, '2000-01-01 00:00:00', 0),
    (20, '室内800m', 5, 4, 1, '2000-01-01 00:00:00', 0),
    (21, '室内1500m', 5, 5, 1, '2000-01-01 00:00:00', 0),
    (22, '室内3000m', 5, 6, 1, '2000-01-01 00:00:00', 0);
-- 選手ID 0: the events the best-time view shows at first.
INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES
    (0, 1, '2000-01-01 00:00:00', 0), (0, 2, '2000-01-01 00:00:00', 0), (0, 3, '2000-01-01 00:00:00', 0),
    (0, 4, '2000-01-01 00:00:00', 0), (0, 5, '2000-01-01 00:00:00', 0), (0, 6, '2000-01-01 00:00:00', 0),
    (0, 7, '2000-01-01 00:00:00', 0), (0, 8, '2000-01-01 00:00:00', 0), (0, 10, '2000-01-01 00:00:00', 0),
    (0, 11, '2000-01-01 00:00:00', 0), (0, 12, '2000-01-01 00:00:00', 0), (0, 13, '2000-01-01 00:00:00', 0),
    (0, 14, '2000-01-01 00:00:00', 0), (0, 16, '2000-01-01 00:00:00', 0);

COMMIT;
