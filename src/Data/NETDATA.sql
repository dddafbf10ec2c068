-- NETDATA: the program's own database, the cases imported from the court and their records.
-- On Windows it is the Jet file NETDATA.mdb next to App.exe; elsewhere the build makes NETDATA.mdb
-- (a SQLite file) from this text (stubs/OleDb/Databases.targets) when it does not exist yet.
-- Types as the program reads them: TEXT String, INTEGER Integer, DATETIME DateTime, BIT Boolean.
-- The columns filled from the court's replies are listed, with their type codes, in Pub/<Table>.Xml
-- (LoadFileTypeTables); the import adds CaseDisplayIdentifier, RequestID, ImportID and RequestDate.

-- One row per case: the main window's grid, the import's bookkeeping, the document pad's case data.
CREATE TABLE CaseIdentification (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    TikName TEXT,
    CaseTypeShortName TEXT,
    CourtName TEXT,
    CaseStatusName TEXT,
    CaseOpenDate DATETIME,
    CaseCloseDate DATETIME,
    CaseInterestName TEXT,
    LastImport DATETIME,
    ErrDate DATETIME,
    ErrMessage TEXT,
    WithErrores BIT DEFAULT 0,
    StopImport BIT DEFAULT 0,
    ImportDate DATETIME,
    LastDate DATETIME,
    NextDate DATETIME,
    InProccess BIT DEFAULT 0,
    TikDocsDir TEXT,
    Metapel TEXT,
    CLIENT_NUM TEXT,
    TikType TEXT,
    IDTik INTEGER,
    TIK TEXT,
    CODE TEXT
);

-- Submission tasks (Pub/Activity.Xml): one row per task and document.
CREATE TABLE Activity (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    SubmissionTaskID INTEGER,
    SubmissionTaskDesc TEXT,
    SubmissionTaskTargetDate DATETIME,
    SubmissionTaskDocumentID INTEGER,
    SubmissionDocumentDesc TEXT,
    CasePartyID TEXT
);

-- Decisions (Pub/Decision.Xml).
CREATE TABLE Decision (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    DecisionID INTEGER,
    DocumentID INTEGER,
    DecisionName TEXT,
    DecisionSignatureDate DATETIME
);

-- Case documents (Pub/Document.Xml); Tupal is the documents board's "handled" mark.
CREATE TABLE Document (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    DocumentID INTEGER,
    DocumentDesc TEXT,
    DocumentType INTEGER,
    IncludedDate DATETIME,
    FileURL TEXT,
    isAttachment BIT DEFAULT 0,
    AttachmentOrdinalNumber INTEGER,
    Tupal BIT DEFAULT 0
);

-- Parties of the case (Pub/Data.Xml).
CREATE TABLE Data (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    CasePartyID INTEGER,
    MotionID INTEGER,
    PartyID INTEGER,
    PartyTypeID INTEGER,
    LegalEntityTypeID INTEGER,
    FirstName TEXT,
    LastName TEXT,
    partyAlias TEXT
);

-- Pleadings (Pub/Plea.Xml).
CREATE TABLE Plea (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    DocumentID INTEGER,
    DocumentDesc TEXT,
    DocumentTypeID INTEGER,
    DocumentIncludedDate DATETIME
);

-- Proceedings (Pub/EntityData.Xml).
CREATE TABLE EntityData (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    EntityID INTEGER,
    DocumentID INTEGER,
    DocumentTypeID INTEGER,
    EntityDate DATETIME,
    EntityDisplayName TEXT
);

-- Hearings (Pub/Sitting.Xml); SittingTime is text such as 09:30.
CREATE TABLE Sitting (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    SittingID INTEGER,
    SittingDate DATETIME,
    SittingTime TEXT,
    JudgeName TEXT,
    CourtID INTEGER,
    CourtName TEXT,
    SittingTypeID INTEGER,
    RemarkSittingType TEXT,
    SittingActivityStatusID INTEGER,
    SittingRejectionReasonID INTEGER
);

-- Hearing protocols (Pub/Protocol.Xml).
CREATE TABLE Protocol (
    PrimeID INTEGER PRIMARY KEY AUTOINCREMENT,
    CaseDisplayIdentifier TEXT,
    RequestID INTEGER,
    ImportID INTEGER,
    RequestDate DATETIME,
    ProtocolID INTEGER,
    DocumentID INTEGER,
    ChangeDate DATETIME,
    LastEditor TEXT
);
