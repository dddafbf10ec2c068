-- Stand-in for OFFICE, the settings database of the office-management programs this program works
-- with (their Jet file OFFICE.mdb, or SQL Server catalog OFFICE). Only table MTIK (case sub-types)
-- and only the columns this program uses: DocsPad.GetTIKIDList reads ID and Teur of the rows with
-- SHOW set and ID above 25. The build makes OFFICE.mdb (SQLite) from this text next to App.exe when
-- it does not exist yet (stubs/OleDb/Databases.targets).
CREATE TABLE MTIK (
    ID INTEGER PRIMARY KEY,
    Teur TEXT,
    SHOW BIT DEFAULT 0
);
