-- The rules database (PNRWatcher.mdb, HQPNRWatcher.mdb): every table and column that 001 and 003 read.
CREATE TABLE rules (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Rulename VarChar(254),
  xpath TEXT,
  priority VarChar(10),
  actiontype1 VarChar(100), actionargs1 TEXT, actionsecret1 bit,
  actiontype2 VarChar(100), actionargs2 TEXT, actionsecret2 bit,
  actiontype3 VarChar(100), actionargs3 TEXT, actionsecret3 bit,
  Persistent bit,
  Triggers TEXT,
  Enabled bit,
  department TEXT,
  ruleStart Date, ruleEnd Date, ruleCreation Date,
  ruleCreatedBy VarChar(100), ruleModifiedDate Date, ruleModifiedBy VarChar(100)
);
CREATE TABLE Users (
  SON VarChar(20) PRIMARY KEY,
  Department TEXT
);
CREATE TABLE lookUpTables (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  LookUpTableName VarChar(254) NOT NULL,
  LookUpTableData TEXT NOT NULL
);
