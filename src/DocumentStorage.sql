-- The tables and rows that DocumentStorage reads and writes (SQLite).

CREATE TABLE DocumentStorage (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Description TEXT,
    Filename TEXT,
    Filename_System TEXT,
    Notes TEXT,
    CategoryID INTEGER,
    ReferenceTypeID INTEGER,
    ReferenceID INTEGER,
    VersionNo TEXT,
    Active INTEGER,
    LastUpdated DATETIME,
    UserID INTEGER
);

CREATE TABLE Param (
    ID INTEGER PRIMARY KEY,
    Param TEXT NOT NULL,
    Code TEXT,
    ShortDesc TEXT,
    LongCode TEXT
);

CREATE TABLE AuditLog (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    SourceName TEXT,
    Action TEXT,
    ReferenceCode TEXT,
    Description TEXT,
    UserID INTEGER,
    LoggedAt DATETIME
);

CREATE TABLE Users (
    ID INTEGER PRIMARY KEY,
    Username TEXT
);

-- Message texts by code; {0}, {1}, ... take the values in the order the code passes them.
CREATE TABLE Messages (
    Code TEXT PRIMARY KEY,
    Message TEXT
);

-- Listing queries by name; %Name% placeholders are filled from SQLVariables of the grid.
CREATE TABLE GridConfig (
    Name TEXT PRIMARY KEY,
    SQL TEXT
);

-- The IDs are the values of eDocumentStorageReferenceType, which the code passes as IDs.
INSERT INTO Param (ID, Param, Code, ShortDesc) VALUES
    (0, 'DOC_STORAGE_REF_TYPE', 'NONE', 'None'),
    (1, 'DOC_STORAGE_REF_TYPE', 'PRODUCT', 'Product'),
    (2, 'DOC_STORAGE_REF_TYPE', 'SUPPLIERPRODUCT', 'Supplier Product'),
    (3, 'DOC_STORAGE_REF_TYPE', 'FORMULA', 'Formula'),
    (4, 'DOC_STORAGE_REF_TYPE', 'MFG_BOM', 'Manufacturing BOM'),
    (5, 'DOC_STORAGE_REF_TYPE', 'MFG_JOB', 'Manufacturing Job'),
    (6, 'DOC_STORAGE_REF_TYPE', 'MFG_ROUTING', 'Manufacturing Routing'),
    (7, 'DOC_STORAGE_REF_TYPE', 'QA_SCALE', 'QA Scale'),
    (8, 'DOC_STORAGE_REF_TYPE', 'CRM_NOTES', 'CRM Notes'),
    (9, 'DOC_STORAGE_REF_TYPE', 'EQUIPMENT', 'Equipment'),
    (10, 'DOC_STORAGE_REF_TYPE', 'DEBTOR', 'Debtor'),
    (11, 'DOC_STORAGE_REF_TYPE', 'CREDITOR', 'Creditor'),
    (12, 'DOC_STORAGE_REF_TYPE', 'CREDITORINVOICE', 'Creditor Invoice'),
    (13, 'DOC_STORAGE_REF_TYPE', 'SERVICEJOB', 'Service Job'),
    (14, 'DOC_STORAGE_REF_TYPE', 'RMS_RECORD', 'RMS Record'),
    (15, 'DOC_STORAGE_REF_TYPE', 'SALES_ORDER', 'Sales Order'),
    (16, 'DOC_STORAGE_REF_TYPE', 'DEBTOR_INVOICE', 'Debtor Invoice'),
    (17, 'DOC_STORAGE_REF_TYPE', 'ISSUES', 'Issues'),
    (18, 'DOC_STORAGE_REF_TYPE', 'CUSTOMER_ORDER', 'Customer Order'),
    (19, 'DOC_STORAGE_REF_TYPE', 'ASSETS', 'Assets'),
    (20, 'DOC_STORAGE_REF_TYPE', 'PURCHASE_ORDER', 'Purchase Order'),
    (21, 'DOC_STORAGE_REF_TYPE', 'PROMPT_PAYMENT', 'Prompt Payment'),
    (22, 'DOC_STORAGE_REF_TYPE', 'STOCK_ORDER', 'Stock Order'),
    (100, 'DOCUMENT_STORAGE_CATEGORY', 'GENERAL', 'General'),
    (101, 'DOCUMENT_STORAGE_CATEGORY', 'CO_TPI', 'Third Party Inspection'),
    (102, 'DOCUMENT_STORAGE_CATEGORY', 'DRAWING', 'Drawing');

-- LongCode holds the value of YesNoType.
INSERT INTO Param (ID, Param, Code, ShortDesc, LongCode) VALUES
    (200, 'YESNO', 'N', 'No', '0'),
    (201, 'YESNO', 'Y', 'Yes', '1');

INSERT INTO Users (ID, Username) VALUES (1, 'Administrator');

INSERT INTO Messages (Code, Message) VALUES
    ('DocumentStorage_1', 'The documents cannot be saved: no record is given to attach them to.'),
    ('DocumentStorage_2', 'Delete the document "{0}"?'),
    ('DocumentStorage_3', 'Description: {0}; Reference type: {1}; Reference ID: {2}; Category: {3}; File: {4}; System file: {5}; Version: {6}; Notes: {7}'),
    ('DocumentStorage_4', 'Description: {0} -> {1}; Reference type: {2} -> {3}; Reference ID: {4} -> {5}; Category: {6} -> {7}; File: {8} -> {9}; System file: {10} -> {11}; Version: {12} -> {13}; Notes: {14} -> {15}'),
    ('DocumentStorage_5', 'The documents cannot be saved: no reference type is given.'),
    ('DocumentStorage_7', 'Unable to save the file on the server.'),
    ('DocumentStorage_8', 'Unable to remove the file from the server.'),
    ('DocumentStorage_9', 'Unable to save the file on the server.'),
    ('frmDocumentStorage_1', 'The reference type {0} is not set up as a DOC_STORAGE_REF_TYPE parameter.'),
    ('frmDocumentStorage_Maintain_1', 'The file {0} does not exist.'),
    ('ServerInterface_1', 'No file is stored on the server for document {0}.');

INSERT INTO GridConfig (Name, SQL) VALUES ('frmDocumentStorage',
    'SELECT DOC.ID, DOC.Description, DOC.Filename, DOC.Filename_System, DOC.Notes, DOC.CategoryID,
            DOC.ReferenceTypeID, DOC.ReferenceID, DOC.VersionNo, DOC.Active, DOC.LastUpdated, DOC.UserID,
            CAT.Code AS CategoryCode, CAT.ShortDesc AS CategoryDesc, USR.Username AS Username, YN.ShortDesc AS ActiveDesc
     FROM DocumentStorage DOC
     LEFT JOIN Param CAT ON CAT.Param = ''DOCUMENT_STORAGE_CATEGORY'' AND CAT.ID = DOC.CategoryID
     LEFT JOIN Users USR ON USR.ID = DOC.UserID
     LEFT JOIN Param YN ON YN.Param = ''YESNO'' AND YN.LongCode = DOC.Active
     WHERE DOC.ReferenceTypeID = %ReferenceTypeID% AND DOC.ReferenceID = %ReferenceID%
     ORDER BY DOC.ID');
