-- XX_ForeCash: the rows the jobs need, plus a small demo data set. Loaded after the schema.
-- Demo: three companies (IE Briririo_Net, US MINERA_Net, PB PBM_Net), year 2026 with January to
-- March closed (parameters 1-3), one extraction (FixDate 2026-04-02 09:30) in the working XX_
-- tables and an older one (2026-03-03 09:30, January-February closed) in the ZZ_ archive.
-- Amounts are round so the grid can be checked by hand: receipts positive, payments negative.
SET NAMES utf8mb4;
USE XX_ForeCash;

-- ---------------------------------------------------------------- parameters, companies, users
INSERT INTO AA_Parametri (Id, Descrizione, Valore) VALUES
 (1,  'Anno corrente', '2026'),
 (2,  'Ultimo mese chiuso (actual)', '3'),
 (3,  'Mese corrente', '3'),
 (12, 'Anno corrente (pubblicato)', '2026'),
 (13, 'Ultimo mese chiuso (pubblicato)', '3'),
 (14, 'Mese corrente (pubblicato)', '3'),
 (17, 'Aziende escluse dai totali di gruppo (elenco SQL)', '''''');

INSERT INTO AA_Aziende (Codice, Descrizione, RagSociale, DatabaseName, BC, Docuware, Logo) VALUES
 ('IE', 'Briririo', 'Briririo S.r.l.', 'Briririo_Net', 0, 1, 0x89504e470d0a1a0a0000000d4948445200000078000000300802000000550d2984000000844944415478daedd9c10d00100c05d04e673a3b6385924ac8fba99b383c876a44b4ae6ed45a438a031a3468010d1a3468d0a0e515e893f9aae21cd0a04183069dbb808afd5e1da04183060d1a3468d0a041e70716d0a0418306ad1982060d1a3468d0a04183065d0dea73163468d0a0df68861f073468d0021a3468d0a041cb36b4ba50132db1f7826fb2355f0000000049454e44ae426082),
 ('US', 'Minera',   'Minera S.p.A.',   'MINERA_Net',   1, 0, 0x89504e470d0a1a0a0000000d4948445200000078000000300802000000550d2984000000904944415478daedda310e80201004401ec1eb7c98df054b5b15ee24cc66e98cc5741b28e75135a0e53a4d26073468d0021a3468d0a041cb2ad0f7bd34eafba73b0d3468d0a041cf854e84030d1a3468d0a04183060d7a9bc1021a3468d0a073a023ff031a3468d0a04183060d1a74f6039a2f43e3e717b2a0418306bd3cf426010d1ab480060d1a3468d0f21a5a03da01c7a3fe39945f806a0000000049454e44ae426082),
 ('PB', 'PBM',      'PBM S.r.l.',      'PBM_Net',      0, 0, 0x89504e470d0a1a0a0000000d4948445200000078000000300802000000550d2984000000864944415478daedd7c10900210c04408bb01c0bb37bb580fb1c9a8038cbfa933ce613526a6f9ad0b2de90e080060d5a4083060d1a3468b905faef4d153d073468d0a0417f03edfc3f35073468d0a04183060d1a3468078b83053468d0a0339761f452050d1a3468d0a04183060dfa5568070b68d0a0410b68d0021a3468010d5a4067436b4227b81f8f4a1a7e38be0000000049454e44ae426082);

INSERT INTO AA_Tbl_TipiUtente (Tipo, Descrizione) VALUES
 (0, 'Amministratore'), (1, 'Utente'), (2, 'Utente limitato'), (3, 'Direzione');

INSERT INTO AA_Uffici (Ufficio, Mail) VALUES
 ('ACQUISTI', 'acquisti@azienda.example'),
 ('AMMINISTRAZIONE', 'amministrazione@azienda.example'),
 ('LEGALE', 'legale@azienda.example');

-- Passwords are lowercase hex MD5: ADMIN/admin, DEMO/demo.
INSERT INTO AA_Utenti (Codice, Nome, TipoUtente, AziendeOrdini, PassWord, DataScadenzaPW,
  UltimoAggiornamento, Abilitazioni, Autorizzazioni, InputExtraCF, AreaScadenze, ReadOnlyScadenze) VALUES
 ('ADMIN', 'Amministratore', 0, '*', '21232f297a57a5a743894a0e4a801fc3', '2099-12-31',
  '2026-01-01 08:00:00', '111111111', 3, 1, '', b'0'),
 ('DEMO', 'Utente dimostrativo', 2, '''IE''', 'fe01ce2a7fbac8fafaed7c982a04e229', '2099-12-31',
  '2026-01-01 08:00:00', '000000000', 0, 0, 'AMMINISTRAZIONE', b'1');

INSERT INTO AA_Commesse (Azienda, Commessa, Descrizione, Disattivata, InHouse) VALUES
 ('IE', 'IE-001', 'Ristrutturazione sede', 0, 0),
 ('IE', 'IE-002', 'Impianto dismesso', 1, 0),
 ('US', 'US-001', 'Cava nord', 0, 0),
 ('US', 'US-002', 'Cava sud', 0, 1),
 ('PB', 'PB-001', 'Stampa periodici', 0, 1);

INSERT INTO AA_PdC (PdC, DescrizioneConto) VALUES
 ('AC0408010001', 'Banca Intesa c/c'),
 ('AC0408010002', 'Unicredit c/c'),
 ('AC0408010003', 'BPER c/c'),
 ('AC0408020028', 'Finanziamento intragruppo c/c'),
 ('CB0201010001', 'Salari e stipendi'),
 ('CB0301010001', 'Acquisti da fornitori'),
 ('CB0401010001', 'Spese bancarie'),
 ('CB0501010001', 'Assicurazioni'),
 ('PA0301010001', 'Erario c/IVA'),
 ('PA0401010001', 'Debiti v/controllante'),
 ('RV0101010001', 'Ricavi delle vendite'),
 ('RV0102010001', 'Affitti attivi');

-- Credit lines: the same amount every month.
INSERT INTO AA_Fidi VALUES
 ('IE', 'AC0408010001', 20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000, 2025),
 ('US', 'AC0408010002', 30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000, 2025),
 ('IE', 'AC0408010001', 20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000, 2026),
 ('US', 'AC0408010002', 30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000, 2026);

-- Bank balances at 1/1/2026 (and at 31/12/2025 below): 45,000 + 68,000 + 8,500 = 121,500.
INSERT INTO AA_Saldi1_1 (Azienda, PdC, Saldo) VALUES
 ('IE', 'AC0408010001', 45000), ('US', 'AC0408010002', 68000), ('PB', 'AC0408010003', 8500);
INSERT INTO AA_Saldi1_1_2018 (Azienda, PdC, Saldo) VALUES ('IE', 'AC0408010001', 30000);
INSERT INTO XX_SaldiBanca_3112 (Azienda, PdC, BalanceYear, Saldo) VALUES
 ('IE', 'AC0408010001', 2025, 45000), ('US', 'AC0408010002', 2025, 68000), ('PB', 'AC0408010003', 2025, 8500);

-- Advances and month-end entries (input tables).
INSERT INTO AA_Acconti (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note) VALUES
 ('IE', 'CLIENTI', 'IE-001', '10002', 202606, 'Bianchi Edicole S.n.c.', 2000, 2, 501, 'Acconto su fattura 15/2026');
INSERT INTO AA_RegFineMese (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note) VALUES
 ('IE', 'FORNITORI', 'IE-001', '20002', 202604, 'Energia Sud S.r.l.', -1000, 26, 0, 'Bolletta energia marzo da ricevere'),
 ('US', 'IMPOSTE',   'US-001', '',      202605, '',                   -2500, 16, 0, 'Saldo imposte F24');

-- "A finire": budget left beyond the two years shown.
INSERT INTO AA_BudgetAFinire (Azienda, Commessa, PdC, Riga, Importo) VALUES
 ('IE', 'IE-001', 'RV0101010001', 2, 50000),
 ('US', 'US-001', 'CB0201010001', 13, -20000);

-- Query 7: actual months of the grid. One row per grid row (Riga), then GEN..DIC in order.
-- FrmCashFlow replaces, as text: the CONVERT ( DATETIME, '2023-03-29 11:04:00', 102 ) with the
-- chosen FixDate, XX_ with the table prefix, AXXO with the year, 333 with the current month,
-- 'AB' with the company (or Azienda = 'AB' with the exclusion list), and the %%%%%n with the
-- jobs (or it removes each whole "AND ( ... %%%%%3' )" line when no job is chosen).
INSERT INTO AA_Queries (Id, Descrizione, Query) VALUES (7, 'Cashflow: mesi consuntivi', REPLACE(
'SELECT Riga,
SUM(CASE MeseFin WHEN 1 THEN Importo ELSE 0 END) AS GEN,
SUM(CASE MeseFin WHEN 2 THEN Importo ELSE 0 END) AS FEB,
SUM(CASE MeseFin WHEN 3 THEN Importo ELSE 0 END) AS MAR,
SUM(CASE MeseFin WHEN 4 THEN Importo ELSE 0 END) AS APR,
SUM(CASE MeseFin WHEN 5 THEN Importo ELSE 0 END) AS MAG,
SUM(CASE MeseFin WHEN 6 THEN Importo ELSE 0 END) AS GIU,
SUM(CASE MeseFin WHEN 7 THEN Importo ELSE 0 END) AS LUG,
SUM(CASE MeseFin WHEN 8 THEN Importo ELSE 0 END) AS AGO,
SUM(CASE MeseFin WHEN 9 THEN Importo ELSE 0 END) AS [SET],
SUM(CASE MeseFin WHEN 10 THEN Importo ELSE 0 END) AS OTT,
SUM(CASE MeseFin WHEN 11 THEN Importo ELSE 0 END) AS NOV,
SUM(CASE MeseFin WHEN 12 THEN Importo ELSE 0 END) AS DIC
FROM (
SELECT Riga, MeseFin, Importo FROM XX_Actual
WHERE AnnoFin = AXXO AND FixDate = CONVERT ( DATETIME, ''2023-03-29 11:04:00'', 102 ) AND Azienda = ''AB''
AND ( Commessa = ''%%%%%1'' OR Commessa = ''%%%%%2'' OR Commessa = ''%%%%%3'' )
UNION ALL
SELECT Riga, MeseFin, Importo FROM XX_Actual_Fittizie
WHERE AnnoFin = AXXO AND FixDate = CONVERT ( DATETIME, ''2023-03-29 11:04:00'', 102 ) AND Azienda = ''AB''
AND ( Commessa = ''%%%%%1'' OR Commessa = ''%%%%%2'' OR Commessa = ''%%%%%3'' )
UNION ALL
SELECT Riga, RIGHT(PrevistoSaldo, 2) AS MeseFin, Importo FROM XX_RegFineMese
WHERE LEFT(PrevistoSaldo, 4) = AXXO AND RIGHT(PrevistoSaldo, 2) <= 333 AND FixDate = CONVERT ( DATETIME, ''2023-03-29 11:04:00'', 102 ) AND Azienda = ''AB''
AND ( XX_RegFineMese.Commessa = ''%%%%%1'' OR XX_RegFineMese.Commessa = ''%%%%%2'' OR XX_RegFineMese.Commessa = ''%%%%%3'' )
) AS Tbl
GROUP BY Riga', CHAR(10), CONCAT(CHAR(13), CHAR(10))));

-- ---------------------------------------------------------------- working extraction (XX_)
-- Grid rows used: 2 customers, 4 rents, 13 salaries, 16 taxes, 26 suppliers, 40 intragroup loans.
-- Journal lines, January-March. Per month the whole group shows:
--   row 2: 30,000 / 30,000 / 33,000   row 4: 1,500 each   row 13: -13,000 each
--   row 26: - / -2,500 / -5,000 (-4,000 + -1,000 fictitious)   row 40: - / 5,000 / -
-- The IE bank fee of 31/3 (-50) has no grid row (Riga 0) and lists as incomplete.
INSERT INTO XX_Actual (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) VALUES
 ('IE', 101, 1, 0, '2026-01-20', 2026, 1, 'AC0408010001', 'Incasso fattura 1/2026',   'IE-001', 'CLIENTI',   2, '10001', 'Rossi Distribuzione S.r.l.', 0,  10000, '2026-04-02 09:30:00'),
 ('IE', 102, 1, 0, '2026-02-20', 2026, 2, 'AC0408010001', 'Incasso fattura 5/2026',   'IE-001', 'CLIENTI',   2, '10001', 'Rossi Distribuzione S.r.l.', 0,  12000, '2026-04-02 09:30:00'),
 ('IE', 103, 1, 0, '2026-03-20', 2026, 3, 'AC0408010001', 'Incasso fattura 9/2026',   'IE-001', 'CLIENTI',   2, '10002', 'Bianchi Edicole S.n.c.',     0,  11000, '2026-04-02 09:30:00'),
 ('IE', 104, 1, 0, '2026-01-27', 2026, 1, 'AC0408010001', 'Stipendi gennaio',         'IE-001', 'PERSONALE', 13, '',     '',                           0,  -5000, '2026-04-02 09:30:00'),
 ('IE', 105, 1, 0, '2026-02-27', 2026, 2, 'AC0408010001', 'Stipendi febbraio',        'IE-001', 'PERSONALE', 13, '',     '',                           0,  -5000, '2026-04-02 09:30:00'),
 ('IE', 106, 1, 0, '2026-03-27', 2026, 3, 'AC0408010001', 'Stipendi marzo',           'IE-001', 'PERSONALE', 13, '',     '',                           0,  -5000, '2026-04-02 09:30:00'),
 ('IE', 107, 1, 0, '2026-02-15', 2026, 2, 'AC0408010001', 'Pagamento fattura 33',     'IE-001', 'FORNITORI', 26, '20001', 'Cartiera Sarda S.p.A.',      22, -2500, '2026-04-02 09:30:00'),
 ('IE', 108, 1, 0, '2026-03-15', 2026, 3, 'AC0408010001', 'Pagamento fattura 41',     'IE-001', 'FORNITORI', 26, '20001', 'Cartiera Sarda S.p.A.',      22, -4000, '2026-04-02 09:30:00'),
 ('IE', 109, 1, 0, '2026-03-31', 2026, 3, 'AC0408010001', 'Spese tenuta conto',       '',       '',          0, '',      '',                           0,    -50, '2026-04-02 09:30:00'),
 ('US', 201, 1, 9001, '2026-01-25', 2026, 1, 'AC0408010002', 'Incasso cliente gennaio',  'US-001', 'CLIENTI',   2, '10001', 'Edilizia Campidano S.r.l.', 0,  20000, '2026-04-02 09:30:00'),
 ('US', 202, 1, 9002, '2026-02-25', 2026, 2, 'AC0408010002', 'Incasso cliente febbraio', 'US-001', 'CLIENTI',   2, '10001', 'Edilizia Campidano S.r.l.', 0,  18000, '2026-04-02 09:30:00'),
 ('US', 203, 1, 9003, '2026-03-25', 2026, 3, 'AC0408010002', 'Incasso cliente marzo',    'US-001', 'CLIENTI',   2, '10001', 'Edilizia Campidano S.r.l.', 0,  22000, '2026-04-02 09:30:00'),
 ('US', 204, 1, 9004, '2026-01-27', 2026, 1, 'AC0408010002', 'Stipendi gennaio',         'US-001', 'PERSONALE', 13, '',     '',                          0,  -8000, '2026-04-02 09:30:00'),
 ('US', 205, 1, 9005, '2026-02-27', 2026, 2, 'AC0408010002', 'Stipendi febbraio',        'US-001', 'PERSONALE', 13, '',     '',                          0,  -8000, '2026-04-02 09:30:00'),
 ('US', 206, 1, 9006, '2026-03-27', 2026, 3, 'AC0408010002', 'Stipendi marzo',           'US-001', 'PERSONALE', 13, '',     '',                          0,  -8000, '2026-04-02 09:30:00'),
 ('US', 207, 1, 9007, '2026-02-10', 2026, 2, 'AC0408010002', 'Finanziamento da controllante', 'US-001', 'INTERCO', 40, '', '',                      0,   5000, '2026-04-02 09:30:00'),
 ('PB', 301, 1, 0, '2026-01-05', 2026, 1, 'AC0408010003', 'Canone locazione gennaio', 'PB-001', 'LOCAZIONI', 4, '10001', 'Tipografia Moderna S.r.l.',   0,   1500, '2026-04-02 09:30:00'),
 ('PB', 302, 1, 0, '2026-02-05', 2026, 2, 'AC0408010003', 'Canone locazione febbraio','PB-001', 'LOCAZIONI', 4, '10001', 'Tipografia Moderna S.r.l.',   0,   1500, '2026-04-02 09:30:00'),
 ('PB', 303, 1, 0, '2026-03-05', 2026, 3, 'AC0408010003', 'Canone locazione marzo',   'PB-001', 'LOCAZIONI', 4, '10001', 'Tipografia Moderna S.r.l.',   0,   1500, '2026-04-02 09:30:00');

INSERT INTO XX_Actual_Fittizie (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) VALUES
 ('US', 0, 0, 0, '2026-03-31', 2026, 3, 'CB0301010001', 'Stanziamento fatture da ricevere', 'US-001', 'FORNITORI', 26, '20001', 'Trasporti Isola S.r.l.', 0, -1000, '2026-04-02 09:30:00');

-- The US company reclassifies bank movements (AA_Aziende.BC = 1): XX_Actual.IdRec = Id here.
INSERT INTO BC_MovimentiBanca (Id, Azienda, Data, Descrizione, Importo, Riga) VALUES
 (9001, 'US', '2026-01-25', 'Bonifico Edilizia Campidano', 20000, 2),
 (9002, 'US', '2026-02-25', 'Bonifico Edilizia Campidano', 18000, 2),
 (9003, 'US', '2026-03-25', 'Bonifico Edilizia Campidano', 22000, 2),
 (9004, 'US', '2026-01-27', 'Stipendi gennaio',            -8000, 13),
 (9005, 'US', '2026-02-27', 'Stipendi febbraio',           -8000, 13),
 (9006, 'US', '2026-03-27', 'Stipendi marzo',              -8000, 13),
 (9007, 'US', '2026-02-10', 'Finanziamento da controllante', 5000, 40);

-- Bank balances at month end = 1/1 balance + the month's movements:
-- IE 50,000 / 54,500 / 56,450   US 80,000 / 95,000 / 109,000   PB 10,000 / 11,500 / 13,000.
INSERT INTO XX_SaldiBancaMese (Azienda, PdC, DescrizioneConto, Mese, Saldo, FixDate) VALUES
 ('IE', 'AC0408010001', 'Banca Intesa c/c', 1,  50000, '2026-04-02 09:30:00'),
 ('IE', 'AC0408010001', 'Banca Intesa c/c', 2,  54500, '2026-04-02 09:30:00'),
 ('IE', 'AC0408010001', 'Banca Intesa c/c', 3,  56450, '2026-04-02 09:30:00'),
 ('US', 'AC0408010002', 'Unicredit c/c',    1,  80000, '2026-04-02 09:30:00'),
 ('US', 'AC0408010002', 'Unicredit c/c',    2,  95000, '2026-04-02 09:30:00'),
 ('US', 'AC0408010002', 'Unicredit c/c',    3, 109000, '2026-04-02 09:30:00'),
 ('PB', 'AC0408010003', 'BPER c/c',         1,  10000, '2026-04-02 09:30:00'),
 ('PB', 'AC0408010003', 'BPER c/c',         2,  11500, '2026-04-02 09:30:00'),
 ('PB', 'AC0408010003', 'BPER c/c',         3,  13000, '2026-04-02 09:30:00');

INSERT INTO XX_SaldiBanca (Azienda, PdC, DescrizioneConto, Saldo, FixDate) VALUES
 ('IE', 'AC0408010001', 'Banca Intesa c/c',  56450, '2026-04-02 09:30:00'),
 ('US', 'AC0408010002', 'Unicredit c/c',    109000, '2026-04-02 09:30:00'),
 ('PB', 'AC0408010003', 'BPER c/c',          13000, '2026-04-02 09:30:00');

INSERT INTO XX_Fidi (Azienda, PdC, Gennaio, Febbraio, Marzo, Aprile, Maggio, Giugno, Luglio, Agosto, Settembre, Ottobre, Novembre, Dicembre, Anno, FixDate) VALUES
 ('IE', 'AC0408010001', 20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000,20000, 2026, '2026-04-02 09:30:00'),
 ('US', 'AC0408010002', 30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000,30000, 2026, '2026-04-02 09:30:00');

-- Adjusted budget from April: NuovoImporto net, grossed up by PercIVA in the grid
-- (10,000 at 22% = 12,200). 2027 rows feed the 24-month view.
INSERT INTO XX_BCORettificato_New (Azienda, NProg, IdMov, PdC, Commessa, Gruppo, Riga, AnnoFin, MeseFin, MeseComp, Importo, NuovoImporto, PercIVA, FixDate) VALUES
 ('IE', 1, 0, 'RV0101010001', 'IE-001', 'CLIENTI',    2, 2026,  4,  4,  10000,  10000, 22, '2026-04-02 09:30:00'),
 ('IE', 2, 0, 'RV0101010001', 'IE-001', 'CLIENTI',    2, 2026,  6,  6,  10000,  10000, 22, '2026-04-02 09:30:00'),
 ('IE', 3, 0, 'RV0101010001', 'IE-001', 'CLIENTI',    2, 2026,  9,  9,  10000,  10000, 22, '2026-04-02 09:30:00'),
 ('IE', 4, 0, 'CB0201010001', 'IE-001', 'PERSONALE', 13, 2026,  4,  4,  -5000,  -5000,  0, '2026-04-02 09:30:00'),
 ('IE', 5, 0, 'CB0201010001', 'IE-001', 'PERSONALE', 13, 2026,  5,  5,  -5000,  -5000,  0, '2026-04-02 09:30:00'),
 ('IE', 6, 0, 'CB0201010001', 'IE-001', 'PERSONALE', 13, 2026,  6,  6,  -5000,  -5000,  0, '2026-04-02 09:30:00'),
 ('IE', 7, 0, 'RV0101010001', 'IE-001', 'CLIENTI',    2, 2027,  1,  1,  10000,  10000,  0, '2026-04-02 09:30:00'),
 ('US', 1, 0, 'RV0101010001', 'US-001', 'CLIENTI',    2, 2026,  5,  5,  20000,  20000,  0, '2026-04-02 09:30:00'),
 ('US', 2, 0, 'RV0101010001', 'US-001', 'CLIENTI',    2, 2026, 10, 10,  20000,  20000,  0, '2026-04-02 09:30:00'),
 ('US', 3, 0, 'CB0201010001', 'US-001', 'PERSONALE', 13, 2026,  4,  4,  -8000,  -8000,  0, '2026-04-02 09:30:00'),
 ('US', 4, 0, 'CB0201010001', 'US-001', 'PERSONALE', 13, 2026,  7,  7,  -8000,  -8000,  0, '2026-04-02 09:30:00'),
 ('US', 5, 0, 'CB0201010001', 'US-001', 'PERSONALE', 13, 2027,  2,  2,  -8000,  -8000,  0, '2026-04-02 09:30:00'),
 ('PB', 1, 0, 'RV0102010001', 'PB-001', 'LOCAZIONI',  4, 2026,  4,  4,   1500,   1500,  0, '2026-04-02 09:30:00'),
 ('PB', 2, 0, 'RV0102010001', 'PB-001', 'LOCAZIONI',  4, 2026,  5,  5,   1500,   1500,  0, '2026-04-02 09:30:00'),
 ('PB', 3, 0, 'RV0102010001', 'PB-001', 'LOCAZIONI',  4, 2026,  6,  6,   1500,   1500,  0, '2026-04-02 09:30:00');

-- Open items by due date (the blocked one is left out of the grid). NRec is the identity.
INSERT INTO XX_Partite (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified) VALUES
 ('IE', 401, 150, '10001', 'IE-001', '2026-04-30',  6100, 'CLIENTI',    2, '2026-04-02 09:30:00', 'Rossi Distribuzione S.r.l.', '2026-03-31',  6100, 'Fattura 12/2026',        0, '2026-04-01'),
 ('IE', 402, 151, '20001', 'IE-001', '2026-05-31', -2440, 'FORNITORI', 26, '2026-04-02 09:30:00', 'Cartiera Sarda S.p.A.',      '2026-03-25', -2440, 'Fattura fornitore 58',   0, '2026-03-26'),
 ('US', 403, 250, '10001', 'US-001', '2026-04-15', 12200, 'CLIENTI',    2, '2026-04-02 09:30:00', 'Edilizia Campidano S.r.l.',  '2026-03-16', 12200, 'Fattura 21/2026',        0, '2026-03-17'),
 ('US', 404, 251, '20002', 'US-001', '2026-06-30', -1000, 'FORNITORI', 26, '2026-04-02 09:30:00', 'Officina Meccanica Sulcis',  '2026-03-10', -1000, 'Fattura contestata',     1, '2026-03-11'),
 ('US', 405, 252, '20001', 'US-001', '2027-01-31', -3660, 'FORNITORI', 26, '2026-04-02 09:30:00', 'Trasporti Isola S.r.l.',     '2026-03-30', -3660, 'Fattura fornitore 77',   0, '2026-03-31');

-- Open advance invoices: the IE one has its AA_Acconti row, the US one is still to be matched.
INSERT INTO XX_PartiteAcconti (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata) VALUES
 ('IE', 501, 160, '10002', 'IE-001', '2026-06-30', 2000, 'CLIENTI', 2, '2026-04-02 09:30:00', 'Bianchi Edicole S.n.c.',  '2026-03-28', 2000, 'Fattura di acconto 15/2026', 0),
 ('US', 502, 260, '10002', 'US-002', '2026-07-31', 3000, 'CLIENTI', 2, '2026-04-02 09:30:00', 'Cooperativa Marmi Sardi', '2026-03-29', 3000, 'Fattura di acconto 24/2026', 0);

INSERT INTO XX_RegFineMese (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note, Id, FixDate)
 SELECT AA_RegFineMese.*, '2026-04-02 09:30:00' FROM AA_RegFineMese;

-- VAT to pay (negative) by month; PB has a credit that only offsets the group total.
INSERT INTO XX_IVA (Azienda, Commessa, Riga, AnnoFin, MeseFin, IVA, FixDate) VALUES
 ('IE', 'IE-001', 16, 2026, 5, -1200, '2026-04-02 09:30:00'),
 ('US', 'US-001', 16, 2026, 6,  -800, '2026-04-02 09:30:00'),
 ('PB', 'PB-001', 16, 2026, 5,   300, '2026-04-02 09:30:00');

INSERT INTO XX_BilanciPerCommesse (Azienda, Commessa, PdC, Anno, Importo, FixDate) VALUES
 ('IE', 'IE-001', 'RV0101010001', 2026, 33000, '2026-04-02 09:30:00'),
 ('US', 'US-001', 'RV0101010001', 2026, 60000, '2026-04-02 09:30:00'),
 ('PB', 'PB-001', 'RV0102010001', 2026,  4500, '2026-04-02 09:30:00');

-- Extra forecast entries: the eight rows of the lower grid (Mese01..12 = 2026, 13..24 = 2027).
INSERT INTO XX_PrevisionaliExtra (Id, Mese05, Mese07, Descrizione, FixDate) VALUES
 (1, 5000,     0, 'Incasso straordinario cliente', '2026-04-02 09:30:00'),
 (2,    0, -3000, 'Rimborso finanziamento soci',   '2026-04-02 09:30:00'),
 (3, 0, 0, '', '2026-04-02 09:30:00'), (4, 0, 0, '', '2026-04-02 09:30:00'),
 (5, 0, 0, '', '2026-04-02 09:30:00'), (6, 0, 0, '', '2026-04-02 09:30:00'),
 (7, 0, 0, '', '2026-04-02 09:30:00'), (8, 0, 0, '', '2026-04-02 09:30:00');

-- ---------------------------------------------------------------- archived extraction (ZZ_)
-- The previous month's extraction: January-February closed, same forecast.
INSERT INTO ZZ_Periodi (FixDate, MeseCorrente, UltimoMeseChiuso, AnnoCorrente, Descrizione, Stato) VALUES
 ('2026-03-03 09:30:00', 2, 2, 2026, 'Chiusura febbraio 2026', 0);
INSERT INTO ZZ_Actual SELECT Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, '2026-03-03 09:30:00' FROM XX_Actual WHERE MeseFin <= 2;
INSERT INTO ZZ_BCORettificato_New SELECT Azienda, NProg, IdMov, PdC, Commessa, Gruppo, Riga, AnnoFin, MeseFin, MeseComp, Importo, NuovoImporto, PercIVA, '2026-03-03 09:30:00' FROM XX_BCORettificato_New;
INSERT INTO ZZ_BilanciPerCommesse SELECT Azienda, Commessa, PdC, Anno, Importo, '2026-03-03 09:30:00' FROM XX_BilanciPerCommesse;
INSERT INTO ZZ_Fidi SELECT Azienda, PdC, Gennaio, Febbraio, Marzo, Aprile, Maggio, Giugno, Luglio, Agosto, Settembre, Ottobre, Novembre, Dicembre, Anno, '2026-03-03 09:30:00' FROM XX_Fidi;
INSERT INTO ZZ_IVA SELECT Azienda, Commessa, Riga, AnnoFin, MeseFin, IVA, '2026-03-03 09:30:00' FROM XX_IVA;
INSERT INTO ZZ_Partite SELECT Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, '2026-03-03 09:30:00', NRec, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified FROM XX_Partite;
INSERT INTO ZZ_PartiteAcconti SELECT Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, '2026-03-03 09:30:00', RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata FROM XX_PartiteAcconti;
INSERT INTO ZZ_PrevisionaliExtra (Id, Mese05, Mese07, Descrizione, FixDate) SELECT Id, Mese05, Mese07, Descrizione, '2026-03-03 09:30:00' FROM XX_PrevisionaliExtra;
INSERT INTO ZZ_RegFineMese SELECT Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note, Id, '2026-03-03 09:30:00' FROM XX_RegFineMese;
INSERT INTO ZZ_SaldiBanca (Azienda, PdC, DescrizioneConto, Saldo, FixDate) VALUES
 ('IE', 'AC0408010001', 'Banca Intesa c/c', 54500, '2026-03-03 09:30:00'),
 ('US', 'AC0408010002', 'Unicredit c/c',    95000, '2026-03-03 09:30:00'),
 ('PB', 'AC0408010003', 'BPER c/c',         11500, '2026-03-03 09:30:00');
INSERT INTO ZZ_SaldiBancaMese SELECT Azienda, PdC, DescrizioneConto, Mese, Saldo, '2026-03-03 09:30:00' FROM XX_SaldiBancaMese WHERE Mese <= 2;

-- ---------------------------------------------------------------- deadlines (SC_)
INSERT INTO SC_TipoContratto (CodiceTipoContratto, Descrizione, Assicurazione) VALUES
 (1, 'Locazione', 0), (2, 'Assicurazione RC', 1), (3, 'Manutenzione impianti', 0), (4, 'Assicurazione incendio', 1);
INSERT INTO SC_TipoContrattoDettagli (CodiceContratto, Riga, Descrizione) VALUES
 (1, 1, 'Immobile'), (1, 2, 'Canone annuo'), (2, 1, 'N. Polizza'), (2, 2, 'Broker'),
 (3, 1, 'Impianto'), (4, 1, 'N. Polizza'), (4, 2, 'Broker');

-- Deadlines around the end of 2026: 1 is due for its first notice (60 days before the notice
-- date), 2 for all three, 3 has expired, 4 is far, 5 is closed, 6 has no date (tacit renewal).
INSERT INTO SC_Scadenze (Codice, Azienda, TipoContratto, Scadenza, GG_Preavviso, CliFor, Note, Rinnovato, ContrattoChiuso, TipoCliFor, RagSocSoggetto, UfficioCompetente, DataContratto, Oggetto, NoScadenza, Importo, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo) VALUES
 (1, 'IE', 3, '2027-02-28', 30, '20002', 'Disdetta con raccomandata', 0, 0, 'F', 'Energia Sud S.r.l.', 'ACQUISTI', '2024-03-01', 'Manutenzione cabina elettrica', 0, 4800, '', '', ''),
 (2, 'US', 2, '2026-12-31', 10, '20003', '', 0, 0, 'F', 'Assicurazioni Mediterranea S.p.A.', 'AMMINISTRAZIONE', '2025-12-31', 'Polizza RC terzi cava', 1, 3500, 'Premio pagato in unica rata', 'R', 'RC Terzi'),
 (3, 'PB', 1, '2026-11-30', 0, '10001', 'Canone mensile anticipato', 0, 0, 'C', 'Tipografia Moderna S.r.l.', 'AMMINISTRAZIONE', '2020-12-01', 'Locazione capannone via Roma', 0, 18000, '', '', ''),
 (4, 'IE', 4, '2027-09-30', 60, '20003', '', 0, 0, 'F', 'Assicurazioni Mediterranea S.p.A.', 'AMMINISTRAZIONE', '2024-09-30', 'Polizza incendio sede', 0, 1200, 'Rata annuale a settembre', 'D', 'Incendio'),
 (5, 'US', 1, '2026-06-30', 30, '10002', '', 0, 1, 'C', 'Cooperativa Marmi Sardi', 'LEGALE', '2023-07-01', 'Affitto area deposito', 0, 6000, '', '', ''),
 (6, 'PB', 3, '1900-01-01', 0, '20002', '', 0, 0, 'F', 'Servizi Pulizie Sud', 'ACQUISTI', '2022-01-10', 'Pulizia uffici', 1, 2400, '', '', '');

INSERT INTO SC_ScadenzeDettagli (CodiceScadenze, Riga, Descrizione, Valore) VALUES
 (1, 1, 'Impianto', 'Cabina MT sede'),
 (2, 1, 'N. Polizza', 'RC-2025-0042'), (2, 2, 'Broker', 'Broker Sardegna S.r.l.'),
 (3, 1, 'Immobile', 'Capannone via Roma 10'), (3, 2, 'Canone annuo', '18.000'),
 (4, 1, 'N. Polizza', 'INC-77810'), (4, 2, 'Broker', 'Diretto');

INSERT INTO SC_ScadenzePDF (CodiceScadenze, NFile, PDF, Descrizione) VALUES
 (2, 1, 0x255044462d312e340a312030206f626a0a3c3c202f54797065202f436174616c6f67202f5061676573203220302052203e3e0a656e646f626a0a322030206f626a0a3c3c202f54797065202f5061676573202f4b696473205b33203020525d202f436f756e742031203e3e0a656e646f626a0a332030206f626a0a3c3c202f54797065202f50616765202f506172656e74203220302052202f4d65646961426f78205b30203020353935203834325d202f436f6e74656e7473203420302052202f5265736f7572636573203c3c202f466f6e74203c3c202f4631203520302052203e3e203e3e203e3e0a656e646f626a0a342030206f626a0a3c3c202f4c656e677468203739203e3e0a73747265616d0a4254202f4631203138205466203732203732302054642028506f6c697a7a61205243207465727a69206e2e2052432d323032352d30303432202d204d696e65726120532e702e412e2920546a2045540a656e6473747265616d0a656e646f626a0a352030206f626a0a3c3c202f54797065202f466f6e74202f53756274797065202f5479706531202f42617365466f6e74202f48656c766574696361203e3e0a656e646f626a0a787265660a3020360a303030303030303030302036353533352066200a30303030303030303039203030303030206e200a30303030303030303538203030303030206e200a30303030303030313135203030303030206e200a30303030303030323431203030303030206e200a30303030303030333730203030303030206e200a747261696c65720a3c3c202f53697a652036202f526f6f74203120302052203e3e0a7374617274787265660a3434300a2525454f460a, 'Polizza RC firmata');

INSERT INTO SC_TipologiaPolizze (Codice, Descrizione, Sequenza) VALUES
 ('D', 'Danni', 1), ('R', 'Responsabilità civile', 2), ('V', 'Vita e previdenza', 3);
INSERT INTO SC_RamiAssicurazioni (Tipologia, Ramo) VALUES
 ('D', 'Furto'), ('D', 'Incendio'), ('R', 'RC Prodotti'), ('R', 'RC Terzi'), ('V', 'TFR');

-- Notice offices: AMM_ATTIVI for customer contracts, AMM_PASSIVI_<company> for suppliers.
INSERT INTO SC_Uffici (Ufficio, Mail_TO, Mail_CC) VALUES
 ('AMM_ATTIVI',     'attivi@azienda.example',                            'tesoreria@azienda.example'),
 ('AMM_PASSIVI_IE', 'passivi.ie@azienda.example',                        'tesoreria@azienda.example'),
 ('AMM_PASSIVI_US', 'passivi.us@azienda.example;acquisti@azienda.example', 'tesoreria@azienda.example'),
 ('AMM_PASSIVI_PB', 'passivi.pb@azienda.example',                        'tesoreria@azienda.example');

INSERT INTO SC_UltimoControlloScadenze (Id, UltimaEsecuzione) VALUES (1, '2026-01-01');
INSERT INTO SC_LockControlloScadenze (Id, InCorso) VALUES (1, 0);

-- ---------------------------------------------------------------- other tables
INSERT INTO DW_Documenti (Barcode, CliFor, TipoDocumento, Numero, Data, Protocollo, DataProtocollo, CodDocumento, RIF_PAGAMENTO, Fascicolo, Stato_DW, IdDoc) VALUES
 ('IE0000001', '20001', 'Fattura acquisto',  '58',   '2026-03-25', '101', '2026-03-26', 'FTA', '',                '1IE', 'OK',       0),
 ('US0000001', '20001', 'Fattura acquisto',  '77',   '2026-03-30', '45',  '2026-03-31', 'FTA', 'US-TES-26/00012', '1US', 'OK',       0),
 ('IE0000002', '20003', 'Offerta fornitore', 'OF-9', '2026-03-05', '',    NULL,         'APP', '',                '2IE', 'INDEX_OK', 7001);

INSERT INTO Tab_Descrizioni (Descrizione, Testo1, Testo2, Testo3, Testo4, Testo5) VALUES
 ('Canone locazione', 'Pagamento mensile', 'Bonifico', '', '', ''),
 ('Premio assicurativo', 'Rata annuale', 'RID', '', '', '');

INSERT INTO BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (Id_Az, Conto, RigaDare, RigaAvere) VALUES
 ('IE', 'AC0408010001', 10, 10), ('IE', 'CB0301010001', 25, 25), ('US', 'AC0408010002', 10, 10);

INSERT INTO BCo_BudgetRD (Azienda, PdC, Commessa, Anno, ImportoBGTInizio) VALUES
 ('IE', 'CB0301010001', 'IE-001', 2026, -10000);

-- PBM_Net supplier MPnnnn = SupplierId nnnn.
INSERT INTO SeC_Suppliers (SupplierId, SupplierMail) VALUES
 (7, 'corriere.rapido@esempio.example'), (12, 'logistica.golfo@esempio.example');

INSERT INTO AA_AssociaConti (PdC, Gruppo, Riga, Banca) VALUES
 ('AC0408010001', '', 0, 1), ('AC0408010002', '', 0, 1), ('AC0408010003', '', 0, 1);

-- Fictitious month-end bank balance (read by the cash flow only at the Milano office), so that
-- each of the 13 tables of the extraction has a row and the archive workbook a sheet for it.
INSERT INTO XX_SaldiBancaMese_Fittizie (Azienda, PdC, Mese, Saldo, FixDate) VALUES
 ('IE', 'AC0408010001', 4, 1000, '2026-04-02 09:30:00');
-- Budget history already holding IE-001/CC01 (5,000): the start-up top-up adds only the missing
-- job/cost-centre pairs of Briririo_Net's budget lines, each with budget 0.
INSERT INTO CC_BudgetStorico_CC (Commessa, CentroDiCosto, Budget) VALUES
 ('IE-001', 'CC01', 5000);
