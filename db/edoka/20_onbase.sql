-- OnBase transfer of EDKB02DMS (MariaDB form): sp_edoka_onbase, SP_Dokumentstatus_statushandling_Select,
-- the tables behind them and seed documents for trying.
-- A document is pending (BCK: @fnkt 1, archive: @fnkt 5) until the integration layer's answer has been
-- journaled through @fnkt 7 with error status '0'. Transfer_Onbase journals every answer, '1' on an error,
-- so a refused document stays pending and is sent again on the next pass.
-- Seed files are read with LOAD_FILE: the loader sets @dbdir to the absolute path of db/, and MariaDB
-- runs with secure_file_priv empty.

-- Values of a form document, written by clsexcel, read by @fnkt 2 as table 1.
CREATE TABLE onbase_attribut (
    attributnr int NOT NULL AUTO_INCREMENT PRIMARY KEY,
    dokumentid varchar(22),
    fieldname varchar(255),
    fieldvalue varchar(1000),
    KEY (dokumentid)
);

-- The integration layer's answers (@fnkt 7).
CREATE TABLE onbase_journal (
    journalnr int NOT NULL AUTO_INCREMENT PRIMARY KEY,
    dokumentid varchar(22),
    response text,
    status varchar(255),
    erstellt_am datetime,
    KEY (dokumentid)
);

DELIMITER //

-- Parameters the callers send: always fnkt and dokumentid; value1 with fnkt 2, 3, 4, 7; value2 with
-- fnkt 2, 7; value3..value6 with fnkt 2 only. The callers of fnkt 2 send '' for all six.
-- Columns are written with their table alias: an unqualified dokumentid is the parameter.
CREATE PROCEDURE sp_edoka_onbase(fnkt int, dokumentid varchar(255), value1 text, value2 varchar(255),
    value3 varchar(255), value4 varchar(255), value5 varchar(255), value6 varchar(255))
BEGIN
    IF fnkt = 1 THEN
        -- BCK documents (conditional return) not scanned yet (no bytes in doks) and not yet transferred,
        -- barcode as text ('' without)
        SELECT d.dokumentid, COALESCE(CAST(d.barcodenr AS char), '') AS barcodenr
        FROM dokument d
        WHERE d.bck = 1 AND d.aktiv = 1
          AND NOT EXISTS (SELECT 1 FROM doks k WHERE k.dokumentid = d.dokumentid)
          AND NOT EXISTS (SELECT 1 FROM onbase_journal j WHERE j.dokumentid = d.dokumentid AND j.status = '0')
        ORDER BY d.dokumentid;
    ELSEIF fnkt = 2 THEN
        -- Table 0: the document's data for the JSON, all as text; the OnBase type from the type mapping,
        -- else the EDOKA type number. Table 1: the document's attributes.
        SELECT COALESCE(m.onbase_dokumenttyp, CAST(d.dokumenttypnr AS char), '') AS Dokumenttyp,
               COALESCE(CAST(d.nrpar00 AS char), '') AS BPNummer,
               COALESCE(CAST(d.nrpar00 AS char), '') AS PersonNummer,
               COALESCE(DATE_FORMAT(COALESCE(d.erstellungsdatum, d.erstelltam), '%Y-%m-%d'), '') AS Dokumentdatum
        FROM dokument d
        LEFT JOIN edoka_doktypmapping.havi_lookup_Dokumenttyp_Mapping m ON m.edoka_dokumenttypnr = d.dokumenttypnr
        WHERE d.dokumentid = dokumentid;
        SELECT a.fieldname, COALESCE(a.fieldvalue, '') AS fieldvalue
        FROM onbase_attribut a
        WHERE a.dokumentid = dokumentid
        ORDER BY a.attributnr;
    ELSEIF fnkt = 3 THEN
        -- status history row; value1 is a dokument_statusnr
        INSERT INTO statushistory (status, mandantnr, aktiv, erstellt_am, mutiert_am, dokumentid)
        VALUES (CAST(value1 AS int), 1, 1, NOW(), NOW(), dokumentid);
    ELSEIF fnkt = 4 THEN
        -- the document's status; value1 is a dokument_statusnr. update_status gives 0 when no status
        -- row matched: the document then keeps its status.
        IF CAST(value1 AS int) <> 0 THEN
            UPDATE dokument d SET d.statusnr = CAST(value1 AS int), d.mutiertam = NOW()
            WHERE d.dokumentid = dokumentid;
        END IF;
    ELSEIF fnkt = 5 THEN
        -- archive documents (not BCK, or BCK and scanned) not yet transferred
        SELECT d.dokumentid
        FROM dokument d
        WHERE (COALESCE(d.bck, 0) = 0 OR EXISTS (SELECT 1 FROM doks k WHERE k.dokumentid = d.dokumentid))
          AND d.aktiv = 1
          AND NOT EXISTS (SELECT 1 FROM onbase_journal j WHERE j.dokumentid = d.dokumentid AND j.status = '0')
        ORDER BY d.dokumentid;
    ELSEIF fnkt = 6 THEN
        SELECT d.dokumentid, d.dokumentname, d.dokumenttypnr
        FROM dokument d
        WHERE d.dokumentid = dokumentid;
    ELSEIF fnkt = 7 THEN
        -- value1 the answer (or the error message, or DEMO:<id>), value2 the error status '0' / '1'
        INSERT INTO onbase_journal (dokumentid, response, status, erstellt_am)
        VALUES (dokumentid, value1, value2, NOW());
    ELSEIF fnkt = 8 THEN
        SELECT d.dokumenttypnr
        FROM dokument d
        WHERE d.dokumentid = dokumentid;
    END IF;
END//

-- The status rows of a document, as update_status reads them.
CREATE PROCEDURE SP_Dokumentstatus_statushandling_Select(dokumentid varchar(22))
BEGIN
    SELECT s.dokument_statusnr, s.status_bezeichnungnr, s.bezeichnung
    FROM dokument_status s
    WHERE s.dokumenitid = dokumentid AND COALESCE(s.aktiv, 1) = 1
    ORDER BY s.dokument_statusnr;
END//

DELIMITER ;

-- Seed documents. BCK: one with a barcode, one without (bytes not needed, not scanned yet).
-- Archive: the first one has no bytes in doks; .docx, .xlsx, .pdf, .jpg, a .docx of type 3001 (OfficeFormat,
-- sent in its own format) and a form workbook of type 3002 (ExcelDokType; B1 Kundenname, B2 Betrag).
-- Files in seed/, made with LibreOffice from text and CSV.
INSERT INTO dokument (dokumentid, nrpar00, dokumentname, bezeichnung, dokumenttypnr, erstelltam, erstellungsdatum,
    barcodenr, bck, aktiv, statusnr) VALUES
('EDKB02BCK0000000000001', 100001, 'Vertrag_BCK.pdf', 'BCK mit Barcode', 2001, '2024-03-01', '2024-03-01', 4711001, 1, 1, 102),
('EDKB02BCK0000000000002', 100002, 'Vertrag_BCK2.pdf', 'BCK ohne Barcode', 2001, '2024-03-02', '2024-03-02', NULL, 1, 1, 202),
('EDKB02ARC0000000000001', 100011, 'fehlt.pdf', 'Bytes fehlen', 1003, '2024-04-01', '2024-04-01', NULL, 0, 1, 302),
('EDKB02ARC0000000000002', 100012, 'archiv_brief.docx', 'Brief Word', 1001, '2024-04-02', '2024-04-02', NULL, 0, 1, 402),
('EDKB02ARC0000000000003', 100013, 'archiv_tabelle.xlsx', 'Tabelle Excel', 1002, '2024-04-03', '2024-04-03', NULL, 0, 1, 502),
('EDKB02ARC0000000000004', 100014, 'archiv_beleg.pdf', 'Beleg PDF', 1003, '2024-04-04', '2024-04-04', NULL, 0, 1, 602),
('EDKB02ARC0000000000005', 100015, 'archiv_bild.jpg', 'Bild JPG', 1004, '2024-04-05', '2024-04-05', NULL, 0, 1, 702),
('EDKB02ARC0000000000006', 100016, 'archiv_vertrag.docx', 'Vertrag eigenes Format', 3001, '2024-04-06', '2024-04-06', NULL, 0, 1, 802),
('EDKB02ARC0000000000007', 100017, 'formular.xlsx', 'Formular', 3002, '2024-04-07', '2024-04-07', NULL, 0, 1, 902);

INSERT INTO doks (dokumentid, dokument) VALUES
('EDKB02ARC0000000000002', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/archiv_brief.docx'))),
('EDKB02ARC0000000000003', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/archiv_tabelle.xlsx'))),
('EDKB02ARC0000000000004', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/archiv_beleg.pdf'))),
('EDKB02ARC0000000000005', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/archiv_bild.jpg'))),
('EDKB02ARC0000000000006', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/archiv_vertrag.docx'))),
('EDKB02ARC0000000000007', LOAD_FILE(CONCAT(@dbdir, '/edoka/seed/formular.xlsx')));

DELIMITER //
BEGIN NOT ATOMIC
    IF EXISTS (SELECT 1 FROM doks WHERE dokumentid LIKE 'EDKB02ARC%' AND dokument IS NULL) THEN
        SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Seed-Dokumente nicht gelesen: @dbdir auf db/ setzen, secure_file_priv leer';
    END IF;
END//
DELIMITER ;

-- Status rows: with 3 (Ablauftag abgelaufen) update_status takes the row with 4 or 5, with 11 the row
-- with 6. Numbers: <document><row>, the document starts at row 2.
INSERT INTO dokument_status (dokument_statusnr, dokumenitid, status_bezeichnungnr, bezeichnung, reihenfolge, aktiv, erstellt_am) VALUES
(101, 'EDKB02BCK0000000000001', 1, 'erstellt', '1', 1, '2024-03-01'),
(102, 'EDKB02BCK0000000000001', 3, 'Ablauftag abgelaufen', '2', 1, '2024-03-01'),
(103, 'EDKB02BCK0000000000001', 4, 'an OnBase uebergeben', '3', 1, '2024-03-01'),
(201, 'EDKB02BCK0000000000002', 1, 'erstellt', '1', 1, '2024-03-02'),
(202, 'EDKB02BCK0000000000002', 11, 'Ablauftag abgelaufen', '2', 1, '2024-03-02'),
(203, 'EDKB02BCK0000000000002', 6, 'an OnBase uebergeben', '3', 1, '2024-03-02'),
(301, 'EDKB02ARC0000000000001', 1, 'erstellt', '1', 1, '2024-04-01'),
(302, 'EDKB02ARC0000000000001', 3, 'Ablauftag abgelaufen', '2', 1, '2024-04-01'),
(303, 'EDKB02ARC0000000000001', 4, 'an OnBase uebergeben', '3', 1, '2024-04-01'),
(401, 'EDKB02ARC0000000000002', 1, 'erstellt', '1', 1, '2024-04-02'),
(402, 'EDKB02ARC0000000000002', 3, 'Ablauftag abgelaufen', '2', 1, '2024-04-02'),
(403, 'EDKB02ARC0000000000002', 4, 'an OnBase uebergeben', '3', 1, '2024-04-02'),
(501, 'EDKB02ARC0000000000003', 1, 'erstellt', '1', 1, '2024-04-03'),
(502, 'EDKB02ARC0000000000003', 3, 'Ablauftag abgelaufen', '2', 1, '2024-04-03'),
(503, 'EDKB02ARC0000000000003', 5, 'archiviert', '3', 1, '2024-04-03'),
(601, 'EDKB02ARC0000000000004', 1, 'erstellt', '1', 1, '2024-04-04'),
(602, 'EDKB02ARC0000000000004', 3, 'Ablauftag abgelaufen', '2', 1, '2024-04-04'),
(603, 'EDKB02ARC0000000000004', 4, 'an OnBase uebergeben', '3', 1, '2024-04-04'),
(701, 'EDKB02ARC0000000000005', 1, 'erstellt', '1', 1, '2024-04-05'),
(702, 'EDKB02ARC0000000000005', 11, 'Ablauftag abgelaufen', '2', 1, '2024-04-05'),
(703, 'EDKB02ARC0000000000005', 6, 'an OnBase uebergeben', '3', 1, '2024-04-05'),
(801, 'EDKB02ARC0000000000006', 1, 'erstellt', '1', 1, '2024-04-06'),
(802, 'EDKB02ARC0000000000006', 11, 'Ablauftag abgelaufen', '2', 1, '2024-04-06'),
(803, 'EDKB02ARC0000000000006', 6, 'an OnBase uebergeben', '3', 1, '2024-04-06'),
(901, 'EDKB02ARC0000000000007', 1, 'erstellt', '1', 1, '2024-04-07'),
(902, 'EDKB02ARC0000000000007', 3, 'Ablauftag abgelaufen', '2', 1, '2024-04-07'),
(903, 'EDKB02ARC0000000000007', 4, 'an OnBase uebergeben', '3', 1, '2024-04-07');
