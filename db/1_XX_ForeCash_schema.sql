-- XX_ForeCash: the program's own database (stands in for the SQL Server database named by the
-- INI key DATABASE/DataBase). Tables and columns are the ones the code in src/ names.
-- Conventions: company code VARCHAR(2); money DECIMAL(18,2); yyyyMM periods INT; FixDate is the
-- DATETIME key of an extraction snapshot; flags TINYINT(1) (BIT(1) only where VB compares the
-- value with True); identity columns AUTO_INCREMENT.
-- The XX_ (working), ZZ_ (archive) and SZ_ (published) families are copied with
-- INSERT ... SELECT *, so each family shares one column order (ZZ_/SZ_ are made LIKE XX_).
SET NAMES utf8mb4;
CREATE DATABASE IF NOT EXISTS XX_ForeCash;
USE XX_ForeCash;

-- ---------------------------------------------------------------- base tables (AA_)
CREATE TABLE AA_Parametri (
  Id          INT NOT NULL PRIMARY KEY,        -- 1 year, 2 last closed month, 3 current month,
  Descrizione VARCHAR(100) NOT NULL DEFAULT '', -- 12/13/14 the same for the published copy,
  Valore      VARCHAR(255) NOT NULL DEFAULT ''  -- 17 SQL list of excluded companies
);

CREATE TABLE AA_Aziende (
  Codice       VARCHAR(2) NOT NULL PRIMARY KEY,
  Descrizione  VARCHAR(100) NOT NULL DEFAULT '',
  RagSociale   VARCHAR(128) NOT NULL DEFAULT '',
  DatabaseName VARCHAR(128) NOT NULL DEFAULT '',  -- ERP company database
  BC           INT NOT NULL DEFAULT 0,            -- 1 = bank movements can be reclassified
  Docuware     INT NOT NULL DEFAULT 0,
  Logo         LONGBLOB NULL
);

CREATE TABLE AA_Tbl_TipiUtente (
  Tipo        INT NOT NULL PRIMARY KEY,
  Descrizione VARCHAR(50) NOT NULL DEFAULT ''
);

CREATE TABLE AA_Uffici (
  Ufficio VARCHAR(30) NOT NULL PRIMARY KEY,
  Mail    VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE AA_Utenti (
  Codice              VARCHAR(10) NOT NULL PRIMARY KEY,
  Nome                VARCHAR(40) NOT NULL DEFAULT '',
  TipoUtente          INT NOT NULL DEFAULT 1,
  AziendeOrdini       VARCHAR(100) NOT NULL DEFAULT '',
  PassWord            VARCHAR(32) NOT NULL DEFAULT '',   -- lowercase hex MD5
  DataScadenzaPW      DATETIME NULL,
  UltimoAggiornamento DATETIME NULL,
  Abilitazioni        VARCHAR(20) NOT NULL DEFAULT '000000000',
  Autorizzazioni      INT NOT NULL DEFAULT 0,
  InputExtraCF        TINYINT(1) NOT NULL DEFAULT 0,
  AreaScadenze        VARCHAR(30) NOT NULL DEFAULT '',
  ReadOnlyScadenze    BIT(1) NOT NULL DEFAULT b'0'      -- read back as Boolean (FrmUtenti: = True)
);

CREATE TABLE AA_Commesse (            -- INSERT ... Values(?, ?, ?, ?, ?): keep the order
  Azienda     VARCHAR(2) NOT NULL,
  Commessa    VARCHAR(10) NOT NULL,
  Descrizione VARCHAR(128) NOT NULL DEFAULT '',
  Disattivata TINYINT(1) NOT NULL DEFAULT 0,
  InHouse     TINYINT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (Azienda, Commessa)
);

CREATE TABLE AA_PdC (                  -- only these two columns: it is joined beside tables
  PdC              VARCHAR(20) NOT NULL PRIMARY KEY,   -- read with unqualified names
  DescrizioneConto VARCHAR(255) NOT NULL DEFAULT ''
);

-- AssociaConti: the cash-flow group and row of each account, and which accounts are banks (FrmImporta).
CREATE TABLE AA_AssociaConti (
  PdC    VARCHAR(20) NOT NULL PRIMARY KEY,
  Gruppo VARCHAR(10) NOT NULL DEFAULT '',
  Riga   INT NOT NULL DEFAULT 0,
  Banca  TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE AA_Fidi (                 -- ordinals fixed: Gennaio..Dicembre at 2..13, Anno at 14
  Azienda   VARCHAR(2) NOT NULL,
  PdC       VARCHAR(20) NOT NULL,
  Gennaio   DECIMAL(18,2) NOT NULL DEFAULT 0,
  Febbraio  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Marzo     DECIMAL(18,2) NOT NULL DEFAULT 0,
  Aprile    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Maggio    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Giugno    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Luglio    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Agosto    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Settembre DECIMAL(18,2) NOT NULL DEFAULT 0,
  Ottobre   DECIMAL(18,2) NOT NULL DEFAULT 0,
  Novembre  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Dicembre  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Anno      INT NOT NULL,
  PRIMARY KEY (Azienda, PdC, Anno)
);

CREATE TABLE AA_Acconti (              -- ordinals fixed: 0 Azienda, 1 Gruppo, 2 Commessa,
  Azienda       VARCHAR(2) NOT NULL,   -- 4 PrevistoSaldo, 10 IdAcconto (FrmAcconti)
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  PrevistoSaldo INT NOT NULL DEFAULT 0,                 -- yyyyMM
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Riga          INT NOT NULL DEFAULT 0,
  IdPartita     INT NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  IdAcconto     INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);


CREATE TABLE AA_RegFineMese (          -- ordinals fixed: 0 Azienda, 1 Gruppo, 2 Commessa,
  Azienda       VARCHAR(2) NOT NULL,   -- 4 PrevistoSaldo, 10 Id (FrmRegFineMese); XX_RegFineMese
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',   -- is these columns plus FixDate
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  PrevistoSaldo INT NOT NULL DEFAULT 0,
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Riga          INT NOT NULL DEFAULT 0,
  IdPartita     INT NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  Id            INT NOT NULL AUTO_INCREMENT PRIMARY KEY
);

CREATE TABLE AA_BudgetAFinire (        -- ordinal 0 must be Azienda (FrmCashFlow.ImpostaGriglia SubItems(1))
  Azienda  VARCHAR(2) NOT NULL,
  Commessa VARCHAR(10) NOT NULL DEFAULT '',
  PdC      VARCHAR(20) NOT NULL DEFAULT '',
  Riga     INT NOT NULL DEFAULT 0,
  Importo  DECIMAL(18,2) NOT NULL DEFAULT 0
);

CREATE TABLE AA_Saldi1_1 (             -- bank balances at 1 January
  Azienda VARCHAR(2) NOT NULL,
  PdC     VARCHAR(20) NOT NULL DEFAULT '',
  Saldo   DECIMAL(18,2) NOT NULL DEFAULT 0
);
CREATE TABLE AA_Saldi1_1_2018 LIKE AA_Saldi1_1;

CREATE TABLE AA_Queries (
  Id          INT NOT NULL PRIMARY KEY,
  Descrizione VARCHAR(100) NOT NULL DEFAULT '',
  Query       LONGTEXT NOT NULL
);

-- ---------------------------------------------------------------- snapshot families
CREATE TABLE XX_Actual (               -- journal lines of the closed months
  Azienda     VARCHAR(2) NOT NULL,
  IdMov       INT NOT NULL DEFAULT 0,      -- journal entry id
  RigaMov     INT NOT NULL DEFAULT 0,      -- line of the entry
  IdRec       INT NOT NULL DEFAULT 0,      -- BC_MovimentiBanca.Id
  DataReg     DATETIME NULL,
  AnnoFin     INT NOT NULL DEFAULT 0,
  MeseFin     INT NOT NULL DEFAULT 0,
  PdC         VARCHAR(20) NOT NULL DEFAULT '',
  Descri      VARCHAR(255) NOT NULL DEFAULT '',
  Commessa    VARCHAR(10) NOT NULL DEFAULT '',
  Gruppo      VARCHAR(10) NOT NULL DEFAULT '',
  Riga        INT NOT NULL DEFAULT 0,      -- cash-flow grid row
  CliFor      VARCHAR(12) NOT NULL DEFAULT '',
  RagSoCliFor VARCHAR(128) NOT NULL DEFAULT '',
  PercIVA     DECIMAL(5,2) NOT NULL DEFAULT 0,
  Importo     DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate     DATETIME NOT NULL
);
CREATE TABLE XX_Actual_Fittizie LIKE XX_Actual;

CREATE TABLE XX_BCORettificato_New (   -- adjusted budget
  Azienda      VARCHAR(2) NOT NULL,
  NProg        INT NOT NULL DEFAULT 0,
  IdMov        INT NOT NULL DEFAULT 0,
  PdC          VARCHAR(20) NOT NULL DEFAULT '',
  Commessa     VARCHAR(10) NOT NULL DEFAULT '',
  Gruppo       VARCHAR(10) NULL DEFAULT '',
  Riga         INT NULL DEFAULT 0,
  AnnoFin      INT NOT NULL DEFAULT 0,
  MeseFin      INT NOT NULL DEFAULT 0,
  MeseComp     INT NOT NULL DEFAULT 0,
  Importo      DECIMAL(18,2) NOT NULL DEFAULT 0,    -- budget as loaded
  NuovoImporto DECIMAL(18,2) NOT NULL DEFAULT 0,    -- adjusted budget (net of VAT)
  PercIVA      DECIMAL(5,2) NOT NULL DEFAULT 0,
  FixDate      DATETIME NOT NULL
);

CREATE TABLE XX_BilanciPerCommesse (   -- only FixDate is named by the code
  Azienda  VARCHAR(2) NOT NULL,
  Commessa VARCHAR(10) NOT NULL DEFAULT '',
  PdC      VARCHAR(20) NOT NULL DEFAULT '',
  Anno     INT NOT NULL DEFAULT 0,
  Importo  DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate  DATETIME NOT NULL
);

CREATE TABLE XX_Fidi (                 -- AA_Fidi plus FixDate
  Azienda   VARCHAR(2) NOT NULL,
  PdC       VARCHAR(20) NOT NULL,
  Gennaio   DECIMAL(18,2) NOT NULL DEFAULT 0,
  Febbraio  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Marzo     DECIMAL(18,2) NOT NULL DEFAULT 0,
  Aprile    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Maggio    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Giugno    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Luglio    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Agosto    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Settembre DECIMAL(18,2) NOT NULL DEFAULT 0,
  Ottobre   DECIMAL(18,2) NOT NULL DEFAULT 0,
  Novembre  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Dicembre  DECIMAL(18,2) NOT NULL DEFAULT 0,
  Anno      INT NOT NULL DEFAULT 0,
  FixDate   DATETIME NOT NULL
);

CREATE TABLE XX_IVA (                  -- VAT per month, negative = to pay
  Azienda  VARCHAR(2) NOT NULL,
  Commessa VARCHAR(10) NOT NULL DEFAULT '',
  Riga     INT NOT NULL DEFAULT 0,
  AnnoFin  INT NOT NULL DEFAULT 0,
  MeseFin  INT NOT NULL DEFAULT 0,
  IVA      DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate  DATETIME NOT NULL
);

CREATE TABLE XX_Partite (              -- open items; NRec (ordinal 10) is the identity that the
  Azienda       VARCHAR(2) NOT NULL,   -- restore's column list and FrmCashFlow's copy skip
  IdPartite     INT NOT NULL DEFAULT 0,
  NMov          INT NOT NULL DEFAULT 0,
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  Scadenza      DATETIME NULL,
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',
  Riga          INT NOT NULL DEFAULT 0,
  FixDate       DATETIME NOT NULL,
  NRec          INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  DtaDocumento  DATETIME NULL,
  TotalePartita DECIMAL(18,2) NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  Bloccata      TINYINT(1) NOT NULL DEFAULT 0,
  TBModified    DATETIME NULL
);

CREATE TABLE XX_PartiteAcconti (       -- the 15 columns of the restore list, in its order
  Azienda       VARCHAR(2) NOT NULL,
  IdPartite     INT NOT NULL DEFAULT 0,
  NMov          INT NOT NULL DEFAULT 0,
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  Scadenza      DATETIME NULL,
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',
  Riga          INT NOT NULL DEFAULT 0,
  FixDate       DATETIME NOT NULL,
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  DtaDocumento  DATETIME NULL,
  TotalePartita DECIMAL(18,2) NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  Bloccata      TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE XX_PrevisionaliExtra (    -- 27 columns written by INSERT ... VALUES and read by
  Id     INT NOT NULL,                 -- ordinal: Id = Grd2 row (1..8), 24 months, text, date
  Mese01 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese02 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese03 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese04 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese05 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese06 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese07 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese08 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese09 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese10 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese11 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese12 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese13 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese14 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese15 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese16 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese17 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese18 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese19 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese20 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese21 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese22 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Mese23 DECIMAL(18,2) NOT NULL DEFAULT 0, Mese24 DECIMAL(18,2) NOT NULL DEFAULT 0,
  Descrizione VARCHAR(255) NOT NULL DEFAULT '',
  FixDate     DATETIME NOT NULL
);

CREATE TABLE XX_RegFineMese (          -- AA_RegFineMese.* plus FixDate (FrmRegFineMese)
  Azienda       VARCHAR(2) NOT NULL,
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  PrevistoSaldo INT NOT NULL DEFAULT 0,
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Riga          INT NOT NULL DEFAULT 0,
  IdPartita     INT NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  Id            INT NOT NULL DEFAULT 0,
  FixDate       DATETIME NOT NULL
);

CREATE TABLE XX_SaldiBanca (           -- only FixDate is named by the code
  Azienda          VARCHAR(2) NOT NULL,
  PdC              VARCHAR(20) NOT NULL DEFAULT '',
  DescrizioneConto VARCHAR(255) NOT NULL DEFAULT '',
  Saldo            DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate          DATETIME NOT NULL
);

CREATE TABLE XX_SaldiBancaMese (       -- bank balance per account and month
  Azienda          VARCHAR(2) NOT NULL,
  PdC              VARCHAR(20) NOT NULL DEFAULT '',
  DescrizioneConto VARCHAR(255) NOT NULL DEFAULT '',
  Mese             INT NOT NULL DEFAULT 0,
  Saldo            DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate          DATETIME NOT NULL
);

CREATE TABLE XX_SaldiBancaMese_Fittizie (
  Azienda VARCHAR(2) NOT NULL,
  PdC     VARCHAR(20) NOT NULL DEFAULT '',
  Mese    INT NOT NULL DEFAULT 0,
  Saldo   DECIMAL(18,2) NOT NULL DEFAULT 0,
  FixDate DATETIME NOT NULL
);

CREATE TABLE XX_SaldiBanca_3112 (      -- year-end bank balances (not part of the families)
  Azienda     VARCHAR(2) NOT NULL,
  PdC         VARCHAR(20) NOT NULL DEFAULT '',
  BalanceYear INT NOT NULL DEFAULT 0,
  Saldo       DECIMAL(18,2) NOT NULL DEFAULT 0
);

-- Archive (ZZ_) and published (SZ_) copies: same columns in the same order.
CREATE TABLE ZZ_Actual LIKE XX_Actual;
CREATE TABLE ZZ_Actual_Fittizie LIKE XX_Actual_Fittizie;
CREATE TABLE ZZ_BCORettificato_New LIKE XX_BCORettificato_New;
CREATE TABLE ZZ_BilanciPerCommesse LIKE XX_BilanciPerCommesse;
CREATE TABLE ZZ_Fidi LIKE XX_Fidi;
CREATE TABLE ZZ_IVA LIKE XX_IVA;
CREATE TABLE ZZ_PartiteAcconti LIKE XX_PartiteAcconti;
CREATE TABLE ZZ_PrevisionaliExtra LIKE XX_PrevisionaliExtra;
CREATE TABLE ZZ_RegFineMese LIKE XX_RegFineMese;
CREATE TABLE ZZ_SaldiBanca LIKE XX_SaldiBanca;
CREATE TABLE ZZ_SaldiBancaMese LIKE XX_SaldiBancaMese;
CREATE TABLE ZZ_SaldiBancaMese_Fittizie LIKE XX_SaldiBancaMese_Fittizie;

CREATE TABLE ZZ_Partite (              -- XX_Partite's order; IdPrimaNota in NMov's place and
  Azienda       VARCHAR(2) NOT NULL,   -- NRec a plain number (it is copied from XX_Partite)
  IdPartite     INT NOT NULL DEFAULT 0,
  IdPrimaNota   INT NOT NULL DEFAULT 0,
  CliFor        VARCHAR(12) NOT NULL DEFAULT '',
  Commessa      VARCHAR(10) NOT NULL DEFAULT '',
  Scadenza      DATETIME NULL,
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  Gruppo        VARCHAR(10) NOT NULL DEFAULT '',
  Riga          INT NOT NULL DEFAULT 0,
  FixDate       DATETIME NOT NULL,
  NRec          INT NOT NULL DEFAULT 0,
  RagSoCliFor   VARCHAR(128) NOT NULL DEFAULT '',
  DtaDocumento  DATETIME NULL,
  TotalePartita DECIMAL(18,2) NOT NULL DEFAULT 0,
  Note          VARCHAR(255) NOT NULL DEFAULT '',
  Bloccata      TINYINT(1) NOT NULL DEFAULT 0,
  TBModified    DATETIME NULL,
  KEY (NRec)
);

CREATE TABLE ZZ_Periodi (              -- Insert INTO ZZ_Periodi Values(...): keep the order
  FixDate          DATETIME NOT NULL PRIMARY KEY,
  MeseCorrente     INT NOT NULL DEFAULT 0,
  UltimoMeseChiuso INT NOT NULL DEFAULT 0,
  AnnoCorrente     INT NOT NULL DEFAULT 0,
  Descrizione      VARCHAR(255) NOT NULL DEFAULT '',
  Stato            INT NOT NULL DEFAULT 0
);

CREATE TABLE SZ_Actual LIKE XX_Actual;
CREATE TABLE SZ_Actual_Fittizie LIKE XX_Actual_Fittizie;
CREATE TABLE SZ_BCORettificato_New LIKE XX_BCORettificato_New;
CREATE TABLE SZ_BilanciPerCommesse LIKE XX_BilanciPerCommesse;
CREATE TABLE SZ_Fidi LIKE XX_Fidi;
CREATE TABLE SZ_IVA LIKE XX_IVA;
CREATE TABLE SZ_Partite LIKE XX_Partite;
CREATE TABLE SZ_PartiteAcconti LIKE XX_PartiteAcconti;
CREATE TABLE SZ_PrevisionaliExtra LIKE XX_PrevisionaliExtra;
CREATE TABLE SZ_RegFineMese LIKE XX_RegFineMese;
CREATE TABLE SZ_SaldiBanca LIKE XX_SaldiBanca;
CREATE TABLE SZ_SaldiBancaMese LIKE XX_SaldiBancaMese;
CREATE TABLE SZ_SaldiBancaMese_Fittizie LIKE XX_SaldiBancaMese_Fittizie;

-- ---------------------------------------------------------------- bank, budget, documents
CREATE TABLE BC_MovimentiBanca (
  Id          INT NOT NULL PRIMARY KEY,
  Azienda     VARCHAR(2) NOT NULL DEFAULT '',
  Data        DATETIME NULL,
  Descrizione VARCHAR(255) NOT NULL DEFAULT '',
  Importo     DECIMAL(18,2) NOT NULL DEFAULT 0,
  Riga        INT NOT NULL DEFAULT 0
);

CREATE TABLE BCO_PNotaRGenRisc (       -- deferrals generated from a journal line
  Azienda       VARCHAR(2) NOT NULL,
  IdPNota       INT NOT NULL DEFAULT 0,
  Riga          INT NOT NULL DEFAULT 0,
  Conto         VARCHAR(20) NOT NULL DEFAULT '',
  DtaComp       DATETIME NULL,
  DataInizioGod DATETIME NULL,
  DataFineGod   DATETIME NULL,
  Importo       DECIMAL(18,2) NOT NULL DEFAULT 0,
  TotRatRisc    DECIMAL(18,2) NOT NULL DEFAULT 0,
  Stato         VARCHAR(2) NOT NULL DEFAULT '',
  PRIMARY KEY (Azienda, IdPNota, Riga)
);

CREATE TABLE BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (
  Id_Az     VARCHAR(2) NOT NULL,
  Conto     VARCHAR(20) NOT NULL,
  RigaDare  INT NOT NULL DEFAULT 0,
  RigaAvere INT NOT NULL DEFAULT 0,
  PRIMARY KEY (Id_Az, Conto)
);

CREATE TABLE BCo_BudgetRD (
  Azienda          VARCHAR(2) NOT NULL,
  PdC              VARCHAR(20) NOT NULL,
  Commessa         VARCHAR(10) NOT NULL,
  Anno             INT NOT NULL,
  ImportoBGTInizio DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (Azienda, PdC, Commessa, Anno)
);

CREATE TABLE CC_Archivio_Autorizzazioni (
  Azienda         VARCHAR(2) NOT NULL,
  IdOfferta       INT NOT NULL,
  Riga            INT NOT NULL,
  DtaApprovazione DATETIME NULL,
  PRIMARY KEY (Azienda, IdOfferta, Riga)
);

CREATE TABLE CC_BudgetStorico_CC (     -- Insert into ... Values(?, ?, 0): keep the order
  Commessa      VARCHAR(10) NOT NULL,
  CentroDiCosto VARCHAR(8) NOT NULL,
  Budget        DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (Commessa, CentroDiCosto)
);
CREATE TABLE CC_BudgetStorico_IE LIKE CC_BudgetStorico_CC;

CREATE TABLE DW_Documenti (            -- documents archived in DocuWare
  Id             INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Barcode        VARCHAR(30) NOT NULL DEFAULT '',   -- first two characters = company
  CliFor         VARCHAR(12) NOT NULL DEFAULT '',
  TipoDocumento  VARCHAR(50) NOT NULL DEFAULT '',
  Numero         VARCHAR(20) NOT NULL DEFAULT '',
  Data           DATETIME NULL,
  Protocollo     VARCHAR(20) NOT NULL DEFAULT '',
  DataProtocollo DATETIME NULL,
  CodDocumento   VARCHAR(3) NOT NULL DEFAULT '',    -- FTA FTE FNS APP AUT ORD
  RIF_PAGAMENTO  VARCHAR(20) NOT NULL DEFAULT '',
  Fascicolo      VARCHAR(20) NOT NULL DEFAULT '',
  Stato_DW       VARCHAR(20) NOT NULL DEFAULT '',
  IdDoc          INT NOT NULL DEFAULT 0
);

CREATE TABLE Tab_Descrizioni (         -- six columns copied by position into six text boxes
  Descrizione VARCHAR(100) NOT NULL DEFAULT '',
  Testo1      VARCHAR(100) NOT NULL DEFAULT '',
  Testo2      VARCHAR(100) NOT NULL DEFAULT '',
  Testo3      VARCHAR(100) NOT NULL DEFAULT '',
  Testo4      VARCHAR(100) NOT NULL DEFAULT '',
  Testo5      VARCHAR(100) NOT NULL DEFAULT ''
);

-- ---------------------------------------------------------------- deadlines (SC_)
CREATE TABLE SC_TipoContratto (
  CodiceTipoContratto INT NOT NULL PRIMARY KEY,   -- Max + 1
  Descrizione         VARCHAR(255) NOT NULL DEFAULT '',
  Assicurazione       TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE SC_TipoContrattoDettagli (   -- template of the detail lines of a contract type
  CodiceContratto INT NOT NULL,
  Riga            INT NOT NULL,
  Descrizione     VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (CodiceContratto, Riga)
);

CREATE TABLE SC_Scadenze (
  Codice                 INT NOT NULL PRIMARY KEY,   -- Max + 1
  Azienda                VARCHAR(2) NOT NULL DEFAULT '',
  TipoContratto          INT NOT NULL DEFAULT 0,
  Scadenza               DATETIME NOT NULL DEFAULT '1900-01-01',  -- 1900-01-01 = no date
  GG_Preavviso           INT NOT NULL DEFAULT 0,
  CliFor                 VARCHAR(12) NOT NULL DEFAULT '',
  Note                   VARCHAR(4000) NOT NULL DEFAULT '',
  Rinnovato              TINYINT(1) NOT NULL DEFAULT 0,
  ContrattoChiuso        TINYINT(1) NOT NULL DEFAULT 0,
  TipoCliFor             VARCHAR(1) NOT NULL DEFAULT 'C',          -- C customer, F supplier
  RagSocSoggetto         VARCHAR(128) NOT NULL DEFAULT '',
  UfficioCompetente      VARCHAR(30) NOT NULL DEFAULT '',
  DataContratto          DATETIME NULL,
  Oggetto                VARCHAR(60) NOT NULL DEFAULT '',
  NoScadenza             TINYINT(1) NOT NULL DEFAULT 0,            -- tacit renewal
  Importo                DECIMAL(18,2) NOT NULL DEFAULT 0,
  NoteTesoreria          VARCHAR(4000) NOT NULL DEFAULT '',
  NoteTesoreriaTipologia VARCHAR(1) NOT NULL DEFAULT '',
  NoteTesoreriaRamo      VARCHAR(50) NOT NULL DEFAULT '',
  Avviso1                TINYINT(1) NOT NULL DEFAULT 0,
  Avviso2                TINYINT(1) NOT NULL DEFAULT 0,
  Avviso3                TINYINT(1) NOT NULL DEFAULT 0,
  Avviso4                TINYINT(1) NOT NULL DEFAULT 0,
  DtaUltimoInvioMail     DATETIME NULL
);

CREATE TABLE SC_ScadenzeDettagli (
  CodiceScadenze INT NOT NULL,
  Riga           INT NOT NULL,
  Descrizione    VARCHAR(255) NOT NULL DEFAULT '',
  Valore         VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (CodiceScadenze, Riga)
);

CREATE TABLE SC_ScadenzePDF (
  CodiceScadenze INT NOT NULL,
  NFile          INT NOT NULL,          -- Max + 1 within the contract
  PDF            LONGBLOB NULL,
  Descrizione    VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (CodiceScadenze, NFile)
);

CREATE TABLE SC_TipologiaPolizze (
  Codice      VARCHAR(1) NOT NULL PRIMARY KEY,
  Descrizione VARCHAR(50) NOT NULL DEFAULT '',
  Sequenza    INT NOT NULL DEFAULT 0
);

CREATE TABLE SC_RamiAssicurazioni (
  Tipologia VARCHAR(1) NOT NULL,
  Ramo      VARCHAR(50) NOT NULL,
  PRIMARY KEY (Tipologia, Ramo)
);

CREATE TABLE SC_Mail (                 -- Insert INTO SC_Mail Values(Codice, 'office', n)
  Codice            INT NOT NULL,
  UfficioCompetente VARCHAR(40) NOT NULL DEFAULT '',
  Avviso            INT NOT NULL DEFAULT 0
);

CREATE TABLE SC_Uffici (               -- mail recipients per notice office, ';'-separated
  Ufficio VARCHAR(40) NOT NULL PRIMARY KEY,
  Mail_TO VARCHAR(500) NOT NULL DEFAULT '',
  Mail_CC VARCHAR(500) NOT NULL DEFAULT ''
);

CREATE TABLE SC_UltimoControlloScadenze (
  Id               INT NOT NULL PRIMARY KEY,
  UltimaEsecuzione DATETIME NULL
);

CREATE TABLE SC_LockControlloScadenze (   -- the flag must be the second column
  Id      INT NOT NULL PRIMARY KEY,
  InCorso INT NOT NULL DEFAULT 0
);

-- ---------------------------------------------------------------- Sardinia / payments (SeC_)
CREATE TABLE SeC_Scratch (             -- staging rows from the delivery Excel file
  `User`    VARCHAR(50) NOT NULL DEFAULT '',
  Ordine    VARCHAR(50) NOT NULL DEFAULT '',
  Fornitore VARCHAR(100) NOT NULL DEFAULT '',
  Data      DATETIME NULL,
  Importo   DECIMAL(18,2) NOT NULL DEFAULT 0,
  Banca     VARCHAR(50) NOT NULL DEFAULT '',
  Cliente   VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE SeC_Pagamenti (           -- refunds per supplier mail, from Excel
  Fornitore VARCHAR(100) NOT NULL PRIMARY KEY,
  Id        INT NOT NULL DEFAULT 0,
  Importo   DECIMAL(18,2) NOT NULL DEFAULT 0
);

CREATE TABLE SeC_Suppliers (
  SupplierId   INT NOT NULL PRIMARY KEY,   -- = last four digits of the ERP code MPnnnn
  SupplierMail VARCHAR(100) NOT NULL DEFAULT ''
);
