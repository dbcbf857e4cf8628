-- Document-type mapping EDOKA -> OnBase (MariaDB form). clsdb.Get_DokTyp_Mapping reads it with
-- "select * ... where edoka_dokumenttypnr=@dokumenttypnr"; sp_edoka_onbase @fnkt 2 (db/edoka/20_onbase.sql)
-- takes Dokumenttyp from here, else the EDOKA type number.
CREATE TABLE havi_lookup_Dokumenttyp_Mapping (
    edoka_dokumenttypnr int NOT NULL PRIMARY KEY,
    onbase_dokumenttyp varchar(100) NOT NULL,
    bezeichnung varchar(255)
);

INSERT INTO havi_lookup_Dokumenttyp_Mapping (edoka_dokumenttypnr, onbase_dokumenttyp, bezeichnung) VALUES
(2001, 'EDOKA BCK Platzhalter', 'Bedingt retournierbares Dokument'),
(1001, 'EDOKA Korrespondenz', 'Brief'),
(3002, 'EDOKA Formular', 'Formular (Excel)');
