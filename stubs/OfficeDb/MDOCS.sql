-- Stand-in for MDOCS, the document register of the office-management programs this program works
-- with (their Jet file MDOCS.mdb, or SQL Server catalog MDOCS). Only table DOCS and only the columns
-- this program uses: CourtDocumentHub.AddDocToListByAddIn registers files in it (an INSERT made by
-- OleDbCommandBuilder from SELECT * FROM DOCS, so every column must read as String, Integer,
-- DateTime or Boolean), DocsPad lists and edits them. The build makes MDOCS.mdb (SQLite) from this
-- text next to App.exe when it does not exist yet (stubs/OleDb/Databases.targets).
CREATE TABLE DOCS (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    FullName TEXT,
    ShortName TEXT,
    DirPath TEXT,
    DirMone INTEGER,
    DocType TEXT,
    Teur TEXT,
    SecTeur TEXT,
    Subject TEXT,
    Body TEXT,
    CLIENT_NUM TEXT,
    SUG TEXT,
    IDTik INTEGER,
    TIK TEXT,
    NUM TEXT,
    LTName TEXT,
    Metapel TEXT,
    Status INTEGER,
    PARTOF INTEGER,
    Source INTEGER,
    IsMemo BIT DEFAULT 0,
    IsJumpMemo BIT DEFAULT 0,
    DateCreated DATETIME,
    DateIn DATETIME,
    DateUpdated DATETIME,
    DateAccessed DATETIME,
    RecieveDate DATETIME,
    IncludedDate DATETIME,
    DocumentID INTEGER,
    DocumentDesc TEXT,
    DocumentType INTEGER,
    isAttachment BIT DEFAULT 0,
    AttachmentOrdinalNumber INTEGER
);
