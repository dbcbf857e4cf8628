-- BELNEDEX (EDKB08): what UPD, DEL and REPL rows and the barcode import call in the archive (MariaDB form).
-- A document is found by its id (column 22) or by the file name it was delivered under (column 12, FANummer2).
-- "Archived" means in- or outbound archived (the flags that REPL clears). Deleting is logical (aktiv 0).
-- Status type -3 is "aufgehoben": every status sequence ends with it; a document of a type that is never deleted
-- (wird_nicht_geloescht) is set to it instead of being deleted once archived.
-- Index field n of the COLD index is the n-th of the columns NRPAR00..BERES03; field 10 (NRSTA00) holds the
-- archive's document (a scanned copy's key), field 7 (BESTA00) Aktuell / Alt.

-- Index changes for the archive, queued for documents already archived.
CREATE TABLE coldupdate (
    coldupdatenr int NOT NULL AUTO_INCREMENT PRIMARY KEY, dokumentid varchar(22), colddokumentid varchar(255),
    indextyp int, feldnr int, neuerwert varchar(255), erstellt_am datetime
);

-- Scanned files taken in by the barcode import.
CREATE TABLE fa_bcimport (
    fabcimportnr int NOT NULL AUTO_INCREMENT PRIMARY KEY, dokumentid varchar(22), dateiname varchar(225),
    dateiformat varchar(225), canonid varchar(225), status int, aktiv tinyint(1), erstellt_am datetime, mutiert_am datetime
);

-- Each scan of a document by a Canon origin (key from key_tabelle 'mehrfachscann').
CREATE TABLE mehrfachscann (
    nreintrag int NOT NULL PRIMARY KEY, mutationsdatum datetime, colddokumentid varchar(255), stapelnr varchar(20),
    status int, statusdatum datetime, mandantnr int, aktiv tinyint(1), erstellt_am datetime, mutiert_am datetime,
    mutierer int, dokumentid varchar(22)
);

DELIMITER //

-- fnkt 1: by document id, 2: by the delivered file name; '' none, '-16' more than one.
CREATE PROCEDURE SP_Edoka_Import_Get_EDOKA_Dokument(fnkt int, wert varchar(255), OUT edoka_dokumentid varchar(22))
BEGIN
    DECLARE n int;
    SELECT COUNT(*), MAX(d.dokumentid) INTO n, edoka_dokumentid FROM dokument d
    WHERE d.aktiv = 1 AND IF(fnkt = 1, d.dokumentid, d.FANummer2) = wert;
    IF n = 0 THEN SET edoka_dokumentid = ''; ELSEIF n > 1 THEN SET edoka_dokumentid = '-16'; END IF;
END//

CREATE PROCEDURE sp_dokument_bereits_archiviert(dokumentid varchar(22), OUT istarchiviert int, OUT bdrarchiviert int)
BEGIN
    SELECT COALESCE(MAX(d.eingangsarchiviert OR d.ausgangsarchiviert), 0),
           COALESCE(MAX(b.eingangsarchiviert OR b.ausgangsarchiviert), 0) INTO istarchiviert, bdrarchiviert
    FROM dokument d LEFT JOIN dokument b ON b.dokumentid = d.BedRDokumentid WHERE d.dokumentid = dokumentid;
END//

CREATE PROCEDURE SP_Dokument_delete(dokumentid varchar(22), mitarbeiter int, loeschgrund varchar(1024), anzeigestatus int)
BEGIN
    UPDATE dokument d SET d.aktiv = 0, d.loeschgrund = loeschgrund, d.AnzeigeStatus = anzeigestatus,
        d.mutierer = mitarbeiter, d.mutiertam = NOW() WHERE d.dokumentid = dokumentid;
END//

-- status: the current status type. aufheben: -3 aufheben instead of deleting, -1 delete, 0 not possible.
CREATE PROCEDURE SP_Edoka_Import_Get_Status(dokumentid varchar(22), OUT status int, OUT aufheben int)
BEGIN
    SELECT COALESCE(MAX(s.status_bezeichnungnr), 0), COALESCE(MAX(IF(t.wird_nicht_geloescht, -3, -1)), 0)
    INTO status, aufheben
    FROM dokument d JOIN dokumenttyp t ON t.dokumenttypnr = d.dokumenttypnr
    LEFT JOIN dokument_status s ON s.dokument_statusnr = d.statusnr
    WHERE d.dokumentid = dokumentid AND d.aktiv = 1;
END//

-- The COLD index as rows (indextyp, cold_indexfeldnr, wert) and the document's status row of type -3
-- (with reaktivieren the latest other one); 0 when it has none.
CREATE PROCEDURE sp_get_coldindex_and_aufhebungsstatus(dokumentid varchar(22), reaktivieren int, OUT aufhebungsstatus int)
BEGIN
    SELECT COALESCE(MAX(s.dokument_statusnr), 0) INTO aufhebungsstatus FROM dokument_status s
    WHERE s.dokumenitid = dokumentid AND (s.status_bezeichnungnr = -3) = (COALESCE(reaktivieren, 0) = 0);
    SELECT c.indextyp, n.seq AS cold_indexfeldnr, COALESCE(ELT(n.seq, c.NRPAR00, c.BKPAR00, c.NAVVG00, c.BEBEZ00,
        c.DMSTA01, c.BEDAT00, c.BESTA00, c.BEORT00, c.NRDOC00, c.NRSTA00, c.BEGSF00, c.BEUSR00, c.BERES03), '') AS wert
    FROM dokumentcoldindexwert c JOIN seq_1_to_13 n WHERE c.dokumentid = dokumentid ORDER BY c.indextyp, n.seq;
END//

CREATE PROCEDURE SP_Archiv_insert_coldupdate(dokumentid varchar(22), colddokumentid varchar(255), indextyp int,
    feldnr int, neuerwert varchar(255))
BEGIN
    INSERT INTO coldupdate (dokumentid, colddokumentid, indextyp, feldnr, neuerwert, erstellt_am)
    VALUES (dokumentid, colddokumentid, indextyp, feldnr, neuerwert, NOW());
END//

CREATE PROCEDURE pr_dokument_status_SelectOne(idokument_statusnr int, OUT iErrorCode int)
BEGIN
    SELECT s.* FROM dokument_status s WHERE s.dokument_statusnr = idokument_statusnr;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_dokumentcoldindexwert_Insert(iindextyp int, imandantnr int, sdokumentid varchar(22),
    sNRPAR00 varchar(255), sBKPAR00 varchar(255), sNAVVG00 varchar(255), sBEBEZ00 varchar(255), sDMSTA01 varchar(255),
    sBEDAT00 varchar(255), sBESTA00 varchar(255), sBEORT00 varchar(255), sNRDOC00 varchar(255), sNRSTA00 varchar(255),
    sBEGSF00 varchar(255), sBEUSR00 varchar(255), sBERES03 varchar(255), baktiv tinyint(1), daerstellt_am datetime,
    damutiert_am datetime, imutierer int, OUT icoldindexwertnr int, OUT iErrorCode int)
BEGIN
    INSERT INTO dokumentcoldindexwert VALUES (NULL, iindextyp, imandantnr, sdokumentid, sNRPAR00, sBKPAR00, sNAVVG00,
        sBEBEZ00, sDMSTA01, sBEDAT00, sBESTA00, sBEORT00, sNRDOC00, sNRSTA00, sBEGSF00, sBEUSR00, sBERES03, baktiv,
        daerstellt_am, damutiert_am, imutierer);
    SET icoldindexwertnr = LAST_INSERT_ID(), iErrorCode = 0;
END//

-- The document a barcode sticker was printed for ('' when none).
CREATE PROCEDURE SP_Edoka_Import_get_dokid_BCK(bcknr int, OUT dokid varchar(22))
BEGIN
    SELECT COALESCE(MAX(d.dokumentid), '') INTO dokid FROM dokument d WHERE d.barcodenr = bcknr AND d.aktiv = 1;
END//

-- A field of one index type: '-1' when the document has no index of that type, '' when the field is empty.
CREATE PROCEDURE sp_edoka_import_get_coldindexwert(Dokumentid varchar(22), indextyp int, coldindexfeld int,
    OUT wert varchar(255))
BEGIN
    SELECT COALESCE(MAX(COALESCE(ELT(coldindexfeld, c.NRPAR00, c.BKPAR00, c.NAVVG00, c.BEBEZ00, c.DMSTA01, c.BEDAT00,
        c.BESTA00, c.BEORT00, c.NRDOC00, c.NRSTA00, c.BEGSF00, c.BEUSR00, c.BERES03), '')), '-1') INTO wert
    FROM dokumentcoldindexwert c WHERE c.dokumentid = Dokumentid AND c.indextyp = indextyp;
END//

-- A document without the index of its returned copy (type 2) gets it from the document.
CREATE PROCEDURE SP_korrektur_insert_coldindex(dokumentid varchar(22))
BEGIN
    IF NOT EXISTS (SELECT 1 FROM dokumentcoldindexwert c WHERE c.dokumentid = dokumentid AND c.indextyp = 2) THEN
        CALL SP_Dokument_Cold_Index(dokumentid, 2);
    END IF;
END//

CREATE PROCEDURE sp_edoka_import_insert_fa_bcimport(dokumentid varchar(22), dateiname varchar(225),
    dateiformat varchar(225), canonid varchar(225))
BEGIN
    INSERT INTO fa_bcimport (dokumentid, dateiname, dateiformat, canonid, status, aktiv, erstellt_am, mutiert_am)
    VALUES (dokumentid, dateiname, dateiformat, canonid, 0, 1, NOW(), NOW());
END//

CREATE PROCEDURE pv_mehrfachscann_Insert_EDKB02(inreintrag int, damutationsdatum datetime, scolddokumentid varchar(255),
    sstapelnr varchar(20), istatus int, dastatusdatum datetime, imandantnr int, baktiv tinyint(1), daerstellt_am datetime,
    damutiert_am datetime, imutierer int, sdokumentid varchar(22), OUT iErrorCode int)
BEGIN
    INSERT INTO mehrfachscann VALUES (inreintrag, damutationsdatum, scolddokumentid, sstapelnr, istatus, dastatusdatum,
        imandantnr, baktiv, daerstellt_am, damutiert_am, imutierer, sdokumentid);
    SET iErrorCode = 0;
END//

-- FinFox's form number (AVQ_Auth_Extl_Ref), kept as a document value.
CREATE PROCEDURE sp_update_dokument_formularnr(dokumentid varchar(22), formularnr varchar(50))
BEGIN
    CALL SP_Dokument_Information_Wert(dokumentid, -90007, CONCAT('AVQ_AUTH_EXTL_REF;', formularnr));
END//

DELIMITER ;

-- Seed rows: the origin FinFox (form number; the Canon origins of the barcode import come with 50_), a document type
-- that is never deleted, the status -3 at the end of each sequence and a BCK document (barcode sticker 4712001, not
-- scanned yet, without the index of its returned copy).
INSERT INTO fa_appl (ApplNr, Bezeichnung, EDOKA_Mitarbeiter, DTO_Parameter, Inputverzeichnis, Log_Per_Mail, Log_In_DB,
    Log_Mit_DTO, Mail_Empfaneger, Mail_Periodizitaet, Verarbeitungsart, erstellt_am, aktiv, mandantnr, OutputFormat) VALUES
(840, 'FinFox', 9999, 'mkdir -p /tmp/edkb08/dto && cp "%1" /tmp/edkb08/dto/', '/tmp/edkb08/input/', 0, 1, 1, '', 0, 1, NOW(), 1, 1, 'CSV');

INSERT INTO dokumenttyp (dokumenttypnr, bezeichnung, zu_vercolden, wird_importiert, wird_nicht_geloescht,
    aufbewahrungsfrist_elektronisch, aufbewahrungsfrist_physisch, mandantnr, aktiv, cold_folder, Dokument_wird_erstellt,
    Dokument_wird_retourniert) VALUES (5003, 'Vertrag', 1, 1, 1, 10, 10, 1, 1, 1, 0, 0);

INSERT INTO fa_dokumenttyp (ApplNr, FA_Dokumenttyp, EDOKA_Dokumenttyp, Aktiv, erstellt_am) VALUES
(801, 'VERTRAG', 5003, 1, NOW()), (840, 'KONTOAUSZUG', 5001, 1, NOW());

INSERT INTO status_vorlage VALUES (0, 0, 4, -3, 'aufgehoben'), (1, 0, 5, -3, 'aufgehoben');

INSERT INTO dokument (dokumentid, nrpar00, dokumentname, bezeichnung, dokumenttypnr, erstelltam, erstellungsdatum,
    barcodenr, bck, aktiv, mutierer) VALUES
('OFFEDK0002023BCK000001', 100002, 'Vertrag_Retour.pdf', 'Vertrag zur Rücksendung', 5002, '2024-05-01', '2024-05-01',
    4712001, 1, 1, 9999);
CALL sp_dokumentberabeigung_status_erstellen('OFFEDK0002023BCK000001', 1, 0);
UPDATE dokument d JOIN dokument_status s ON s.dokumenitid = d.dokumentid AND s.status_bezeichnungnr = 2
SET d.statusnr = s.dokument_statusnr WHERE d.dokumentid = 'OFFEDK0002023BCK000001';
CALL SP_Dokument_Cold_Index('OFFEDK0002023BCK000001', 1);
