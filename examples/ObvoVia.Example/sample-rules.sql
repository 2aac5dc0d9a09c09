-- Sample rules, users and lookup tables; run after 001_DatabaseHandler/schema.sql.
INSERT INTO Users (SON, Department) VALUES ('AB12', 'SALES'), ('CD34', 'GROUPS');
INSERT INTO lookUpTables (LookUpTableName, LookUpTableData) VALUES
  ('USCITIES', '[JFK]New York,[LAX]Los Angeles,[ORD]Chicago,MIA');
INSERT INTO rules (Rulename, xpath, priority, actiontype1, actionargs1, actionsecret1,
  actiontype2, actionargs2, actionsecret2, Persistent, Triggers, Enabled, department, ruleEnd) VALUES
  ('USA arrival', 'AirSeg/EndAirp["$USCITIES$"]', '1', 'Display Alert', 'Travel to the USA: check the ESTA', 0,
   'Make Entry', 'NP.ESTA CHECKED {TODAY}?#?ToScreen', 0, 1, 'ER;', 1, 'SALES?#?', NULL),
  ('Short connection', 'AirSeg[@HoursToNextFlight [. <  "2" ]]', '2', 'Display Alert', 'Connection under 2 hours', 0,
   'Stop Cryptic Entry', 'End', 0, 1, 'ER;TKP;', 1, 'SALES?#?GROUPS?#?', NULL),
  ('No form of payment', 'count(FOP) = "0"', '3', 'Prompt For Input', 'Form of payment?#?F-{0}', 0,
   NULL, NULL, 0, 1, 'ER;', 1, 'SALES?#?', NULL),
  ('Group deposit', 'count(FNameInfo) > "9"', '2', 'Display Alert', 'Group deposit due', 0,
   NULL, NULL, 0, 1, 'ET;', 1, 'GROUPS?#?', NULL),
  ('Winter sale', 'AirSeg', '3', 'Display Alert', 'Winter sale fares', 0,
   NULL, NULL, 0, 1, 'ER;', 1, 'SALES?#?', '2024-03-31');
