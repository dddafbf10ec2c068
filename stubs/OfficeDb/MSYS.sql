-- Stand-in for MSYS, the system-tables database of the office-management programs this program
-- works with (their Jet file MSYS.mdb, opened with a database password, which is not used here).
-- This program only replaces its table dt_Bank with the court's bank table (XtraForm1
-- ImportBankTable: DROP, CREATE with a PrimeID counter, ALTER TABLE ADD COLUMN per column, INSERT);
-- the table below is the shape it leaves. The build makes MSYS.mdb (SQLite) from this text next
-- to App.exe when it does not exist yet (stubs/OleDb/Databases.targets).
CREATE TABLE dt_Bank (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    RowKey INTEGER NOT NULL DEFAULT 0,
    Value TEXT(120)
);
