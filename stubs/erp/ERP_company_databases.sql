-- This stands in for the ERP's company databases (Mago): Briririo_Net (company IE), MINERA_Net
-- (US) and PBM_Net (PB), each named as in AA_Aziende.DatabaseName. Only the MA_* tables and
-- columns the program reads or writes are here. ERP conventions kept: enumerations are large
-- integers (3211264 customer, 3211265 supplier, 4980736 debit, 4980737 credit, ...), flags are
-- CHAR(1) '0'/'1', amounts are DOUBLE, 1799-12-31 is the empty date, and every column has a
-- default because the program adds rows setting only some of them.
SET NAMES utf8mb4;
CREATE DATABASE IF NOT EXISTS Briririo_Net;
CREATE DATABASE IF NOT EXISTS MINERA_Net;
CREATE DATABASE IF NOT EXISTS PBM_Net;
USE Briririo_Net;

CREATE TABLE MA_Jobs (
  Job         VARCHAR(10) NOT NULL PRIMARY KEY,
  Description VARCHAR(128) NOT NULL DEFAULT '',
  Disabled    CHAR(1) NOT NULL DEFAULT '0',
  InHouse     CHAR(1) NOT NULL DEFAULT '0'
);

CREATE TABLE MA_CustSupp (
  CustSuppType INT NOT NULL,                -- 3211264 customer, 3211265 supplier
  CustSupp     VARCHAR(12) NOT NULL,
  CompanyName  VARCHAR(128) NOT NULL DEFAULT '',
  Address      VARCHAR(128) NOT NULL DEFAULT '',
  City         VARCHAR(64) NOT NULL DEFAULT '',
  ZipCode      VARCHAR(10) NOT NULL DEFAULT '',
  County       VARCHAR(3) NOT NULL DEFAULT '',
  TaxIdNumber  VARCHAR(20) NOT NULL DEFAULT '',
  FiscalCode   VARCHAR(20) NOT NULL DEFAULT '',
  PRIMARY KEY (CustSuppType, CustSupp)
);

CREATE TABLE MA_ChartOfAccounts (
  Account     VARCHAR(16) NOT NULL PRIMARY KEY,
  Description VARCHAR(128) NOT NULL DEFAULT ''
);

CREATE TABLE MA_ChartOfAccountsBalances (
  Account      VARCHAR(16) NOT NULL,
  FiscalYear   INT NOT NULL,
  BalanceYear  INT NOT NULL,
  BalanceType  INT NOT NULL,                -- 3145730 forecast
  BalanceMonth INT NOT NULL,
  Nature       INT NOT NULL,                -- 9306113
  Debit        DOUBLE NOT NULL DEFAULT 0,
  Credit       DOUBLE NOT NULL DEFAULT 0,
  Currency     VARCHAR(8) NOT NULL DEFAULT 'EUR',
  TBModifiedID INT NOT NULL DEFAULT 0,
  PRIMARY KEY (Account, FiscalYear, BalanceYear, BalanceType, BalanceMonth, Nature)
);

CREATE TABLE MA_JobsBalances (
  Job            VARCHAR(10) NOT NULL,
  Account        VARCHAR(16) NOT NULL,
  FiscalYear     INT NOT NULL,
  BalanceYear    INT NOT NULL,
  BalanceType    INT NOT NULL,
  BalanceMonth   INT NOT NULL,
  ForecastDebit  DOUBLE NOT NULL DEFAULT 0,
  ForecastCredit DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (Job, Account, FiscalYear, BalanceYear, BalanceType, BalanceMonth)
);

CREATE TABLE MA_CostCentersBalances (
  CostCenter     VARCHAR(8) NOT NULL,
  Account        VARCHAR(16) NOT NULL,
  FiscalYear     INT NOT NULL,
  BalanceYear    INT NOT NULL,
  BalanceType    INT NOT NULL,
  BalanceMonth   INT NOT NULL,
  ForecastDebit  DOUBLE NOT NULL DEFAULT 0,
  ForecastCredit DOUBLE NOT NULL DEFAULT 0,
  PRIMARY KEY (CostCenter, Account, FiscalYear, BalanceYear, BalanceType, BalanceMonth)
);

CREATE TABLE MA_JournalEntries (            -- journal entry headers
  JournalEntryId  INT NOT NULL PRIMARY KEY,
  CodeType        INT NOT NULL DEFAULT 0,
  AccTpl          VARCHAR(8) NOT NULL DEFAULT '',
  RefNo           VARCHAR(10) NOT NULL DEFAULT '',
  DocNo           VARCHAR(20) NOT NULL DEFAULT '',
  Nature          INT NOT NULL DEFAULT 0,
  LastSubID       INT NOT NULL DEFAULT 0,
  TransactionType INT NOT NULL DEFAULT 0,
  PostingDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  DocumentDate    DATETIME NOT NULL DEFAULT '1799-12-31',
  AccrualDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  ValueDate       DATETIME NOT NULL DEFAULT '1799-12-31',
  TotalAmount     DOUBLE NOT NULL DEFAULT 0,
  Currency        VARCHAR(8) NOT NULL DEFAULT 'EUR',
  TBCreated       DATETIME NOT NULL DEFAULT '1799-12-31',
  TBModified      DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreatedID     INT NOT NULL DEFAULT 0,
  TBModifiedID    INT NOT NULL DEFAULT 0
);

CREATE TABLE MA_JournalEntriesForecast (
  JournalEntryId  INT NOT NULL PRIMARY KEY,
  AccTpl          VARCHAR(8) NOT NULL DEFAULT '',
  TransactionType INT NOT NULL DEFAULT 0,
  PostingDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  Automatic       CHAR(1) NOT NULL DEFAULT '0',
  Simulation      VARCHAR(8) NOT NULL DEFAULT '',
  SimulationDate  DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreated       DATETIME NOT NULL DEFAULT '1799-12-31',
  TBModified      DATETIME NOT NULL DEFAULT '1799-12-31'
);

CREATE TABLE MA_JournalEntriesGLDetail (    -- journal entry lines
  JournalEntryId     INT NOT NULL,
  Line               INT NOT NULL,
  SubId              INT NOT NULL DEFAULT 0,
  AccRsn             VARCHAR(8) NOT NULL DEFAULT '',
  Account            VARCHAR(16) NOT NULL DEFAULT '',
  DebitCreditSign    INT NOT NULL DEFAULT 4980736,
  Amount             DOUBLE NOT NULL DEFAULT 0,
  FiscalAmount       DOUBLE NOT NULL DEFAULT 0,
  CodeType           INT NOT NULL DEFAULT 0,
  CustSupp           VARCHAR(12) NOT NULL DEFAULT '',
  CustSuppType       INT NOT NULL DEFAULT 0,
  Nature             INT NOT NULL DEFAULT 0,
  AccrualDeferralTot DOUBLE NOT NULL DEFAULT 0,
  StartingOfUseDate  DATETIME NOT NULL DEFAULT '1799-12-31',
  EndingOfUseDate    DATETIME NOT NULL DEFAULT '1799-12-31',
  PostingDate        DATETIME NOT NULL DEFAULT '1799-12-31',
  AccrualDate        DATETIME NOT NULL DEFAULT '1799-12-31',
  ValueDate          DATETIME NOT NULL DEFAULT '1799-12-31',
  Notes              VARCHAR(128) NOT NULL DEFAULT '',
  Currency           VARCHAR(8) NOT NULL DEFAULT 'EUR',
  Posted             CHAR(1) NOT NULL DEFAULT '0',
  TBCreated          DATETIME NOT NULL DEFAULT '1799-12-31',
  TBModified         DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreatedID        INT NOT NULL DEFAULT 0,
  TBModifiedID       INT NOT NULL DEFAULT 0,
  PRIMARY KEY (JournalEntryId, Line)
);

CREATE TABLE MA_CostAccEntries (            -- cost accounting entries
  EntryId         INT NOT NULL PRIMARY KEY,
  JournalEntryId  INT NOT NULL DEFAULT 0,
  CodeType        INT NOT NULL DEFAULT 0,   -- 7995392 budget, 7995393 actual, 7995394 forecast
  DebitCreditSign INT NOT NULL DEFAULT 8192000,
  CRRefType       INT NOT NULL DEFAULT 0,
  CRRefId         INT NOT NULL DEFAULT 0,
  CRRefSubId      INT NOT NULL DEFAULT 0,
  RefNo           VARCHAR(10) NOT NULL DEFAULT '',
  DocNo           VARCHAR(20) NOT NULL DEFAULT '',
  RefDocNo        VARCHAR(20) NOT NULL DEFAULT '',
  Notes           VARCHAR(128) NOT NULL DEFAULT '',
  PostingDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  AccrualDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  DocumentDate    DATETIME NOT NULL DEFAULT '1799-12-31',
  TotalAmount     DOUBLE NOT NULL DEFAULT 0,
  TBCreated       DATETIME NOT NULL DEFAULT '1799-12-31',
  TBModified      DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreatedID     INT NOT NULL DEFAULT 0,
  TBModifiedID    INT NOT NULL DEFAULT 0
);

CREATE TABLE MA_CostAccEntriesDetail (
  EntryId         INT NOT NULL,
  Line            INT NOT NULL,
  CodeType        INT NOT NULL DEFAULT 0,
  Account         VARCHAR(16) NOT NULL DEFAULT '',
  Job             VARCHAR(10) NOT NULL DEFAULT '',
  CostCenter      VARCHAR(8) NOT NULL DEFAULT '',
  DebitCreditSign INT NOT NULL DEFAULT 4980736,
  Amount          DOUBLE NOT NULL DEFAULT 0,
  AccrualDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  PostingDate     DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreated       DATETIME NOT NULL DEFAULT '1799-12-31',
  TBModified      DATETIME NOT NULL DEFAULT '1799-12-31',
  TBCreatedID     INT NOT NULL DEFAULT 0,
  TBModifiedID    INT NOT NULL DEFAULT 0,
  PRIMARY KEY (EntryId, Line)
);

CREATE TABLE MA_IDNumbers (                 -- last id used per document kind
  CodeType INT NOT NULL PRIMARY KEY,        -- 3801094 payment schedules, 3801095 journal
  LastId   INT NOT NULL DEFAULT 0           -- entries, 3801102 cost accounting entries
);

CREATE TABLE MA_NonFiscalNumbers (
  CodeType    INT NOT NULL,
  BalanceYear INT NOT NULL,
  LastDocNo   INT NOT NULL DEFAULT 0,
  PRIMARY KEY (CodeType, BalanceYear)
);

CREATE TABLE MA_PyblsRcvbls (               -- payment schedules (headers)
  PymtSchedId       INT NOT NULL PRIMARY KEY,
  LogNo             INT NOT NULL DEFAULT 0,
  CustSuppType      INT NOT NULL DEFAULT 0,
  CustSupp          VARCHAR(12) NOT NULL DEFAULT '',
  Payment           VARCHAR(8) NOT NULL DEFAULT '',
  InstallmStartDate DATETIME NOT NULL DEFAULT '1799-12-31',
  Settled           CHAR(1) NOT NULL DEFAULT '0',
  DocNo             VARCHAR(20) NOT NULL DEFAULT '',
  DocumentDate      DATETIME NOT NULL DEFAULT '1799-12-31',
  TotalAmount       DOUBLE NOT NULL DEFAULT 0,
  TaxAmount         DOUBLE NOT NULL DEFAULT 0,
  Currency          VARCHAR(8) NOT NULL DEFAULT 'EUR',
  JournalEntryId    INT NOT NULL DEFAULT 0,
  Description       VARCHAR(32) NOT NULL DEFAULT '',
  CRRefType         INT NOT NULL DEFAULT 0,  -- only here, not in the details (read unqualified)
  CRRefId           INT NOT NULL DEFAULT 0
);

CREATE TABLE MA_PyblsRcvblsDetails (        -- installments
  PymtSchedId             INT NOT NULL,
  InstallmentNo           INT NOT NULL,
  InstallmentType         INT NOT NULL DEFAULT 0,   -- 5505024 opening, 5505025 closing
  CustSuppType            INT NOT NULL DEFAULT 0,
  CustSupp                VARCHAR(12) NOT NULL DEFAULT '',
  JournalEntryId          INT NOT NULL DEFAULT 0,
  OpeningDate             DATETIME NOT NULL DEFAULT '1799-12-31',
  InstallmentDate         DATETIME NOT NULL DEFAULT '1799-12-31',
  ClosingType             INT NOT NULL DEFAULT 0,
  PaymentTerm             INT NOT NULL DEFAULT 0,
  DebitCreditSign         INT NOT NULL DEFAULT 4980736,
  Amount                  DOUBLE NOT NULL DEFAULT 0,
  Currency                VARCHAR(8) NOT NULL DEFAULT 'EUR',
  PayableAmountInBaseCurr DOUBLE NOT NULL DEFAULT 0,
  Closed                  CHAR(1) NOT NULL DEFAULT '0',
  Presentation            INT NOT NULL DEFAULT 0,
  DocumentType            INT NOT NULL DEFAULT 0,
  ChargesType             INT NOT NULL DEFAULT 0,
  PRIMARY KEY (PymtSchedId, InstallmentNo)
);

CREATE TABLE MA_CrossReferences (
  OriginDocType   INT NOT NULL,
  OriginDocId     INT NOT NULL,
  OriginDocSubId  INT NOT NULL DEFAULT 0,
  OriginDocLine   INT NOT NULL DEFAULT 0,
  DerivedDocType  INT NOT NULL,
  DerivedDocId    INT NOT NULL,
  DerivedDocSubId INT NOT NULL DEFAULT 0,
  DerivedDocLine  INT NOT NULL DEFAULT 0,
  PRIMARY KEY (OriginDocType, OriginDocId, OriginDocSubId, OriginDocLine,
               DerivedDocType, DerivedDocId, DerivedDocSubId, DerivedDocLine)
);

CREATE TABLE MA_SuppQuotasDetail (          -- supplier quotation lines
  SuppQuotaId    INT NOT NULL,
  Line           INT NOT NULL,
  Description    VARCHAR(128) NOT NULL DEFAULT '',
  Qty            DOUBLE NOT NULL DEFAULT 0,
  UnitValue      DOUBLE NOT NULL DEFAULT 0,
  ReferenceDocNo VARCHAR(20) NOT NULL DEFAULT '',   -- 'OK' once approved
  PRIMARY KEY (SuppQuotaId, Line)
);

CREATE TABLE MA_PurchaseOrdDetails (        -- purchase order lines
  PurchaseOrdId        INT NOT NULL,
  Line                 INT NOT NULL,
  LineType             INT NOT NULL DEFAULT 0,
  Item                 VARCHAR(21) NOT NULL DEFAULT '',
  Description          VARCHAR(128) NOT NULL DEFAULT '',
  UoM                  VARCHAR(8) NOT NULL DEFAULT '',
  Qty                  DOUBLE NOT NULL DEFAULT 0,
  UnitValue            DOUBLE NOT NULL DEFAULT 0,
  TaxableAmount        DOUBLE NOT NULL DEFAULT 0,
  ExpectedDeliveryDate DATETIME NOT NULL DEFAULT '1799-12-31',
  Job                  VARCHAR(10) NOT NULL DEFAULT '',
  `Offset`             VARCHAR(16) NOT NULL DEFAULT '',  -- the account (OFFSET is reserved here)
  ReferenceDocNo       VARCHAR(20) NOT NULL DEFAULT '',
  PRIMARY KEY (PurchaseOrdId, Line)
);

-- The other two companies have the same tables.
CREATE TABLE MINERA_Net.MA_Jobs LIKE MA_Jobs;
CREATE TABLE MINERA_Net.MA_CustSupp LIKE MA_CustSupp;
CREATE TABLE MINERA_Net.MA_ChartOfAccounts LIKE MA_ChartOfAccounts;
CREATE TABLE MINERA_Net.MA_ChartOfAccountsBalances LIKE MA_ChartOfAccountsBalances;
CREATE TABLE MINERA_Net.MA_JobsBalances LIKE MA_JobsBalances;
CREATE TABLE MINERA_Net.MA_CostCentersBalances LIKE MA_CostCentersBalances;
CREATE TABLE MINERA_Net.MA_JournalEntries LIKE MA_JournalEntries;
CREATE TABLE MINERA_Net.MA_JournalEntriesForecast LIKE MA_JournalEntriesForecast;
CREATE TABLE MINERA_Net.MA_JournalEntriesGLDetail LIKE MA_JournalEntriesGLDetail;
CREATE TABLE MINERA_Net.MA_CostAccEntries LIKE MA_CostAccEntries;
CREATE TABLE MINERA_Net.MA_CostAccEntriesDetail LIKE MA_CostAccEntriesDetail;
CREATE TABLE MINERA_Net.MA_IDNumbers LIKE MA_IDNumbers;
CREATE TABLE MINERA_Net.MA_NonFiscalNumbers LIKE MA_NonFiscalNumbers;
CREATE TABLE MINERA_Net.MA_PyblsRcvbls LIKE MA_PyblsRcvbls;
CREATE TABLE MINERA_Net.MA_PyblsRcvblsDetails LIKE MA_PyblsRcvblsDetails;
CREATE TABLE MINERA_Net.MA_CrossReferences LIKE MA_CrossReferences;
CREATE TABLE MINERA_Net.MA_SuppQuotasDetail LIKE MA_SuppQuotasDetail;
CREATE TABLE MINERA_Net.MA_PurchaseOrdDetails LIKE MA_PurchaseOrdDetails;

CREATE TABLE PBM_Net.MA_Jobs LIKE MA_Jobs;
CREATE TABLE PBM_Net.MA_CustSupp LIKE MA_CustSupp;
CREATE TABLE PBM_Net.MA_ChartOfAccounts LIKE MA_ChartOfAccounts;
CREATE TABLE PBM_Net.MA_ChartOfAccountsBalances LIKE MA_ChartOfAccountsBalances;
CREATE TABLE PBM_Net.MA_JobsBalances LIKE MA_JobsBalances;
CREATE TABLE PBM_Net.MA_CostCentersBalances LIKE MA_CostCentersBalances;
CREATE TABLE PBM_Net.MA_JournalEntries LIKE MA_JournalEntries;
CREATE TABLE PBM_Net.MA_JournalEntriesForecast LIKE MA_JournalEntriesForecast;
CREATE TABLE PBM_Net.MA_JournalEntriesGLDetail LIKE MA_JournalEntriesGLDetail;
CREATE TABLE PBM_Net.MA_CostAccEntries LIKE MA_CostAccEntries;
CREATE TABLE PBM_Net.MA_CostAccEntriesDetail LIKE MA_CostAccEntriesDetail;
CREATE TABLE PBM_Net.MA_IDNumbers LIKE MA_IDNumbers;
CREATE TABLE PBM_Net.MA_NonFiscalNumbers LIKE MA_NonFiscalNumbers;
CREATE TABLE PBM_Net.MA_PyblsRcvbls LIKE MA_PyblsRcvbls;
CREATE TABLE PBM_Net.MA_PyblsRcvblsDetails LIKE MA_PyblsRcvblsDetails;
CREATE TABLE PBM_Net.MA_CrossReferences LIKE MA_CrossReferences;
CREATE TABLE PBM_Net.MA_SuppQuotasDetail LIKE MA_SuppQuotasDetail;
CREATE TABLE PBM_Net.MA_PurchaseOrdDetails LIKE MA_PurchaseOrdDetails;

-- ---------------------------------------------------------------- rows common to the three
-- Chart of accounts, counters (last ids used), and the jobs/parties of each company below.
INSERT INTO MA_ChartOfAccounts (Account, Description) VALUES
 ('AC0408010001', 'Banca Intesa c/c'),
 ('AC0408010002', 'Unicredit c/c'),
 ('AC0408010003', 'BPER c/c'),
 ('AC0408020028', 'Finanziamento intragruppo c/c'),
 ('CB0201010001', 'Salari e stipendi'),
 ('CB0301010001', 'Acquisti da fornitori'),
 ('CB0401010001', 'Spese bancarie'),
 ('CB0501010001', 'Assicurazioni'),
 ('AD0102010010', 'Risconti attivi'),
 ('BE0102010010', 'Ratei e risconti passivi'),
 ('PA0301010001', 'Erario c/IVA'),
 ('PA0401010001', 'Debiti v/controllante'),
 ('RV0101010001', 'Ricavi delle vendite'),
 ('RV0102010001', 'Affitti attivi'),
 ('05500031', 'Cassa incassi giornalieri'),
 ('23300030', 'Fornitori diversi');
INSERT INTO MINERA_Net.MA_ChartOfAccounts SELECT * FROM MA_ChartOfAccounts;
INSERT INTO PBM_Net.MA_ChartOfAccounts SELECT * FROM MA_ChartOfAccounts;

INSERT INTO MA_IDNumbers (CodeType, LastId) VALUES (3801094, 3002), (3801095, 1001), (3801102, 2101);
INSERT INTO MINERA_Net.MA_IDNumbers (CodeType, LastId) VALUES (3801094, 3000), (3801095, 1000), (3801102, 2000);
INSERT INTO PBM_Net.MA_IDNumbers (CodeType, LastId) VALUES (3801094, 3002), (3801095, 1000), (3801102, 2000);

-- ---------------------------------------------------------------- Briririo_Net (IE)
INSERT INTO MA_Jobs (Job, Description, Disabled, InHouse) VALUES
 ('IE-001', 'Ristrutturazione sede', '0', '0'),
 ('IE-002', 'Impianto dismesso', '1', '0');

INSERT INTO MA_CustSupp (CustSuppType, CustSupp, CompanyName, Address, City, ZipCode, County, TaxIdNumber, FiscalCode) VALUES
 (3211264, '10001', 'Rossi Distribuzione S.r.l.',        'Via Dante 12',      'Cagliari', '09127', 'CA', '01234560921', '01234560921'),
 (3211264, '10002', 'Bianchi Edicole S.n.c.',            'Piazza Yenne 3',    'Cagliari', '09124', 'CA', '02345670921', '02345670921'),
 (3211265, '20001', 'Cartiera Sarda S.p.A.',             'Zona Industriale',  'Macchiareddu', '09032', 'CA', '03456780921', '03456780921'),
 (3211265, '20002', 'Energia Sud S.r.l.',                'Via Roma 200',      'Quartu S.E.', '09045', 'CA', '04567890921', '04567890921'),
 (3211265, '20003', 'Assicurazioni Mediterranea S.p.A.', 'Viale Trieste 50',  'Cagliari', '09123', 'CA', '05678900921', '05678900921');

-- An insurance premium paid on 1/3/2026 that covers 12 months (a deferral to generate):
-- journal entry 1001 and its cost accounting entry 2001.
INSERT INTO MA_JournalEntries (JournalEntryId, CodeType, AccTpl, RefNo, DocNo, Nature, LastSubID, TransactionType, PostingDate, DocumentDate, AccrualDate, ValueDate, TotalAmount) VALUES
 (1001, 5177344, 'PAG', 'P-1001', 'INC-77810', 9306112, 2, 0, '2026-03-01', '2026-03-01', '2026-03-01', '2026-03-01', 1200);
INSERT INTO MA_JournalEntriesGLDetail (JournalEntryId, Line, SubId, AccRsn, Account, DebitCreditSign, Amount, FiscalAmount, CodeType, Nature, StartingOfUseDate, EndingOfUseDate, PostingDate, AccrualDate, ValueDate, Notes, Posted) VALUES
 (1001, 1, 1, 'PAG', 'CB0501010001', 4980736, 1200, 1200, 5177344, 9306112, '2026-03-01', '2027-02-28', '2026-03-01', '2026-03-01', '2026-03-01', 'Premio polizza incendio', '1'),
 (1001, 2, 2, 'PAG', 'AC0408010001', 4980737, 1200, 1200, 5177344, 9306112, '1799-12-31', '1799-12-31', '2026-03-01', '2026-03-01', '2026-03-01', 'Premio polizza incendio', '1');
INSERT INTO MA_CostAccEntries (EntryId, JournalEntryId, CodeType, DebitCreditSign, CRRefType, CRRefId, CRRefSubId, RefNo, DocNo, Notes, PostingDate, AccrualDate, DocumentDate, TotalAmount) VALUES
 (2001, 1001, 7995393, 8192000, 27066368, 1001, 1, 'P-1001', 'INC-77810', 'Premio polizza incendio', '2026-03-01', '2026-03-01', '2026-03-01', 1200),
 (2101, 0,    7995392, 8192000, 0,        0,    0, 'BDG-2026', '',        'Budget 2026',             '2026-01-01', '2026-01-01', '2026-01-01', 10000);
-- CodeType 7995392 = budget lines by job and cost centre (read at start-up into CC_BudgetStorico_*).
INSERT INTO MA_CostAccEntriesDetail (EntryId, Line, CodeType, Account, Job, CostCenter, DebitCreditSign, Amount, AccrualDate, PostingDate) VALUES
 (2001, 1, 7995393, 'CB0501010001', 'IE-001', 'CC01', 4980736, 1200, '2026-03-01', '2026-03-01'),
 (2101, 1, 7995392, 'CB0301010001', 'IE-001', 'CC01', 4980736, 5000, '2026-01-01', '2026-01-01'),
 (2101, 2, 7995392, 'CB0301010001', 'IE-001', 'CC02', 4980736, 3000, '2026-01-01', '2026-01-01'),
 (2101, 3, 7995392, 'CB0201010001', 'IE-002', 'CC01', 4980736, 2000, '2026-01-01', '2026-01-01');

INSERT INTO MA_ChartOfAccountsBalances (Account, FiscalYear, BalanceYear, BalanceType, BalanceMonth, Nature, Debit, Credit) VALUES
 ('CB0501010001', 2026, 2026, 3145730, 3, 9306113, 1200, 0);

-- Payment schedule 3001 has no journal entry yet (listed by "partite senza primanota").
INSERT INTO MA_PyblsRcvbls (PymtSchedId, LogNo, CustSuppType, CustSupp, Payment, InstallmStartDate, DocNo, DocumentDate, TotalAmount, TaxAmount, JournalEntryId, Description, CRRefType, CRRefId) VALUES
 (3001, 11, 3211264, '10001', 'RB30', '2026-02-10', '12/2026', '2026-02-10', 6100, 1100, 0,    'Fattura 12/2026', 27066418, 0),
 (3002, 12, 3211265, '20001', 'BON',  '2026-03-01', '58',      '2026-03-25', 2440,  440, 1001, 'Fattura fornitore 58', 27066418, 1001);
INSERT INTO MA_PyblsRcvblsDetails (PymtSchedId, InstallmentNo, InstallmentType, CustSuppType, CustSupp, JournalEntryId, OpeningDate, InstallmentDate, ClosingType, PaymentTerm, DebitCreditSign, Amount, PayableAmountInBaseCurr) VALUES
 (3001, 1, 5505024, 3211264, '10001', 0,    '2026-02-10', '2026-04-30', 6946816, 2686982, 4980736, 6100, 6100),
 (3002, 1, 5505024, 3211265, '20001', 1001, '2026-03-25', '2026-05-31', 6946816, 2686982, 4980737, 2440, 2440);

-- Quotation 7001 (DocuWare document IE0000002) and purchase order 4001.
INSERT INTO MA_SuppQuotasDetail (SuppQuotaId, Line, Description, Qty, UnitValue, ReferenceDocNo) VALUES
 (7001, 1, 'Carta patinata 80 g', 100, 20, ''),
 (7001, 2, 'Trasporto',             1, 150, '');
INSERT INTO MA_PurchaseOrdDetails (PurchaseOrdId, Line, LineType, Item, Description, UoM, Qty, UnitValue, TaxableAmount, ExpectedDeliveryDate, Job, `Offset`, ReferenceDocNo) VALUES
 (4001, 1, 3538947, 'CARTA80', 'Carta patinata 80 g', 'RS', 100, 20, 2000, '2026-05-15', 'IE-001', 'CB0301010001', 'OK'),
 (4001, 2, 3538947, 'TRASP',   'Trasporto',           'NR',   1, 1000, 1000, '2026-05-15', 'IE-001', 'CB0301010001', '');

-- ---------------------------------------------------------------- MINERA_Net (US)
INSERT INTO MINERA_Net.MA_Jobs (Job, Description, Disabled, InHouse) VALUES
 ('US-001', 'Cava nord', '0', '0'),
 ('US-002', 'Cava sud', '0', '1');

INSERT INTO MINERA_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName, Address, City, ZipCode, County, TaxIdNumber, FiscalCode) VALUES
 (3211264, '10001', 'Edilizia Campidano S.r.l.',         'Via Cagliari 5',    'Sanluri',   '09025', 'SU', '06789010921', '06789010921'),
 (3211264, '10002', 'Cooperativa Marmi Sardi',           'Località Is Arenas','Orosei',    '08028', 'NU', '07890120911', '07890120911'),
 (3211265, '20001', 'Trasporti Isola S.r.l.',            'Via Sassari 80',    'Oristano',  '09170', 'OR', '08901230951', '08901230951'),
 (3211265, '20002', 'Officina Meccanica Sulcis',         'Via Iglesias 14',   'Carbonia',  '09013', 'SU', '09012340921', '09012340921'),
 (3211265, '20003', 'Assicurazioni Mediterranea S.p.A.', 'Viale Trieste 50',  'Cagliari',  '09123', 'CA', '05678900921', '05678900921');

-- Counter of the delivery notes posted by "Crea movimenti Sardinia".
INSERT INTO MINERA_Net.MA_NonFiscalNumbers (CodeType, BalanceYear, LastDocNo) VALUES
 (3735558, 2026, 1), (3735558, 2027, 1);

-- ---------------------------------------------------------------- PBM_Net (PB)
INSERT INTO PBM_Net.MA_Jobs (Job, Description, Disabled, InHouse) VALUES
 ('PB-001', 'Stampa periodici', '0', '1');

INSERT INTO PBM_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName, Address, City, ZipCode, County, TaxIdNumber, FiscalCode) VALUES
 (3211264, '10001',  'Tipografia Moderna S.r.l.',         'Via Roma 10',       'Cagliari', '09124', 'CA', '01122330921', '01122330921'),
 (3211264, '10002',  'Editrice Nuraghe',                  'Via Nuoro 7',       'Nuoro',    '08100', 'NU', '02233440911', '02233440911'),
 (3211265, '20001',  'Cartiera Sarda S.p.A.',             'Zona Industriale',  'Macchiareddu', '09032', 'CA', '03456780921', '03456780921'),
 (3211265, '20002',  'Servizi Pulizie Sud',               'Via Is Mirrionis 9','Cagliari', '09121', 'CA', '03344550921', '03344550921'),
 (3211265, '20003',  'Assicurazioni Mediterranea S.p.A.', 'Viale Trieste 50',  'Cagliari', '09123', 'CA', '05678900921', '05678900921'),
 (3211265, 'MP0007', 'Corriere Rapido',                   'Via Olbia 3',       'Olbia',    '07026', 'SS', '04455660901', '04455660901'),
 (3211265, 'MP0012', 'Logistica Golfo',                   'Via Porto 1',       'Golfo Aranci', '07020', 'SS', '05566770901', '05566770901');

-- Opening (5505024) and closing (5505025) installments of the MP suppliers on 1/12/2026,
-- checked by "Controllo partite" against the refunds file (SeC_Pagamenti).
INSERT INTO PBM_Net.MA_PyblsRcvbls (PymtSchedId, LogNo, CustSuppType, CustSupp, Payment, InstallmStartDate, DocNo, DocumentDate, TotalAmount, JournalEntryId, Description, CRRefType, CRRefId) VALUES
 (3001, 1, 3211265, 'MP0007', 'BON', '2026-12-01', '26-00001', '2026-12-01', 150, 0, 'Incasso da Corriere Rapido', 27066418, 0),
 (3002, 2, 3211265, 'MP0012', 'BON', '2026-12-01', '26-00001', '2026-12-01',  80, 0, 'Incasso da Logistica Golfo', 27066418, 0);
INSERT INTO PBM_Net.MA_PyblsRcvblsDetails (PymtSchedId, InstallmentNo, InstallmentType, CustSuppType, CustSupp, JournalEntryId, OpeningDate, InstallmentDate, ClosingType, PaymentTerm, DebitCreditSign, Amount, PayableAmountInBaseCurr) VALUES
 (3001, 1, 5505024, 3211265, 'MP0007', 0, '2026-12-01', '2026-12-01', 6946816, 2686982, 4980737, 150, 150),
 (3002, 1, 5505025, 3211265, 'MP0012', 0, '2026-12-01', '2026-12-01', 6946816, 2686982, 4980737,  80,  80);

-- ---------------------------------------------------------------- balance-sheet accounts
-- BalanceSheet '1' marks the accounts of the balance sheet (stato patrimoniale), which
-- "Importa conti stato patrimoniale" copies into BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale;
-- costs (CB) and revenues (RV) stay '0'.
ALTER TABLE Briririo_Net.MA_ChartOfAccounts ADD BalanceSheet CHAR(1) NOT NULL DEFAULT '0';
ALTER TABLE MINERA_Net.MA_ChartOfAccounts ADD BalanceSheet CHAR(1) NOT NULL DEFAULT '0';
ALTER TABLE PBM_Net.MA_ChartOfAccounts ADD BalanceSheet CHAR(1) NOT NULL DEFAULT '0';
UPDATE Briririo_Net.MA_ChartOfAccounts SET BalanceSheet = '1' WHERE Account NOT LIKE 'CB%' AND Account NOT LIKE 'RV%';
UPDATE MINERA_Net.MA_ChartOfAccounts SET BalanceSheet = '1' WHERE Account NOT LIKE 'CB%' AND Account NOT LIKE 'RV%';
UPDATE PBM_Net.MA_ChartOfAccounts SET BalanceSheet = '1' WHERE Account NOT LIKE 'CB%' AND Account NOT LIKE 'RV%';
-- A customer of Briririo whose fiscal code differs from its VAT number (a sole trader), so the
-- contract card can be checked to show each under its own label.
INSERT INTO Briririo_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName, Address, City, ZipCode, County, TaxIdNumber, FiscalCode) VALUES
 (3211264, '10003', 'Studio Tecnico Rossi Mario', 'Via Garibaldi 1', 'Cagliari', '09124', 'CA', '01987650921', 'RSSMRA70A01B354K');
