-- Stand-in for PALACE, the clients-and-cases database of the office-management programs this
-- program works with (their Jet file PALACE.mdb, or SQL Server catalog PALACE). Only table LOOKFOR
-- and only the columns this program uses: DocsPad.LookForGrid lists clients and their cases from it.
-- LakNum is the client number as the client folder DOCS\DOC<LakNum> names it (five digits, e.g.
-- 00123); Tik is the case folder name. The build makes PALACE.mdb (SQLite) from this text next to
-- App.exe when it does not exist yet (stubs/OleDb/Databases.targets).
CREATE TABLE LOOKFOR (
    LakNum TEXT,
    Sug TEXT,
    Tik_Id INTEGER,
    Tik TEXT,
    CODE TEXT,
    F_NAME TEXT,
    L_NAME TEXT,
    OptKey INTEGER
);
