-- Small example data for trying the add-ins against the SQL Server stand-in (load after schema.sql).
-- The DirGestDoc folders must exist: mkdir -p /tmp/VelvirexLexDoc/Studio1 /tmp/VelvirexLexDoc/Studio2
-- Load: mariadb -u root --socket=<data>/sock <database> < db/esempio.sql

INSERT INTO Studi (Codice, Descrizione) VALUES
  (1, 'Studio Legale Rossi'),
  (2, 'Studio Legale Bianchi & Associati');

INSERT INTO ParaGenerali (CodStudio, CondividiRubrica, DirGestDoc, GestMailSoloOutlook) VALUES
  (1, 'S', '/tmp/VelvirexLexDoc/Studio1', 0),
  (2, 'S', '/tmp/VelvirexLexDoc/Studio2', 1);

INSERT INTO Clienti (CodStudio, Codice, RagSoc1) VALUES
  (1, 1, 'Edilizia Verdi S.r.l.'),
  (1, 2, 'Giuseppe Neri'),
  (2, 1, 'Trasporti Gialli S.p.A.');

INSERT INTO Parti (CodStudio, Codice, Parte) VALUES
  (1, 1, 'Edilizia Verdi S.r.l.'),
  (1, 2, 'Giuseppe Neri'),
  (2, 1, 'Trasporti Gialli S.p.A.');

INSERT INTO ControParti (CodStudio, Codice, ControParte) VALUES
  (1, 1, 'Condominio Via Roma 10'),
  (1, 2, 'Banca Popolare del Nord'),
  (2, 1, 'Comune di Milano');

INSERT INTO OrganiGiud (Codice, Organo) VALUES
  (1, 'Tribunale di Milano'),
  (2, 'Giudice di Pace di Milano');

INSERT INTO StatiUdienza (Codice, Stato) VALUES (1, 'Rinviata'), (2, 'Trattenuta in decisione');
INSERT INTO TipoPrat (Codice, Tipo) VALUES (1, 'Civile'), (2, 'Penale'), (3, 'Stragiudiziale');
INSERT INTO AnaTipoPrat (Codice, Tipo) VALUES (1, 1), (2, 2), (3, 3);
INSERT INTO OggettiPrat (Codice, Oggetto) VALUES (1, 'Recupero crediti'), (2, 'Risarcimento danni');
INSERT INTO Giudice (Codice, Giudice) VALUES (1, 'Dott. Ferrari'), (2, 'Dott.ssa Colombo');
INSERT INTO Stati (Codice, Stato) VALUES (0, 'Aperta'), (1, 'Chiusa'), (2, 'Storicizzata');

-- Studio 1: pratica 1 aperta, 2 aperta, 3 chiusa, 4 storicizzata. Studio 2: pratica 1 aperta.
INSERT INTO AnaPrat (CodStudio, Codice, Cliente, Tipo, Oggetto, Grado, Stato, Cancelleria, OrganoGiud,
                     StatoUdienza, Giudice, DataInizio, DataChiusura, DataStor, Commento, Valore, PercOno,
                     NumeroRG) VALUES
  (1, 1, 1, 1, 1, 'Primo', 0, 1, 1, 1, 1, '2025-01-15', NULL, NULL, 'Decreto ingiuntivo', 12500.00, 10.00, '1234/2025'),
  (1, 2, 2, 1, 2, 'Primo', 0, 2, 2, 2, 2, '2025-03-02', NULL, NULL, 'Sinistro stradale', 8000.00, 12.50, '555/2025'),
  (1, 3, 1, 3, 1, NULL, 1, NULL, NULL, NULL, NULL, '2023-05-10', '2024-06-30', NULL, 'Pratica chiusa', NULL, NULL, NULL),
  (1, 4, 2, 2, 2, 'Appello', 2, 1, 1, NULL, 1, '2019-09-01', '2021-02-12', '2022-01-10', 'Pratica storicizzata', NULL, NULL, '99/2019'),
  (2, 1, 1, 1, 1, 'Primo', 0, 1, 1, 1, 2, '2025-06-20', NULL, NULL, 'Contratto di trasporto', 30000.00, 8.00, '777/2025');

INSERT INTO LinkerParti (CodStudio, CodPrat, IdRiga, CodParte) VALUES
  (1, 1, 1, 1), (1, 2, 1, 2), (1, 3, 1, 1), (1, 4, 1, 2), (2, 1, 1, 1);
INSERT INTO LinkerControParti (CodStudio, CodPrat, IdRiga, CodControParte) VALUES
  (1, 1, 1, 1), (1, 2, 1, 2), (1, 3, 1, 1), (1, 4, 1, 2), (2, 1, 1, 1);

INSERT INTO QueryOutlook (CodStudio, Tipo_Cod, RagSoc, Email, DescrizioneMail, Comune, Provincia, Carica,
                          Societa, Collaboratori, Avvocati) VALUES
  (1, 'CLI-1', 'Edilizia Verdi S.r.l.', 'info@ediliziaverdi.it', 'Ufficio', 'Milano', 'MI', NULL, 'Edilizia Verdi S.r.l.', NULL, NULL),
  (1, 'CLI-2', 'Giuseppe Neri', 'giuseppe.neri@example.it', 'Personale', 'Monza', 'MB', NULL, NULL, NULL, NULL),
  (1, 'AVV-1', 'Avv. Laura Rossi', 'laura.rossi@studiorossi.it', 'Studio', 'Milano', 'MI', 'Titolare', NULL, NULL, 'Laura Rossi'),
  (2, 'CLI-1', 'Trasporti Gialli S.p.A.', 'amministrazione@trasportigialli.it', 'Amministrazione', 'Bergamo', 'BG', NULL, 'Trasporti Gialli S.p.A.', NULL, NULL),
  (2, 'COL-1', 'Dott. Marco D''Angelo', 'm.dangelo@bianchiassociati.it', 'Studio', 'Milano', 'MI', 'Praticante', NULL, 'Marco D''Angelo', NULL);
