-- The client settings store of the engine (the tables of LsAgEg10.mdb that the engine reads
-- through ClientFind/ClientSetData, ConfigFind and the language lookup), in plain SQL.
-- Column order matters: the engine inserts without a column list.
CREATE TABLE "Register" ("Group" VARCHAR(20) NOT NULL, "KeyID" VARCHAR(100) NOT NULL, "DText" VARCHAR(255));
CREATE TABLE "Config" ("GROUP" VARCHAR(20) NOT NULL, "TYPE" VARCHAR(20) NOT NULL, "CODE" VARCHAR(100) NOT NULL, "Text" TEXT, "Description" VARCHAR(255));
-- Language: the key, its category, then one text per language in LS_LANGUAGE order.
CREATE TABLE "Language" ("Code" VARCHAR(100) NOT NULL, "Category" VARCHAR(20), "English" TEXT, "Japanese" TEXT, "Spanish" TEXT, "German" TEXT, "French" TEXT, "Italian" TEXT, "ChineseS" TEXT, "ChineseT" TEXT, "Korean" TEXT, "Indonesian" TEXT, "Greek" TEXT, "Portuguese" TEXT, "Other1" TEXT, "Other2" TEXT, "Other3" TEXT, "Other4" TEXT);
-- The server register's minimum items (Config INSTALL/DATA/lasAG_SYSTEM), one
-- KEY_ID,DAT_LONG,"DAT_TEXT1" a line, which the engine writes where they are missing.
INSERT INTO "Config" VALUES ('INSTALL', 'DATA', 'lasAG_SYSTEM', '"AGSYS-DefSuperUser",0,"system"
"AGAUTOUPDATEDIR",0,""
"AGSYS-Logging",1,""', 'Server register defaults');
