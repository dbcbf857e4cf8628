-- BELNEDEX (EDKB08): what the XML index files of the Canon origins (IRIS_FORMS*, prefix and BL scan), the SP origin
-- with its QR code (Avaloq), the EDKB09 serial-letter check and the mail through the database call in the archive
-- (MariaDB form). Loaded after 30_ (ADD rows) and 40_ (barcode import), whose tables and procedures the Canon scans
-- (sp_edoka_import_get_coldindexwert, pv_mehrfachscann_Insert_EDKB02) and the SP documents
-- (sp_edoka_import_insert_fa_bcimport) call as well.

-- Mail: sp_sendmail stores each mail here instead of sending it (the outbox).
CREATE TABLE mail_outbox (
    mailnr int NOT NULL AUTO_INCREMENT PRIMARY KEY, email varchar(255), betreff varchar(255), meldung text,
    erstellt_am datetime
);

-- BL scans: sp_insert_blscan writes the row, clsDivFnkt.Save_blscan_To_DB the scanned file into column 22 (by
-- position, "select *" through SqlCommandBuilder, so the key nreintrag comes first).
CREATE TABLE bl_scan (
    nreintrag int NOT NULL AUTO_INCREMENT PRIMARY KEY, dokumentid varchar(22), scandokumentid varchar(255),
    ersteller varchar(255), filename varchar(255), stapelnr varchar(255), nrpar00 int, dokumenttypnr int,
    bezeichnung varchar(255), status int, statusdatum datetime, versandt tinyint(1), versandt_am datetime,
    gedruckt tinyint(1), gedruckt_am datetime, bemerkung varchar(255), mandantnr int, aktiv tinyint(1),
    erstellt_am datetime, mutiert_am datetime, mutierer int, dateiformat varchar(50), scan longblob
);

-- Serial letters of EDKB09 (clsEdex_sb_serienbrief); bestaetigt is the number of letters confirmed for archiving.
CREATE TABLE edex_sb_serienbrief (
    serienbriefnr int NOT NULL PRIMARY KEY, bezeichnung varchar(255), verantwortlich int, postzustellung int,
    dokumentdatum datetime, zustaendig int, unterschriftlinks int, unterschriftrechts int, team int,
    archivdatum datetime, termin datetime, bemerkung varchar(1024), erstellt_am datetime, mutiert_am datetime,
    mutierer int, aktiv tinyint(1), status int, dokumenttypnr int, windowwidth int, windowheight int, treewidth int,
    fehlerhaft int, inBearbeitung int, erstellt int, gedruckt int, bestaetigt int, ausgeloest int, bldossier int
);

DELIMITER //

-- The form in which send_mail calls it (@email, @betreff, @meldung; @errorcode 0 when the mail is stored).
CREATE PROCEDURE sp_sendmail(email varchar(255), betreff varchar(255), meldung text, OUT errorcode int)
BEGIN
    INSERT INTO mail_outbox (email, betreff, meldung, erstellt_am) VALUES (email, betreff, meldung, NOW());
    SET errorcode = 0;
END//

-- Prefix of a Canon scan's stored copy (it replaces OFFEDK in the key): CAN001 for the first copy of the document in
-- doks, CAN002 for the next, and so on.
CREATE PROCEDURE sp_import_check_canonid(dokumentid varchar(225), canonid varchar(225), scanuser varchar(225),
    stapelnr varchar(225), OUT wert varchar(225))
BEGIN
    SELECT CONCAT('CAN', LPAD(COUNT(*) + 1, 3, '0')) INTO wert FROM doks d
    WHERE d.dokumentid LIKE CONCAT('CAN___', RIGHT(dokumentid, 16));
END//

CREATE PROCEDURE sp_insert_blscan(Dokumentid varchar(255), scandokumentid varchar(255), ersteller varchar(255),
    filename varchar(255), stapelnr varchar(255), OUT nreintrag int)
BEGIN
    INSERT INTO bl_scan (dokumentid, scandokumentid, ersteller, filename, stapelnr, nrpar00, dokumenttypnr,
        bezeichnung, status, statusdatum, mandantnr, aktiv, erstellt_am, mutiert_am)
    SELECT Dokumentid, scandokumentid, ersteller, filename, stapelnr, d.nrpar00, d.dokumenttypnr, d.bezeichnung,
        0, NOW(), 1, 1, NOW(), NOW()
    FROM (SELECT 1) x LEFT JOIN dokument d ON d.dokumentid = Dokumentid;
    SET nreintrag = LAST_INSERT_ID();
END//

-- The extra status of SP documents and Canon documents with a QR code (type 11, ready for inbox archiving), after
-- the document's sequence.
CREATE PROCEDURE sp_dokument_status_import_erstellen(dokumentid varchar(22), statustyp int, mitarbeiternr int)
BEGIN
    INSERT INTO dokument_status (dokumenitid, status_bezeichnungnr, bezeichnung, reihenfolge, aktiv, erstellt_am,
        mutierer)
    SELECT dokumentid, statustyp, 'Bereit zur Eingangsarchivierung', COUNT(*) + 1, 1, NOW(), mitarbeiternr
    FROM dokument_status s WHERE s.dokumenitid = dokumentid;
END//

CREATE PROCEDURE pr_edex_sb_serienbrief_SelectOne(iserienbriefnr int, OUT iErrorCode int)
BEGIN
    SELECT s.* FROM edex_sb_serienbrief s WHERE s.serienbriefnr = iserienbriefnr;
    SET iErrorCode = 0;
END//

DELIMITER ;

-- Seed rows: the Canon origins, SP and EDKB09 (reports copied into /tmp/edkb08/dto/ as in 30_), their foreign
-- document types, the document types, a person for the QR code and the serial letters with their confirmed count.
INSERT INTO fa_appl (ApplNr, Bezeichnung, EDOKA_Mitarbeiter, DTO_Parameter, Inputverzeichnis, Log_Per_Mail, Log_In_DB,
    Log_Mit_DTO, Mail_Empfaneger, Mail_Periodizitaet, Verarbeitungsart, erstellt_am, aktiv, mandantnr, OutputFormat)
SELECT n, b, 9999, 'mkdir -p /tmp/edkb08/dto && cp "%1" /tmp/edkb08/dto/', '/tmp/edkb08/input/', 0, 1, 1, '', 0, 1,
    NOW(), 1, 1, 'CSV'
FROM (SELECT 810 n, 'IRIS_FORMS' b UNION SELECT 811, 'IRIS_FORMS_DMS' UNION SELECT 812, 'IRIS_FORMS_EDK'
      UNION SELECT 813, 'IRIS_FORMS_UVM' UNION SELECT 814, 'IRIS_FORMS_LSV' UNION SELECT 820, 'SP'
      UNION SELECT 830, 'EDKB09') a;

INSERT INTO fa_dokumenttyp (ApplNr, FA_Dokumenttyp, EDOKA_Dokumenttyp, Aktiv, erstellt_am) VALUES
(814, 'LSV', 5201, 1, NOW()), (820, 'SP_FORMULAR', 5101, 1, NOW());

INSERT INTO dokumenttyp (dokumenttypnr, bezeichnung, zu_vercolden, zu_retournieren, wird_importiert, anzahl_tage,
    dbearbeitungszeit, tage_mutation, aufbewahrungsfrist_elektronisch, aufbewahrungsfrist_physisch, mandantnr, aktiv,
    cold_folder, Dokument_wird_erstellt, Dokument_wird_retourniert) VALUES
(5101, 'SP-Formular', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0),
(5102, 'Personendokument', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0),
(5103, 'Kundenauftrag', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0),
(5201, 'Lastschriftverfahren', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0),
(5301, 'Serienbrief', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0);

INSERT INTO partner (NRPAR00, BKPAR00, TXADZ011, TXADZ021, TXADZ031, Saldiert, CDVSA00) VALUES
(100004, 'Person Anna', 'Anna Person', 'Gartenweg 2', '8400 Winterthur', 0, 0);

INSERT INTO edex_sb_serienbrief (serienbriefnr, bezeichnung, dokumentdatum, erstellt_am, aktiv, status, dokumenttypnr,
    bestaetigt) VALUES
(9001, 'Zinsanpassung', NOW(), NOW(), 1, 1, 5301, 2),
(9002, 'Gebührenänderung', NOW(), NOW(), 1, 1, 5301, 2);
