-- Data of the SQL Server stand-in (server.py): the documents that
-- dbo.Get_OnBase_Parameters serves, with the fields OnBaseDokument names.
-- server.py loads this into SQLite at each connection.
CREATE TABLE dokument (
    dokumentid    TEXT PRIMARY KEY,
    Dokumenttyp   TEXT,
    DokumentDatei TEXT,
    Dokumentdateu TEXT,
    dateoty       TEXT,
    bpnummer      TEXT,
    personnummer  TEXT
);
CREATE TABLE parameter (
    dokumentid TEXT REFERENCES dokument(dokumentid),
    fieldname  TEXT,
    fieldvalue INTEGER
);
INSERT INTO dokument VALUES
    ('D0001', 'Vertrag',   'D0001.pdf',  'D0001.docx', 'PDF',  '4711', '100234'),
    ('D0002', 'Brief',     'D0002.docx', 'D0002.docx', 'DOCX', '4711', '100235'),
    ('D0003', 'Formular',  'D0003.pdf',  'D0003.xlsx', 'PDF',  '5120', '200871');
INSERT INTO parameter VALUES
    ('D0001', 'Seitenzahl', 4),
    ('D0001', 'Kopien',     2),
    ('D0002', 'Seitenzahl', 1),
    ('D0003', 'Seitenzahl', 3),
    ('D0003', 'Archivjahr', 2024);
