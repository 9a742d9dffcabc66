-- The product's sample database (SQLite): system tables (users, workspaces and their document
-- plug-ins, data models) and a little wastewater data. Passwords are stored through
-- Renritor.Data.Util.Cryptography: admin / renritor, guest / guest.
-- Create it beside the programs with: sqlite3 out/renritor.db < Renritor/sample/renritor.sql
CREATE TABLE TB_USER (ID INTEGER PRIMARY KEY, NAME TEXT NOT NULL UNIQUE, PASSWORD TEXT NOT NULL);
INSERT INTO TB_USER VALUES (1, 'admin', 'RhszqEvQbHKcfYy09CaCRfJRYPAqbfNXpJnqy3J/LVE=');
INSERT INTO TB_USER VALUES (2, 'guest', '7napm6+sNQLc02VO+nff96LsTMWtVbXtlyF5yZblIj4=');

-- WEB_LAYOUT: the map server web layout the web site shows; WEB_VIEWER_MODE 0 DWF, 1 AJAX, 2 flexible layout.
CREATE TABLE TB_WORKSPACE (ID INTEGER PRIMARY KEY, NAME TEXT NOT NULL UNIQUE, DESCRIPTION TEXT, WEB_LAYOUT TEXT, WEB_VIEWER_MODE INTEGER);
INSERT INTO TB_WORKSPACE VALUES (1, 'Wastewater', 'Sewer network with the storm and sanitary analysis', 'Library://Renritor/Wastewater.WebLayout', 1);
INSERT INTO TB_WORKSPACE VALUES (2, 'Overview', 'Network overview', '', NULL);

CREATE TABLE TB_WORKSPACE_PLUGIN (WORKSPACE_ID INTEGER NOT NULL REFERENCES TB_WORKSPACE (ID), PLUGIN TEXT NOT NULL);
INSERT INTO TB_WORKSPACE_PLUGIN VALUES (1, 'Renritor.WaterAnalysis.WaterAnalysis, Renritor.WaterAnalysis');

CREATE TABLE TB_DATAMODEL (CODE TEXT PRIMARY KEY, NAME TEXT);
INSERT INTO TB_DATAMODEL VALUES ('2.2.0', 'Wastewater');

CREATE TABLE WW_MANHOLE (ID INTEGER PRIMARY KEY, NAME TEXT NOT NULL, X REAL, Y REAL, COVER_LEVEL REAL, DEPTH REAL);
INSERT INTO WW_MANHOLE VALUES (1, 'MH-001', 1000.0, 2000.0, 412.30, 2.10);
INSERT INTO WW_MANHOLE VALUES (2, 'MH-002', 1050.0, 2000.0, 411.80, 2.35);
INSERT INTO WW_MANHOLE VALUES (3, 'MH-003', 1100.0, 2030.0, 411.10, 2.60);

CREATE TABLE WW_PIPE (ID INTEGER PRIMARY KEY, FROM_ID INTEGER REFERENCES WW_MANHOLE (ID), TO_ID INTEGER REFERENCES WW_MANHOLE (ID), DIAMETER_MM INTEGER, MATERIAL TEXT);
INSERT INTO WW_PIPE VALUES (1, 1, 2, 300, 'PVC');
INSERT INTO WW_PIPE VALUES (2, 2, 3, 400, 'Concrete');
