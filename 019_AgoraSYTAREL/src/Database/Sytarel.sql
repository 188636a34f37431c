-- SYTAREL's budget tables (schema version 3) in their plainest form for MariaDB, with the
-- tables and columns as the data layer names them. Columns stand in the order the handlers'
-- INSERTs give their values. The lasAG_GvbmSystem handler seeds the SchemaVersion row itself.

CREATE TABLE lasAG_GvbmSystem (Name VARCHAR(40), Data VARCHAR(254), PRIMARY KEY (Name));

CREATE TABLE lasAG_GvbmSystemMessage (Id INT, DateLogged DATETIME, Style INT, MessageValue1 VARCHAR(254),
    MessageValue2 VARCHAR(254), MessageValue3 VARCHAR(254), UserName VARCHAR(40), UserSiteId VARCHAR(40), PRIMARY KEY (Id));

CREATE TABLE lasAG_GvbmAuditing (Id INT, DateLogged DATETIME, ObjectGuid VARCHAR(12), ObjectName VARCHAR(80), ObjectType INT,
    ParentGuid VARCHAR(12), ParentName VARCHAR(80), ParentType INT, MessageType INT, MessageValue1 VARCHAR(80),
    MessageValue2 VARCHAR(80), MessageValue3 VARCHAR(80), UserName VARCHAR(40), UserSiteId VARCHAR(40), PRIMARY KEY (Id));

CREATE TABLE lasAG_GvbmProfile (Guid VARCHAR(12), Name VARCHAR(40), SuperfieldValue1 VARCHAR(40), SuperfieldValue2 VARCHAR(40),
    SuperfieldValue3 VARCHAR(40), TemplateGuid VARCHAR(12), TransferName VARCHAR(80), PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmProfileExtend (ProfileGuid VARCHAR(12), ProductCode VARCHAR(40), ItemIndex INT, Name VARCHAR(80),
    Value VARCHAR(254), ItemKey VARCHAR(80), IsMandatory INT, Version INT);

CREATE TABLE lasAG_GvbmStatus (Guid VARCHAR(12), Name VARCHAR(40), FilterCode VARCHAR(40), IsTransferAllowed INT, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmContact (Guid VARCHAR(12), Name VARCHAR(50), Description VARCHAR(80), Email VARCHAR(50),
    Telephone VARCHAR(50), Facsimile VARCHAR(50), PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmBudget (Guid VARCHAR(12), Name VARCHAR(40), ProfileGuid VARCHAR(12), Version INT, IsAudit INT,
    ContactGuid VARCHAR(12), DateDue DATETIME, DisplayIndex INT, DispatchPath VARCHAR(254), PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmBudgetGroup (Guid VARCHAR(12), Name VARCHAR(40), ProfileGuid VARCHAR(12), ParentGuid VARCHAR(12),
    ParentType INT, IsAdjustmentGroup INT, ContactGuid VARCHAR(12), DateDue DATETIME, DisplayIndex INT,
    DispatchPath VARCHAR(254), PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmBudgetFile (Guid VARCHAR(12), Name VARCHAR(40), ProfileGuid VARCHAR(12), BudgetGroupGuid VARCHAR(12),
    FileType INT, FileGuid VARCHAR(12), FileStatusGuid VARCHAR(12), ContactGuid VARCHAR(12), DateDue DATETIME,
    DisplayIndex INT, DispatchPath VARCHAR(254), Comments LONGBLOB, DateDispatched DATETIME, DateReceived DATETIME,
    DateValidated DATETIME, DateTransferred DATETIME, ProcessingStatus INT, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmBudgetUser (UserId INT, ObjectType INT, ObjectGuid VARCHAR(12), Permissions INT);

CREATE TABLE lasAG_GvbmUser (UserId INT, SiteId VARCHAR(40), UserName VARCHAR(40), Permissions INT, PRIMARY KEY (UserId));

CREATE TABLE lasAG_GvbmWorkbook (Guid VARCHAR(12), Name VARCHAR(40), NotesWorksheet VARCHAR(40), FileImage LONGBLOB,
    IsRoughBook INT, TransferAsStyle INT, DeleteAction INT, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmWorksheet (CodeName VARCHAR(40), WorkbookGuid VARCHAR(12), TransferFileName VARCHAR(254));

CREATE TABLE lasAG_GvbmWorkbookValues (FileGuid VARCHAR(12), FileImage LONGBLOB, PRIMARY KEY (FileGuid));

CREATE TABLE lasAG_GvbmWorkbookTemplates (Guid VARCHAR(12), TemplateName VARCHAR(12), FileImage LONGBLOB, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmBudgetTable (WorkbookGuid VARCHAR(12), AccountCode1 VARCHAR(40), Period VARCHAR(10), Year INT,
    BudgetVersion INT, WorksheetCodeName VARCHAR(40), LineNumber INT, AccountCode2 VARCHAR(40), AccountCode3 VARCHAR(40),
    AccountCode4 VARCHAR(40), AccountCode5 VARCHAR(40), Amount1 DOUBLE, Amount2 DOUBLE, Amount3 DOUBLE, Amount4 DOUBLE,
    Amount5 DOUBLE, AnalysisCode1 VARCHAR(40), AnalysisCode2 VARCHAR(40), AnalysisCode3 VARCHAR(40), AnalysisCode4 VARCHAR(40),
    AnalysisCode5 VARCHAR(40), AnalysisCode6 VARCHAR(40), AnalysisCode7 VARCHAR(40), AnalysisCode8 VARCHAR(40),
    AnalysisCode9 VARCHAR(40), AnalysisCode10 VARCHAR(40), AnalysisCode11 VARCHAR(40), AnalysisCode12 VARCHAR(40),
    AnalysisCode13 VARCHAR(40), AnalysisCode14 VARCHAR(40), AnalysisCode15 VARCHAR(40), AnalysisCode16 VARCHAR(40),
    WorkbookStatusGuid VARCHAR(12), LastUpdatedUserName VARCHAR(40), LastUpdatedDateTime DATETIME);

CREATE TABLE lasAG_GvbmSetupFile (Name VARCHAR(254), FileImage LONGBLOB, PRIMARY KEY (Name));

CREATE TABLE lasAG_GvbmNotes (Guid VARCHAR(12), FileGuid VARCHAR(12), NoteDate DATETIME, NoteText LONGBLOB, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmStoredFile (Guid VARCHAR(12), FileName VARCHAR(40), FileType INT, FileImage LONGBLOB, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmUdf (Guid VARCHAR(12), UdfName VARCHAR(20), UdfType INT, PRIMARY KEY (Guid));

CREATE TABLE lasAG_GvbmUdfValue (UdfGuid VARCHAR(12), ItemId INT, ItemValue VARCHAR(254), PRIMARY KEY (UdfGuid, ItemId));

CREATE TABLE lasAG_GvbmUdfBudgetItemMap (BudgetGuid VARCHAR(12), UdfGuid VARCHAR(12), ObjectType INT, DisplayIndex INT,
    PRIMARY KEY (BudgetGuid, UdfGuid, ObjectType));

CREATE TABLE lasAG_GvbmUdfBudgetItemValue (ObjectGuid VARCHAR(12), ObjectType INT, UdfGuid VARCHAR(12), UdfValue VARCHAR(254),
    PRIMARY KEY (ObjectGuid, ObjectType, UdfGuid));

CREATE TABLE lasAG_GvbmUdfFentenoItemMap (ProfileGuid VARCHAR(12), UdfGuid VARCHAR(12), FentenoData1 VARCHAR(80),
    FentenoData2 VARCHAR(80), FentenoData3 VARCHAR(80), PRIMARY KEY (ProfileGuid, UdfGuid))
