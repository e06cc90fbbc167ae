-- VelvirexLex schema for the SQL Server stand-in (MariaDB with sql-mode MSSQL,NO_BACKSLASH_ESCAPES,
-- STRICT_TRANS_TABLES): every table and column the add-ins read or write, in its plainest form.
-- Each table is dropped and created again, so loading this file twice gives a clean database.
-- Load: mariadb -u root --socket=<data>/sock <database> < db/schema.sql

-- Studi: the offices; the add-ins list "01 - <Descrizione>".
DROP TABLE IF EXISTS Studi;
CREATE TABLE Studi (
  Codice INT NOT NULL PRIMARY KEY,
  Descrizione VARCHAR(100)
);

-- General settings of each studio. CondividiRubrica blank or NULL = rubrica not shared.
DROP TABLE IF EXISTS ParaGenerali;
CREATE TABLE ParaGenerali (
  CodStudio INT NOT NULL PRIMARY KEY,
  CondividiRubrica VARCHAR(10),
  DirGestDoc VARCHAR(255),
  GestMailSoloOutlook BIT(1) NOT NULL DEFAULT 0
);

-- Pratiche. Stato: 0 aperta, 1 chiusa, 2 storicizzata.
DROP TABLE IF EXISTS AnaPrat;
CREATE TABLE AnaPrat (
  CodStudio INT NOT NULL,
  Codice INT NOT NULL,
  Cliente INT,
  Tipo INT,
  Oggetto INT,
  Grado VARCHAR(50),
  Stato INT NOT NULL DEFAULT 0,
  Cancelleria INT,
  OrganoGiud INT,
  StatoUdienza INT,
  Giudice INT,
  DataInizio DATETIME,
  DataChiusura DATETIME,
  DataRiapertura DATETIME,
  DataStor DATETIME,
  Commento VARCHAR(255),
  DataRicFondoSpese DATETIME,
  DataEmUltimaNotaProv DATETIME,
  DataEmUltimaFattura DATETIME,
  NumeroUltimaFatturaEm VARCHAR(20),
  Valore DECIMAL(15,2),
  PercOno DECIMAL(5,2),
  Corrispondente VARCHAR(100),
  Libero1 VARCHAR(100),
  Libero2 VARCHAR(100),
  NumeroRG VARCHAR(30),
  NumeroGIP VARCHAR(30),
  AvvContro1 VARCHAR(100),
  AvvContro2 VARCHAR(100),
  ImpegnoDiSpesa DECIMAL(15,2),
  ImpegnoDel DATETIME,
  ImpegnoNumero VARCHAR(30),
  ModAttivita VARCHAR(50),
  Aree VARCHAR(50),
  Specializzazione VARCHAR(50),
  FatturazioneOraria BIT(1) NOT NULL DEFAULT 0,
  Fatturata BIT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (CodStudio, Codice)
);

-- Tables joined by the pratiche lookup, with just the columns it uses.
DROP TABLE IF EXISTS Clienti;
CREATE TABLE Clienti (
  CodStudio INT NOT NULL,
  Codice INT NOT NULL,
  RagSoc1 VARCHAR(100),
  PRIMARY KEY (CodStudio, Codice)
);

DROP TABLE IF EXISTS OrganiGiud;
CREATE TABLE OrganiGiud (
  Codice INT NOT NULL PRIMARY KEY,
  Organo VARCHAR(100)
);

DROP TABLE IF EXISTS StatiUdienza;
CREATE TABLE StatiUdienza (
  Codice INT NOT NULL PRIMARY KEY,
  Stato VARCHAR(50)
);

DROP TABLE IF EXISTS LinkerParti;
CREATE TABLE LinkerParti (
  CodStudio INT NOT NULL,
  CodPrat INT NOT NULL,
  IdRiga INT NOT NULL,
  CodParte INT,
  PRIMARY KEY (CodStudio, CodPrat, IdRiga)
);

DROP TABLE IF EXISTS Parti;
CREATE TABLE Parti (
  CodStudio INT NOT NULL,
  Codice INT NOT NULL,
  Parte VARCHAR(100),
  PRIMARY KEY (CodStudio, Codice)
);

DROP TABLE IF EXISTS LinkerControParti;
CREATE TABLE LinkerControParti (
  CodStudio INT NOT NULL,
  CodPrat INT NOT NULL,
  IdRiga INT NOT NULL,
  CodControParte INT,
  PRIMARY KEY (CodStudio, CodPrat, IdRiga)
);

DROP TABLE IF EXISTS ControParti;
CREATE TABLE ControParti (
  CodStudio INT NOT NULL,
  Codice INT NOT NULL,
  ControParte VARCHAR(100),
  PRIMARY KEY (CodStudio, Codice)
);

DROP TABLE IF EXISTS AnaTipoPrat;
CREATE TABLE AnaTipoPrat (
  Codice INT NOT NULL PRIMARY KEY,
  Tipo INT
);

DROP TABLE IF EXISTS TipoPrat;
CREATE TABLE TipoPrat (
  Codice INT NOT NULL PRIMARY KEY,
  Tipo VARCHAR(50)
);

DROP TABLE IF EXISTS OggettiPrat;
CREATE TABLE OggettiPrat (
  Codice INT NOT NULL PRIMARY KEY,
  Oggetto VARCHAR(100)
);

DROP TABLE IF EXISTS Giudice;
CREATE TABLE Giudice (
  Codice INT NOT NULL PRIMARY KEY,
  Giudice VARCHAR(100)
);

DROP TABLE IF EXISTS Stati;
CREATE TABLE Stati (
  Codice INT NOT NULL PRIMARY KEY,
  Stato VARCHAR(50)
);

-- Rubrica seen by the add-ins (a plain table here).
DROP TABLE IF EXISTS QueryOutlook;
CREATE TABLE QueryOutlook (
  CodStudio INT,
  Tipo_Cod VARCHAR(20),
  RagSoc VARCHAR(100),
  Email VARCHAR(255),
  DescrizioneMail VARCHAR(100),
  Comune VARCHAR(100),
  Provincia VARCHAR(10),
  Carica VARCHAR(100),
  Societa VARCHAR(100),
  Collaboratori VARCHAR(100),
  Avvocati VARCHAR(100)
);

-- Mails linked to a pratica, and their attachments.
DROP TABLE IF EXISTS CorrispondenzaMail;
CREATE TABLE CorrispondenzaMail (
  IDMail INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CodStudio INT NOT NULL,
  CodPrat INT,
  GUID VARCHAR(40),
  Destinatari TEXT,
  Mittente VARCHAR(255),
  Oggetto VARCHAR(1000),
  DataMail DATETIME,
  Commento TEXT,
  SoloOutlook BIT(1) NOT NULL DEFAULT 0
);

DROP TABLE IF EXISTS CorrispondenzaMailAllegati;
CREATE TABLE CorrispondenzaMailAllegati (
  CodStudio INT NOT NULL,
  CodPrat INT,
  IDMail INT NOT NULL,
  NomeAllegato VARCHAR(255),
  FileSalvato BIT(1) NOT NULL DEFAULT 0
);

-- EXECUTE InserisciCorrispondenzaMail CodStudio, CodPrat, GUID, Destinatari, Mittente, Oggetto,
-- Data ('MM/dd/yyyy' or NULL), Commento, SoloOutlook (0/1); returns the new IDMail as one row.
DROP PROCEDURE IF EXISTS InserisciCorrispondenzaMail;
DELIMITER //
CREATE PROCEDURE InserisciCorrispondenzaMail (
  pCodStudio INT, pCodPrat INT, pGUID VARCHAR(40), pDestinatari TEXT, pMittente VARCHAR(255),
  pOggetto VARCHAR(1000), pData VARCHAR(30), pCommento TEXT, pSoloOutlook INT)
BEGIN
  INSERT INTO CorrispondenzaMail (CodStudio, CodPrat, GUID, Destinatari, Mittente, Oggetto, DataMail,
                                  Commento, SoloOutlook)
  VALUES (pCodStudio, pCodPrat, pGUID, pDestinatari, pMittente, pOggetto, STR_TO_DATE(pData, '%m/%d/%Y'),
          pCommento, pSoloOutlook);
  SELECT LAST_INSERT_ID() AS IDMail;
END //
DELIMITER ;
