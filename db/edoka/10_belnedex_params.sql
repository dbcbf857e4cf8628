-- Parameter von EDKB08 (BELNEDEX), gelesen von ClsParameters.Loadparameters (eine Zeile je Programm).
CREATE TABLE edkb08_parameter (
  Programm            VARCHAR(20)  NOT NULL PRIMARY KEY,
  Inputverzeichnis    VARCHAR(255) NOT NULL,
  TempPfad            VARCHAR(255) NOT NULL,
  sikind              VARCHAR(255) NOT NULL,
  MailAdresseOK       VARCHAR(255) NOT NULL DEFAULT '',
  MailAdresseNOK      VARCHAR(255) NOT NULL DEFAULT '',
  DeleteOriginalfiles INT          NOT NULL DEFAULT 0,
  AvaloqAdresse       VARCHAR(255) NOT NULL DEFAULT ''
);

-- Ordner auf dieser Maschine (mit abschliessendem /, die Dateinamen werden angehängt).
INSERT INTO edkb08_parameter VALUES
  ('EDKB08', '/tmp/edkb08/input/', '/tmp/edkb08/temp/', '/tmp/edkb08/sik/',
   'edkb08-ok@bank.example', 'edkb08-nok@bank.example', 0, 'http://127.0.0.1:18081/');
