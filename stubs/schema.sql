-- The tables that the program reads, for the SQLite files that stand in for the Jet databases
-- (see OleDb.vb). The main database holds tblCompany; each pay period's tpData.mdb holds the rest.
-- Totals are in minutes.
CREATE TABLE tblCompany (idxCompany INTEGER PRIMARY KEY, NameCompany TEXT);
CREATE TABLE tblSystem (StartDatePeriod DATETIME, EndDatePeriod DATETIME);
CREATE TABLE tblProfile (idxProfile INTEGER PRIMARY KEY, ptrCompany INTEGER, NameDisplay TEXT, NameLong TEXT,
  AltID TEXT, NameDepartment TEXT, Active YESNO, Hourly YESNO);
CREATE TABLE tblTotals (ptrProfile INTEGER, RegularTotal DOUBLE, OT1 DOUBLE, OT2 DOUBLE, OT3 DOUBLE,
  VacTotal DOUBLE, HolTotal DOUBLE, SickTotal DOUBLE, PTOTotal DOUBLE, JuryTotal DOUBLE, BereavementTotal DOUBLE);
