-- BELNEDEX (EDKB08) journal (MariaDB form): one Import_Job per pass over the input folder, its entries
-- (Import_Eintrag), the rows of each index file with their document (Import_Daten) and the report (import_journal).

-- Column 7 holds the index file as delivered (clsIndexData.Index_Datei_Sichern writes it by position).
CREATE TABLE import_job (
    Import_JobNr int NOT NULL AUTO_INCREMENT PRIMARY KEY, Start_TS datetime, Ende_TS datetime, Feherhaft int,
    ApplikationNr int, Journal_Ausgeliefert int, Journal_Datum datetime, Indexdatei longblob
);

CREATE TABLE import_eintrag (
    Import_Eintragnr int NOT NULL AUTO_INCREMENT PRIMARY KEY, Import_JobNr int, TS datetime, RecordNo varchar(50),
    Partnernr varchar(50), Dateityp varchar(255), Dateiname varchar(1024), Status varchar(50), Statustext varchar(4000),
    EDOKA_Dokumentid varchar(22), EDOKA_Dokumenttyp varchar(50), Applikationsnr varchar(50), Indexdaten text,
    KEY (Import_JobNr)
);

-- Written by position (Save_ImportDaten): 1 job, 2 row of the index file, 3 the row as XML text, 4 the document,
-- 5 and 7 set to 0; 0 and 6 are left to the table.
CREATE TABLE import_daten (
    Import_Data_Nr int NOT NULL AUTO_INCREMENT PRIMARY KEY, Import_Jobnr int, RecordNo int, Indexdaten text,
    daten longblob, datenformat varchar(3), erstellt_am datetime, Status int,
    KEY (Import_Jobnr)
);

DELIMITER //

CREATE PROCEDURE pr_Import_Job_Insert(daStart_TS datetime, daEnde_TS datetime, iFeherhaft int, iApplikationNr int,
    iJournal_Ausgeliefert int, daJournal_Datum datetime, OUT iImport_JobNr int, OUT iErrorCode int)
BEGIN
    INSERT INTO import_job (Start_TS, Ende_TS, Feherhaft, ApplikationNr, Journal_Ausgeliefert, Journal_Datum)
    VALUES (daStart_TS, daEnde_TS, iFeherhaft, iApplikationNr, iJournal_Ausgeliefert, daJournal_Datum);
    SET iImport_JobNr = LAST_INSERT_ID(), iErrorCode = 0;
END//

CREATE PROCEDURE pr_Import_Job_Update(iImport_JobNr int, daStart_TS datetime, daEnde_TS datetime, iFeherhaft int,
    iApplikationNr int, iJournal_Ausgeliefert int, daJournal_Datum datetime, OUT iErrorCode int)
BEGIN
    UPDATE import_job j SET j.Start_TS = daStart_TS, j.Ende_TS = daEnde_TS, j.Feherhaft = iFeherhaft,
        j.ApplikationNr = iApplikationNr, j.Journal_Ausgeliefert = iJournal_Ausgeliefert, j.Journal_Datum = daJournal_Datum
    WHERE j.Import_JobNr = iImport_JobNr;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_Import_Job_SelectOne(iImport_JobNr int, OUT iErrorCode int)
BEGIN
    SELECT j.Import_JobNr, j.Start_TS, j.Ende_TS, j.Feherhaft, j.ApplikationNr, j.Journal_Ausgeliefert, j.Journal_Datum
    FROM import_job j WHERE j.Import_JobNr = iImport_JobNr;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_Import_Job_Delete(iImport_JobNr int, OUT iErrorCode int)
BEGIN
    DELETE j FROM import_job j WHERE j.Import_JobNr = iImport_JobNr;
    SET iErrorCode = 0;
END//

CREATE PROCEDURE pr_inport_Import_Eintrag_Insert(iImport_JobNr int, daTS datetime, sRecordNo varchar(50),
    sPartnernr varchar(50), sDateityp varchar(255), sDateiname varchar(1024), sStatus varchar(50), sStatustext varchar(4000),
    sEDOKA_Dokumentid varchar(22), sEDOKA_Dokumenttyp varchar(50), sApplikationsnr varchar(50), sIndexdaten text,
    OUT iImport_Eintragnr int, OUT iErrorCode int)
BEGIN
    INSERT INTO import_eintrag (Import_JobNr, TS, RecordNo, Partnernr, Dateityp, Dateiname, Status, Statustext,
        EDOKA_Dokumentid, EDOKA_Dokumenttyp, Applikationsnr, Indexdaten)
    VALUES (iImport_JobNr, daTS, sRecordNo, sPartnernr, sDateityp, sDateiname, sStatus, sStatustext,
        sEDOKA_Dokumentid, sEDOKA_Dokumenttyp, sApplikationsnr, sIndexdaten);
    SET iImport_Eintragnr = LAST_INSERT_ID(), iErrorCode = 0;
END//

-- The report: the entries of the latest job of this origin.
CREATE PROCEDURE import_journal(applid int)
BEGIN
    SELECT e.Import_JobNr, e.TS, e.RecordNo, e.Partnernr, e.Dateityp, e.Dateiname, e.Status, e.Statustext,
        e.EDOKA_Dokumentid
    FROM import_eintrag e
    WHERE e.Import_JobNr = (SELECT MAX(j.Import_JobNr) FROM import_job j WHERE j.ApplikationNr = applid)
    ORDER BY e.Import_Eintragnr;
END//

DELIMITER ;
