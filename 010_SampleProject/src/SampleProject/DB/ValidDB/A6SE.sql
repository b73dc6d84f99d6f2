-- Series definition database of the one series the start's mock device answers as (product numbers
-- MADL...SE). Only the tables and columns that the start, device tree, parameters, monitor, alarms and
-- trial run read (SeriesInfo.cs, PanatermManager.cs; columns named as in Model/Entity/**).
-- Make A6SE.db from it:  sqlite3 A6SE.db < A6SE.sql
CREATE TABLE SeriesInfo (SeriesName TEXT, Regexp TEXT, IsA6 INTEGER);
INSERT INTO SeriesInfo VALUES ('A6SE', '^MADL.*SE$', 1);

-- ParameterId = class * 1000000 + number * 1000; ParentId -1 = not a bit field of another parameter;
-- Attribute 0x8000 = 32-bit value.
CREATE TABLE Parameters (ParameterId INTEGER, ParentId INTEGER, NameEN TEXT, UnitEN TEXT, Min INTEGER, Max INTEGER, Value INTEGER,
  Attribute INTEGER, IncreaseValue REAL, IsEnable INTEGER);
INSERT INTO Parameters VALUES
  (0, -1, 'Rotational direction setup', '-', 0, 1, 1, 0, 1, 1),
  (1000, -1, 'Control mode setup', '-', 0, 6, 0, 0, 1, 1),
  (4000, -1, 'Inertia ratio', '%', 0, 10000, 250, 0, 1, 1),
  (14000, -1, 'Position deviation excess setup', 'Command unit', 0, 134217728, 100000, 32768, 1, 1),
  (5004000, -1, 'Drive inhibit input setup', '-', 0, 2, 1, 0, 1, 1),
  (5012000, -1, 'Over-load level setup', '%', 0, 500, 0, 0, 1, 1),
  (5013000, -1, 'Over-speed level setup', 'r/min', 0, 20000, 0, 0, 1, 1),
  (5014000, -1, 'Motor working range setup', '0.1 revolution', 0, 1000, 10, 0, 1, 1);

-- Type 4 = internal (position) monitor items of the monitor page.
CREATE TABLE Monitor (Id INTEGER, Type INTEGER, NameEN TEXT, UnitEN TEXT, Scaling REAL, Command2FVarNo INTEGER, IsEnable INTEGER);
INSERT INTO Monitor VALUES
  (1, 4, 'Command position deviation', 'Command unit', 1, 1, 1),
  (2, 4, 'Motor speed', 'r/min', 1, 2, 1),
  (3, 4, 'Torque command', '%', 0.1, 3, 1),
  (4, 4, 'Main power supply voltage', 'V', 1, 4, 1);

CREATE TABLE Alarms (Id INTEGER, AlarmId INTEGER, AlarmMainNo INTEGER, AlarmSubNo INTEGER, Bit INTEGER, NameEN TEXT, DetailEN TEXT);
INSERT INTO Alarms VALUES
  (1, 1, 12, 0, 0, 'Over-voltage protection', 'The main power supply voltage is too high.'),
  (2, 2, 13, 0, 1, 'Under-voltage protection', 'The main power supply voltage is too low.'),
  (3, 3, 16, 0, 2, 'Over-load protection', 'The torque command stayed above the over-load level.'),
  (4, 4, 26, 0, 3, 'Over-speed protection', 'The motor speed is above the over-speed level.');

CREATE TABLE Warnings (Id INTEGER, WarningNo TEXT, Bit INTEGER, NameEN TEXT, DetailEN TEXT);
INSERT INTO Warnings VALUES
  (1, 'A0', 0, 'Over-load warning', 'The load factor is above 85 %.'),
  (2, 'A1', 1, 'Over-regeneration warning', 'The regenerative load factor is above 85 %.');

CREATE TABLE Solutions (SolutionId INTEGER, AlarmId INTEGER, SolutionDetailEN TEXT);
INSERT INTO Solutions VALUES
  (1, 1, 'Check the supply voltage.'),
  (2, 2, 'Check the supply voltage and its wiring.'),
  (3, 3, 'Lower the load or raise the gain.'),
  (4, 4, 'Lower the speed command or check the over-speed level.');

-- Type 0 = the over-speed level parameter of the trial run's limits.
CREATE TABLE TrialRuns (Type INTEGER, ParameterId INTEGER);
INSERT INTO TrialRuns VALUES (0, 5013000);
