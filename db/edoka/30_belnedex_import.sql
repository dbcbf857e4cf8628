-- BELNEDEX (EDKB08): what a delimited index file with ADD rows calls in the archive (MariaDB form).
-- Origins (FA_APPL) and their foreign document types (FA_Dokumenttyp), partners, contracts (VV), document
-- types, employees, the key table, COLD index, document values and status sequences, with seed rows.
-- The generated classes in 002_BELNEDEX/src/edokadb bind parameters by name (@sdokumentid …) and read
-- @iErrorCode; their tables take the column order of the classes' parameter lists.
-- Columns are written with a table alias: an unqualified name that is also a parameter means the parameter.

-- Origin applications, columns by position as the code reads them: 0 number, 1 code, 2 EDOKA employee,
-- 3 DTO command (%1 = report path, run with /bin/sh); by name log_per_mail, log_mit_dto, Mail_Periodizitaet,
-- outputformat (CSV, TXT, XML).
CREATE TABLE fa_appl (
    ApplNr int NOT NULL PRIMARY KEY, Bezeichnung varchar(50), EDOKA_Mitarbeiter int, DTO_Parameter varchar(1024),
    Reserve_1 varchar(50), Reserve_2 varchar(255), Inputverzeichnis varchar(255), Log_Per_Mail tinyint(1),
    Log_In_DB tinyint(1), Log_Mit_DTO tinyint(1), Mail_Empfaneger varchar(255), Mail_Periodizitaet int,
    Verarbeitungsart int, erstellt_am datetime, mutiert_am datetime, mutierer int, aktiv tinyint(1), mandantnr int,
    OutputFormat varchar(50)
);

-- Foreign document type of an origin (index column 11) -> EDOKA document type.
CREATE TABLE fa_dokumenttyp (
    Eintragnr int NOT NULL AUTO_INCREMENT PRIMARY KEY, ApplNr int, FA_Dokumenttyp varchar(255),
    EDOKA_Dokumenttyp int, Aktiv int, erstellt_am datetime, mutiert_am datetime, Mutierer int
);

-- Saldiert and CDVSA00 are read without a NULL check: never NULL (a prospect partner is not saldiert).
CREATE TABLE partner (
    IDMSG00 varchar(8), DMMSG00 varchar(50), ZTMSG00 varchar(12), BEPGM00 varchar(8), CDBNK00 varchar(8),
    NRPAR00 int NOT NULL PRIMARY KEY, BKPAR00 varchar(255), NRFOG012 int, BEBAN012 varchar(150),
    NRFOG022 varchar(35), BEBAN022 varchar(150), TXADZ012 varchar(255), TXADZ022 varchar(255),
    TXADZ032 varchar(255), TXADZ042 varchar(255), TXADZ052 varchar(255), TXADZ062 varchar(255),
    TXADZ072 varchar(255), NRPARAD varchar(50), NRADR00 varchar(50), NRFOG011 varchar(50), BEBAN011 varchar(150),
    NRFOG21 varchar(4), BEBAN21 varchar(150), TXADZ011 varchar(255), TXADZ021 varchar(255), TXADZ031 varchar(255),
    TXADZ041 varchar(255), TXADZ051 varchar(255), TXADZ061 varchar(255), TXADZ071 varchar(255),
    CDBAL00 varchar(1), CDVIG00 varchar(1), SAVRS00 varchar(1), TSMUT00 varchar(26), VDMUTER varchar(8),
    TXRes00 varchar(50), Saldiert tinyint(1) NOT NULL, AZEPL00 int, CDVSA00 tinyint(1) NOT NULL, validto datetime
);

-- Columns the class reads without a NULL check are NOT NULL here.
CREATE TABLE dokumenttyp (
    dokumenttypnr int NOT NULL PRIMARY KEY, bezeichnung varchar(255), beschreibung varchar(255),
    zu_vercolden tinyint(1) NOT NULL DEFAULT 0, zu_retournieren tinyint(1) NOT NULL DEFAULT 0,
    eingang_ersetzt_ausgang tinyint(1) NOT NULL DEFAULT 0, wird_importiert tinyint(1) NOT NULL DEFAULT 0,
    anzahl_tage int NOT NULL DEFAULT 0, dbearbeitungszeit int NOT NULL DEFAULT 0,
    tage_mutation int NOT NULL DEFAULT 0, partnersaldierung_statusalt tinyint(1) NOT NULL DEFAULT 0,
    wird_nicht_geloescht tinyint(1) NOT NULL DEFAULT 0, vertrauliches_dokument tinyint(1) NOT NULL DEFAULT 0,
    unterschrift_links tinyint(1) NOT NULL DEFAULT 0, unterschrift_rechts tinyint(1) NOT NULL DEFAULT 0,
    monate_bis_zur_archivierung int NOT NULL DEFAULT 0, aufbewahrungsfrist_elektronisch int NOT NULL DEFAULT 0,
    aufbewahrungsfrist_physisch int NOT NULL DEFAULT 0, mandantnr int, aktiv tinyint(1), erstellt_am datetime,
    mutiert_am datetime, mutierer int, office_vorlagenr int, dokumentart_kundendossier int,
    dokumentart_neuerstellung int, dokumentart_retournierung int, dokumentart_coldausgang int NOT NULL DEFAULT 0,
    dokumentart_coldeingang int NOT NULL DEFAULT 0, dokumentart_host int, dokumentart_weitere int,
    dokumentart_nativ int, prozessnr int, prozessnr1 int, amsdokument tinyint(1) NOT NULL DEFAULT 0,
    hostdokument tinyint(1), hostdokumenttyp varchar(50), cold_folder int, physisches_archiv int,
    dokumentstatus int, Dokument_wird_erstellt tinyint(1), Dokument_wird_retourniert tinyint(1),
    cold_ersetzen tinyint(1), email_versand tinyint(1), funktionen_zuweisen tinyint(1),
    dokumentstatus_barcode int, nurnative tinyint(1), Owner int, vertrag tinyint(1), objektbezeichnungnr int,
    bedingtretournierbar tinyint(1), doktypbedingteretournierung int, tagebisvernichtungbedingteretournierung int
);

-- Contracts: NEVVG00 is the contract number padded to 12 digits.
CREATE TABLE vv (
    NRVVG00 int NOT NULL PRIMARY KEY, NRPAR00 int, NAVVG00 varchar(255), NEVVG00 varchar(16)
);

CREATE TABLE mitarbeiter (
    mitarbeiternr int NOT NULL PRIMARY KEY, vorname varchar(50), name varchar(50), tgnummer varchar(50), aktiv tinyint(1)
);

-- Last key drawn per name (sp_get_dbkey @Tablename).
CREATE TABLE key_tabelle (
    keynr int NOT NULL AUTO_INCREMENT PRIMARY KEY, beschreibung varchar(255) NOT NULL UNIQUE, key_wert int NOT NULL,
    mandantnr int, aktiv tinyint(1), erstellt_am datetime, mutiert_am datetime, mutierer int
);

-- COLD folder and schema of a document type (dokumenttyp.cold_folder).
CREATE TABLE cold_folder (
    cold_folder int NOT NULL PRIMARY KEY, coldfolder varchar(255), coldschema varchar(255)
);

-- COLD index of a document, one row per index type (1 as archived, 2 for the returned document). The
-- index fields 1..13 of SP_Archiv_Update_DokumentColdIndexwert are the columns NRPAR00..BERES03 in order.
CREATE TABLE dokumentcoldindexwert (
    coldindexwertnr int NOT NULL AUTO_INCREMENT PRIMARY KEY, indextyp int, mandantnr int, dokumentid varchar(22),
    NRPAR00 varchar(255), BKPAR00 varchar(255), NAVVG00 varchar(255), BEBEZ00 varchar(255), DMSTA01 varchar(255),
    BEDAT00 varchar(255), BESTA00 varchar(255), BEORT00 varchar(255), NRDOC00 varchar(255), NRSTA00 varchar(255),
    BEGSF00 varchar(255), BEUSR00 varchar(255), BERES03 varchar(255), aktiv tinyint(1), erstellt_am datetime,
    mutiert_am datetime, mutierer int,
    UNIQUE KEY (dokumentid, indextyp)
);

-- Values of a document ("label;value"), by template field number (-90000 Applikation, -90005.. the columns).
CREATE TABLE dokument_information (
    dokumentid varchar(22) NOT NULL, vorlagenfeldnr int NOT NULL, wert varchar(255), erstellt_am datetime,
    PRIMARY KEY (dokumentid, vorlagenfeldnr)
);

-- Status sequence a new document gets, by @bck and @blsequenz. Type 3 (document captured) and 11 (ready for
-- inbox archiving) are where the import sets the document's status; EDKB02DMS moves 3 on to 4 or 5.
CREATE TABLE status_vorlage (
    bck int NOT NULL, blsequenz int NOT NULL, reihenfolge int NOT NULL, status_bezeichnungnr int, bezeichnung varchar(50),
    PRIMARY KEY (bck, blsequenz, reihenfolge)
);

DELIMITER //

CREATE PROCEDURE SP_Edoka_Import_Get_Herkunftsapplikation(Dokumenttyp varchar(255), InputAppl varchar(255))
BEGIN
    -- by the origin code of the index file (column Herkunftsapplikation); the document type is checked later
    SELECT a.* FROM fa_appl a WHERE a.aktiv = 1 AND a.Bezeichnung = InputAppl;
END//

CREATE PROCEDURE SP_Edoka_Import_Check_Dokumenttyp(Dokumenttyp varchar(255), applid int, OUT DoktypIO int)
BEGIN
    SELECT COALESCE(MAX(f.EDOKA_Dokumenttyp), 0) INTO DoktypIO FROM fa_dokumenttyp f
    WHERE f.ApplNr = applid AND f.FA_Dokumenttyp = Dokumenttyp AND f.Aktiv = 1;
END//

CREATE PROCEDURE SP_Edoka_Import_Get_EDOKA_Dokumenttyp(fadokumenttyp varchar(255), applid int, OUT edokadokumenttyp int)
BEGIN
    CALL SP_Edoka_Import_Check_Dokumenttyp(fadokumenttyp, applid, edokadokumenttyp);
END//

CREATE PROCEDURE pr_Partner_SelectOne(iNRPAR00 int, OUT iErrorCode int)
BEGIN
    SELECT p.* FROM partner p WHERE p.NRPAR00 = iNRPAR00;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_Partner_Insert(
    sIDMSG00 varchar(8), sDMMSG00 varchar(50), sZTMSG00 varchar(12), sBEPGM00 varchar(8), sCDBNK00 varchar(8),
    iNRPAR00 int, sBKPAR00 varchar(255), iNRFOG012 int, sBEBAN012 varchar(150), sNRFOG022 varchar(35),
    sBEBAN022 varchar(150), sTXADZ012 varchar(255), sTXADZ022 varchar(255), sTXADZ032 varchar(255),
    sTXADZ042 varchar(255), sTXADZ052 varchar(255), sTXADZ062 varchar(255), sTXADZ072 varchar(255),
    sNRPARAD varchar(50), sNRADR00 varchar(50), sNRFOG011 varchar(50), sBEBAN011 varchar(150),
    sNRFOG21 varchar(4), sBEBAN21 varchar(150), sTXADZ011 varchar(255), sTXADZ021 varchar(255),
    sTXADZ031 varchar(255), sTXADZ041 varchar(255), sTXADZ051 varchar(255), sTXADZ061 varchar(255),
    sTXADZ071 varchar(255), sCDBAL00 varchar(1), sCDVIG00 varchar(1), sSAVRS00 varchar(1), sTSMUT00 varchar(26),
    sVDMUTER varchar(8), sTXRes00 varchar(50), bSaldiert tinyint(1), iAZEPL00 int, bCDVSA00 tinyint(1),
    davalidto datetime, OUT iErrorCode int)
BEGIN
    INSERT INTO partner VALUES (
        sIDMSG00, sDMMSG00, sZTMSG00, sBEPGM00, sCDBNK00, iNRPAR00, sBKPAR00, iNRFOG012, sBEBAN012, sNRFOG022,
        sBEBAN022, sTXADZ012, sTXADZ022, sTXADZ032, sTXADZ042, sTXADZ052, sTXADZ062, sTXADZ072, sNRPARAD,
        sNRADR00, sNRFOG011, sBEBAN011, sNRFOG21, sBEBAN21, sTXADZ011, sTXADZ021, sTXADZ031, sTXADZ041, sTXADZ051,
        sTXADZ061, sTXADZ071, sCDBAL00, sCDVIG00, sSAVRS00, sTSMUT00, sVDMUTER, sTXRes00,
        COALESCE(bSaldiert, 0), iAZEPL00, COALESCE(bCDVSA00, 0), davalidto);
    SET iErrorCode = 0;
END//

-- nrpar00 stays 0 when the contract is unknown
CREATE PROCEDURE SP_Edoka_Import_get_vvPartner(nevvg00 varchar(16), OUT nrpar00 int)
BEGIN
    SELECT COALESCE(MAX(v.NRPAR00), 0) INTO nrpar00 FROM vv v WHERE v.NEVVG00 = nevvg00;
END//

CREATE PROCEDURE sp_get_dbkey(Tablename varchar(255), OUT dbkey int, OUT iErrorCode int)
BEGIN
    UPDATE key_tabelle k SET k.key_wert = LAST_INSERT_ID(k.key_wert + 1), k.mutiert_am = NOW()
    WHERE k.beschreibung = Tablename;
    SET iErrorCode = IF(ROW_COUNT() = 1, 0, 1), dbkey = IF(ROW_COUNT() = 1, LAST_INSERT_ID(), NULL);
END//

CREATE PROCEDURE sp_mitarbeiter_SelectWithTGNummer(stgnummer varchar(255), OUT iErrorCode int)
BEGIN
    SELECT m.* FROM mitarbeiter m WHERE m.tgnummer = stgnummer AND m.aktiv = 1;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_dokumenttyp_SelectOne(idokumenttypnr int, OUT iErrorCode int)
BEGIN
    SELECT t.* FROM dokumenttyp t WHERE t.dokumenttypnr = idokumenttypnr;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_dokument_Insert(
    sdokumentid varchar(22), imitarbeiternr int, imitarbeiternr1 int, inrpar00 int, sdokumentidn varchar(20),
    sdokumentname varchar(255), iersteller int, ierstellerteam int, daerstelltam datetime, imutierer int,
    imutierertieam int, damutiertam datetime, sspeicherort varchar(255), bgesperrt tinyint(1),
    igesperrt_durch int, dagesperrtam datetime, sbezeichnung varchar(255), sbemerkung varchar(255),
    bauserstuebernahme tinyint(1), idokumenttypnr int, bunvollstaendig tinyint(1), sbemerkunguvm varchar(255),
    bbereit_zur_archivierung tinyint(1), bausgangsarchiviert tinyint(1), dadatum_ausgangsarchivierung datetime,
    ima_ausgangsarchivierung int, bzu_retournieren tinyint(1), beingangsarchiviert tinyint(1),
    dadatum_eingangsarchivierung datetime, ima_eingangsarchivierung int, istatus_edoka_batch_ausgang int,
    istatus_edoka_batch_eingang int, sloeschgrund varchar(255), icoldstatus int, sversandadresse varchar(1024),
    ibarcodenr int, scolddokumentid varchar(255), bamsdokument tinyint(1), iverantwortlich int, izustaendiger int,
    iunterschriftlinks int, iunterschriftrechts int, ipostzustellung int, baktiv tinyint(1), istatusnr int,
    bzustaendig_kube tinyint(1), szustelladresse varchar(255), bvertraulich tinyint(1),
    daerstellungsdatum datetime, daarchivierungsdatum datetime, datermin datetime, imutiererteam int,
    sanredezustelladresse varchar(255), idokdurchkubeweitergegeben int, ibck int,
    ibearbeitungszeit_in_minuten int, imonierung_in_tagen int, iaufbewahrung_elektronisch int,
    iaufbewahrung_phaysisch int, iin_edoka_datenbank int, ibearbeitung_nach_abschluss int,
    scoldfolder varchar(255), scoldschema varchar(255), daerinnerungam datetime, sFANummer1 varchar(128),
    sFANummer2 varchar(128), bfapartnerwechsel tinyint(1), bFAStatuswechsel tinyint(1),
    bFAVerantwortlicherwechsel tinyint(1), sBedRDokumentid varchar(22), bBedRRetourniert tinyint(1),
    iBRVernichtungnachTagen int, bofficedokumentgeloescht tinyint(1), sfanummer3 varchar(128), svvnr varchar(25),
    iAnzeigeStatus int, bbl_scan tinyint(1), bbldossier tinyint(1), OUT iErrorCode int)
BEGIN
    INSERT INTO dokument VALUES (
        sdokumentid, imitarbeiternr, imitarbeiternr1, inrpar00, sdokumentidn, sdokumentname, iersteller,
        ierstellerteam, daerstelltam, imutierer, imutierertieam, damutiertam, sspeicherort, bgesperrt,
        igesperrt_durch, dagesperrtam, sbezeichnung, sbemerkung, bauserstuebernahme, idokumenttypnr,
        bunvollstaendig, sbemerkunguvm, bbereit_zur_archivierung, bausgangsarchiviert,
        dadatum_ausgangsarchivierung, ima_ausgangsarchivierung, bzu_retournieren, beingangsarchiviert,
        dadatum_eingangsarchivierung, ima_eingangsarchivierung, istatus_edoka_batch_ausgang,
        istatus_edoka_batch_eingang, sloeschgrund, icoldstatus, sversandadresse, ibarcodenr, scolddokumentid,
        bamsdokument, iverantwortlich, izustaendiger, iunterschriftlinks, iunterschriftrechts, ipostzustellung,
        baktiv, istatusnr, bzustaendig_kube, szustelladresse, bvertraulich, daerstellungsdatum,
        daarchivierungsdatum, datermin, imutiererteam, sanredezustelladresse, idokdurchkubeweitergegeben, ibck,
        ibearbeitungszeit_in_minuten, imonierung_in_tagen, iaufbewahrung_elektronisch, iaufbewahrung_phaysisch,
        iin_edoka_datenbank, ibearbeitung_nach_abschluss, scoldfolder, scoldschema, daerinnerungam, sFANummer1,
        sFANummer2, bfapartnerwechsel, bFAStatuswechsel, bFAVerantwortlicherwechsel, sBedRDokumentid,
        bBedRRetourniert, iBRVernichtungnachTagen, bofficedokumentgeloescht, sfanummer3, svvnr, iAnzeigeStatus,
        bbl_scan, bbldossier);
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_dokument_Update(
    sdokumentid varchar(22), imitarbeiternr int, imitarbeiternr1 int, inrpar00 int, sdokumentidn varchar(20),
    sdokumentname varchar(255), iersteller int, ierstellerteam int, daerstelltam datetime, imutierer int,
    imutierertieam int, damutiertam datetime, sspeicherort varchar(255), bgesperrt tinyint(1),
    igesperrt_durch int, dagesperrtam datetime, sbezeichnung varchar(255), sbemerkung varchar(255),
    bauserstuebernahme tinyint(1), idokumenttypnr int, bunvollstaendig tinyint(1), sbemerkunguvm varchar(255),
    bbereit_zur_archivierung tinyint(1), bausgangsarchiviert tinyint(1), dadatum_ausgangsarchivierung datetime,
    ima_ausgangsarchivierung int, bzu_retournieren tinyint(1), beingangsarchiviert tinyint(1),
    dadatum_eingangsarchivierung datetime, ima_eingangsarchivierung int, istatus_edoka_batch_ausgang int,
    istatus_edoka_batch_eingang int, sloeschgrund varchar(255), icoldstatus int, sversandadresse varchar(1024),
    ibarcodenr int, scolddokumentid varchar(255), bamsdokument tinyint(1), iverantwortlich int, izustaendiger int,
    iunterschriftlinks int, iunterschriftrechts int, ipostzustellung int, baktiv tinyint(1), istatusnr int,
    bzustaendig_kube tinyint(1), szustelladresse varchar(255), bvertraulich tinyint(1),
    daerstellungsdatum datetime, daarchivierungsdatum datetime, datermin datetime, imutiererteam int,
    sanredezustelladresse varchar(255), idokdurchkubeweitergegeben int, ibck int,
    ibearbeitungszeit_in_minuten int, imonierung_in_tagen int, iaufbewahrung_elektronisch int,
    iaufbewahrung_phaysisch int, iin_edoka_datenbank int, ibearbeitung_nach_abschluss int,
    scoldfolder varchar(255), scoldschema varchar(255), daerinnerungam datetime, sFANummer1 varchar(128),
    sFANummer2 varchar(128), bfapartnerwechsel tinyint(1), bFAStatuswechsel tinyint(1),
    bFAVerantwortlicherwechsel tinyint(1), sBedRDokumentid varchar(22), bBedRRetourniert tinyint(1),
    iBRVernichtungnachTagen int, bofficedokumentgeloescht tinyint(1), sfanummer3 varchar(128), svvnr varchar(25),
    iAnzeigeStatus int, bbl_scan tinyint(1), bbldossier tinyint(1), OUT iErrorCode int)
BEGIN
    -- the whole row, as the class sends every field
    IF EXISTS (SELECT 1 FROM dokument d WHERE d.dokumentid = sdokumentid) THEN
        REPLACE INTO dokument VALUES (
            sdokumentid, imitarbeiternr, imitarbeiternr1, inrpar00, sdokumentidn, sdokumentname, iersteller,
            ierstellerteam, daerstelltam, imutierer, imutierertieam, damutiertam, sspeicherort, bgesperrt,
            igesperrt_durch, dagesperrtam, sbezeichnung, sbemerkung, bauserstuebernahme, idokumenttypnr,
            bunvollstaendig, sbemerkunguvm, bbereit_zur_archivierung, bausgangsarchiviert,
            dadatum_ausgangsarchivierung, ima_ausgangsarchivierung, bzu_retournieren, beingangsarchiviert,
            dadatum_eingangsarchivierung, ima_eingangsarchivierung, istatus_edoka_batch_ausgang,
            istatus_edoka_batch_eingang, sloeschgrund, icoldstatus, sversandadresse, ibarcodenr, scolddokumentid,
            bamsdokument, iverantwortlich, izustaendiger, iunterschriftlinks, iunterschriftrechts, ipostzustellung,
            baktiv, istatusnr, bzustaendig_kube, szustelladresse, bvertraulich, daerstellungsdatum,
            daarchivierungsdatum, datermin, imutiererteam, sanredezustelladresse, idokdurchkubeweitergegeben, ibck,
            ibearbeitungszeit_in_minuten, imonierung_in_tagen, iaufbewahrung_elektronisch, iaufbewahrung_phaysisch,
            iin_edoka_datenbank, ibearbeitung_nach_abschluss, scoldfolder, scoldschema, daerinnerungam, sFANummer1,
            sFANummer2, bfapartnerwechsel, bFAStatuswechsel, bFAVerantwortlicherwechsel, sBedRDokumentid,
            bBedRRetourniert, iBRVernichtungnachTagen, bofficedokumentgeloescht, sfanummer3, svvnr, iAnzeigeStatus,
            bbl_scan, bbldossier);
    END IF;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_dokument_SelectOne(sdokumentid varchar(22), OUT iErrorCode int)
BEGIN
    SELECT d.* FROM dokument d WHERE d.dokumentid = sdokumentid;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE sp_archiv_getschema_doc(dokumenttypnr varchar(22))
BEGIN
    SELECT c.coldfolder, c.coldschema FROM dokumenttyp t JOIN cold_folder c ON c.cold_folder = t.cold_folder
    WHERE t.dokumenttypnr = dokumenttypnr;
END//

CREATE PROCEDURE sp_edoka_import_update_fanummer(dokumentid varchar(225), fanummer1 varchar(225),
    fanummer2 varchar(225), fanummer3 varchar(225))
BEGIN
    UPDATE dokument d SET d.FANummer1 = fanummer1, d.FANummer2 = fanummer2, d.fanummer3 = fanummer3
    WHERE d.dokumentid = dokumentid;
END//

-- (Re)writes the COLD index of one index type from the document and its partner.
CREATE PROCEDURE SP_Dokument_Cold_Index(dokumentid varchar(22), indextyp int)
BEGIN
    DELETE c FROM dokumentcoldindexwert c WHERE c.dokumentid = dokumentid AND c.indextyp = indextyp;
    INSERT INTO dokumentcoldindexwert (indextyp, mandantnr, dokumentid, NRPAR00, BKPAR00, BEBEZ00, BEDAT00, BESTA00,
        NRDOC00, aktiv, erstellt_am, mutiert_am, mutierer)
    SELECT indextyp, 1, d.dokumentid, d.nrpar00, p.BKPAR00, d.bezeichnung, DATE_FORMAT(d.erstellungsdatum, '%d.%m.%Y'),
        'Aktuell', d.dokumentid, 1, NOW(), NOW(), d.mutierer
    FROM dokument d LEFT JOIN partner p ON p.NRPAR00 = d.nrpar00 WHERE d.dokumentid = dokumentid;
END//

CREATE PROCEDURE SP_Archiv_Update_DokumentColdIndexwert(dokumentid varchar(255), indextyp int, indexfeld int,
    wert varchar(255))
BEGIN
    IF indexfeld BETWEEN 1 AND 13 THEN
        INSERT IGNORE INTO dokumentcoldindexwert (indextyp, mandantnr, dokumentid, aktiv, erstellt_am)
        VALUES (indextyp, 1, dokumentid, 1, NOW());
        EXECUTE IMMEDIATE CONCAT('UPDATE dokumentcoldindexwert SET ', ELT(indexfeld, 'NRPAR00', 'BKPAR00', 'NAVVG00',
            'BEBEZ00', 'DMSTA01', 'BEDAT00', 'BESTA00', 'BEORT00', 'NRDOC00', 'NRSTA00', 'BEGSF00', 'BEUSR00', 'BERES03'),
            ' = ?, mutiert_am = NOW() WHERE dokumentid = ? AND indextyp = ?') USING wert, dokumentid, indextyp;
    END IF;
END//

CREATE PROCEDURE SP_Dokument_Information_Wert(dokumentid varchar(22), vorlagenfeldnr int, value varchar(255))
BEGIN
    INSERT INTO dokument_information VALUES (dokumentid, vorlagenfeldnr, value, NOW())
    ON DUPLICATE KEY UPDATE wert = VALUES(wert);
END//

-- The status rows of a new document, from the sequence for @bck / @blsequenz (missing ones count as 0).
CREATE PROCEDURE sp_dokumentberabeigung_status_erstellen(dokumentid varchar(22), bck int, blsequenz int)
BEGIN
    INSERT INTO dokument_status (dokumenitid, status_bezeichnungnr, bezeichnung, reihenfolge, aktiv, erstellt_am)
    SELECT dokumentid, v.status_bezeichnungnr, v.bezeichnung, v.reihenfolge, 1, NOW() FROM status_vorlage v
    WHERE v.bck = COALESCE(bck, 0) AND v.blsequenz = COALESCE(blsequenz, 0) ORDER BY v.reihenfolge;
END//

-- Column 0 the status number, column 2 its type, in sequence order.
CREATE PROCEDURE sp_edoka_import_get_dokumentstatus(dokumentid varchar(22))
BEGIN
    SELECT s.dokument_statusnr, s.bezeichnung, s.status_bezeichnungnr FROM dokument_status s
    WHERE s.dokumenitid = dokumentid ORDER BY s.dokument_statusnr;
END//

CREATE PROCEDURE pr_statushistory_Insert(
    istatushistorynr int, istatus int, imandantnr int, baktiv tinyint(1), daerstellt_am datetime,
    damutiert_am datetime, imutierer int, sdokumentid varchar(22), iverantwortlich int, OUT iErrorCode int)
BEGIN
    INSERT INTO statushistory VALUES (
        istatushistorynr, istatus, imandantnr, baktiv, daerstellt_am, damutiert_am, imutierer, sdokumentid,
        iverantwortlich);
    SET iErrorCode = 0;
END//

DELIMITER ;

-- Seed rows. Three origins for trying, one per report format; each hands its report to a copy into
-- /tmp/edkb08/dto/.
INSERT INTO fa_appl (ApplNr, Bezeichnung, EDOKA_Mitarbeiter, DTO_Parameter, Inputverzeichnis, Log_Per_Mail, Log_In_DB,
    Log_Mit_DTO, Mail_Empfaneger, Mail_Periodizitaet, Verarbeitungsart, erstellt_am, aktiv, mandantnr, OutputFormat) VALUES
(801, 'IMP_CSV', 9999, 'mkdir -p /tmp/edkb08/dto && cp "%1" /tmp/edkb08/dto/', '/tmp/edkb08/input/', 0, 1, 1, '', 0, 1, NOW(), 1, 1, 'CSV'),
(802, 'IMP_TXT', 9999, 'mkdir -p /tmp/edkb08/dto && cp "%1" /tmp/edkb08/dto/', '/tmp/edkb08/input/', 0, 1, 1, '', 0, 1, NOW(), 1, 1, 'TXT'),
(803, 'IMP_XML', 9999, 'mkdir -p /tmp/edkb08/dto && cp "%1" /tmp/edkb08/dto/', '/tmp/edkb08/input/', 0, 1, 1, '', 0, 1, NOW(), 1, 1, 'XML'),
(804, 'UVM', 9999, '', '/tmp/edkb08/input/', 0, 1, 0, '', 0, 1, NOW(), 1, 1, 'CSV');

INSERT INTO fa_dokumenttyp (ApplNr, FA_Dokumenttyp, EDOKA_Dokumenttyp, Aktiv, erstellt_am) VALUES
(801, 'KONTOAUSZUG', 5001, 1, NOW()), (801, 'KORRESPONDENZ', 5002, 1, NOW()),
(802, 'KONTOAUSZUG', 5001, 1, NOW()), (802, 'KORRESPONDENZ', 5002, 1, NOW()),
(803, 'KONTOAUSZUG', 5001, 1, NOW()), (803, 'KORRESPONDENZ', 5002, 1, NOW()),
(804, 'KORRESPONDENZ', 5002, 1, NOW());

INSERT INTO cold_folder VALUES (1, 'EDOKA_IMPORT', 'EDKB08');

INSERT INTO dokumenttyp (dokumenttypnr, bezeichnung, zu_vercolden, zu_retournieren, wird_importiert, anzahl_tage,
    dbearbeitungszeit, tage_mutation, aufbewahrungsfrist_elektronisch, aufbewahrungsfrist_physisch, mandantnr, aktiv,
    cold_folder, Dokument_wird_erstellt, Dokument_wird_retourniert) VALUES
(5001, 'Kontoauszug', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0),
(5002, 'Korrespondenz', 1, 0, 1, 0, 0, 0, 10, 10, 1, 1, 1, 0, 0);

INSERT INTO partner (NRPAR00, BKPAR00, TXADZ011, TXADZ021, TXADZ031, Saldiert, CDVSA00) VALUES
(100001, 'Muster AG', 'Muster AG', 'Bahnhofstrasse 1', '8001 Zürich', 0, 0),
(100002, 'Beispiel GmbH', 'Beispiel GmbH', 'Seeweg 5', '6000 Luzern', 0, 0),
(100003, 'Vertrag Hans', 'Hans Vertrag', 'Dorfstrasse 9', '3000 Bern', 0, 0);

INSERT INTO vv (NRVVG00, NRPAR00, NAVVG00, NEVVG00) VALUES (1, 100003, 'Vermögensverwaltung Vertrag', '000000012345');

INSERT INTO mitarbeiter VALUES (9999, 'EDKB08', 'Import', 'EDKB08', 1), (1234, 'Hans', 'Meier', 'TG1234', 1);

-- statushistory: far above the numbers EDKB02DMS draws with AUTO_INCREMENT; Interessent: prospect partners.
INSERT INTO key_tabelle (beschreibung, key_wert, mandantnr, aktiv, erstellt_am) VALUES
('dokument', 0, 1, 1, NOW()), ('statushistory', 1000000, 1, 1, NOW()), ('Interessent', 800000, 1, 1, NOW()),
('mehrfachscann', 0, 1, 1, NOW());

INSERT INTO status_vorlage VALUES
(0, 0, 1, 1, 'erstellt'), (0, 0, 2, 3, 'Dokument erfasst'), (0, 0, 3, 5, 'archiviert'),
(1, 0, 1, 1, 'erstellt'), (1, 0, 2, 2, 'versandt'), (1, 0, 3, 3, 'Barcodedokument erfasst'), (1, 0, 4, 5, 'archiviert'),
(0, 1, 1, 1, 'erstellt'), (0, 1, 2, 3, 'Dokument erfasst'), (0, 1, 3, 5, 'archiviert'),
(1, 1, 1, 1, 'erstellt'), (1, 1, 2, 2, 'versandt'), (1, 1, 3, 3, 'Barcodedokument erfasst'), (1, 1, 4, 5, 'archiviert');
