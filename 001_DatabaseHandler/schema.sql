-- Schema of the rules database: PNRWatcher.mdb (one a PCC) and HQPNRWatcher.mdb (head-office
-- rules), with every table and column that 001_DatabaseHandler and 003_ObvoVia name. Under the
-- stand-in for Jet (stubs/OleDb) a .mdb file is an SQLite database; make one with
--   sqlite3 PNRWatcher.mdb < 001_DatabaseHandler/schema.sql
-- Yes/No (bit) columns are never null and default to No, as in Jet.

-- A rule's department lists the departments it applies to, each followed by "?#?"
-- (e.g. "SALES?#?GROUPS?#?"); Triggers is a ";"-separated list of trigger entries.
CREATE TABLE rules (
  ID INTEGER PRIMARY KEY,
  Rulename VarChar(255) NOT NULL,
  xpath TEXT,
  priority INTEGER,
  actiontype1 VarChar(100),
  actionargs1 TEXT,
  actionsecret1 bit NOT NULL DEFAULT 0,
  actiontype2 VarChar(100),
  actionargs2 TEXT,
  actionsecret2 bit NOT NULL DEFAULT 0,
  actiontype3 VarChar(100),
  actionargs3 TEXT,
  actionsecret3 bit NOT NULL DEFAULT 0,
  Persistent bit NOT NULL DEFAULT 0,
  Triggers TEXT,
  Enabled bit NOT NULL DEFAULT 0,
  department TEXT,
  ruleStart Date,
  ruleEnd Date,
  ruleCreation Date,
  ruleCreatedBy VarChar(100),
  ruleModifiedDate Date,
  ruleModifiedBy VarChar(100)
);

-- The sign-ons (SON) that may use the rules, each in one department.
CREATE TABLE Users (
  SON VarChar(50) NOT NULL PRIMARY KEY,
  Department VarChar(100)
);

-- Named tables that rules expand with ($TABLE$).
CREATE TABLE lookUpTables (
  ID INTEGER PRIMARY KEY,
  LookUpTableName VarChar(254) NOT NULL,
  LookUpTableData TEXT NOT NULL
);
