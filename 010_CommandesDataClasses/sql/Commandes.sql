-- The Commandes database (MariaDB dialect): table tVente and one procedure per data class.
-- Identifiers are kept in .NET's Guid byte order (Guid.ToByteArray), as SQL Server keeps them.
-- Inside the procedures, columns are qualified with the table, since a bare name is the parameter.
CREATE DATABASE IF NOT EXISTS Commandes;
USE Commandes;

CREATE TABLE IF NOT EXISTS tVente (
  Ven_GuidID BINARY(16) NOT NULL PRIMARY KEY,
  Ven_StrNomClient VARCHAR(255),
  Ven_DatVente DATETIME(3),
  Ven_StrProduit VARCHAR(255),
  Ven_LngQuantite INT,
  Ven_LngStatus INT
);

DELIMITER ;;

CREATE OR REPLACE FUNCTION fGuidTexte(Id BINARY(16)) RETURNS CHAR(36) DETERMINISTIC
  RETURN LOWER(CONCAT(HEX(REVERSE(SUBSTR(Id, 1, 4))), '-', HEX(REVERSE(SUBSTR(Id, 5, 2))), '-',
    HEX(REVERSE(SUBSTR(Id, 7, 2))), '-', HEX(SUBSTR(Id, 9, 2)), '-', HEX(SUBSTR(Id, 11, 6))));;

CREATE OR REPLACE FUNCTION fAttributXML(Nom VARCHAR(64), Valeur TEXT) RETURNS TEXT DETERMINISTIC
  RETURN IF(Valeur IS NULL, '', CONCAT(' ', Nom, '="',
    REPLACE(REPLACE(REPLACE(REPLACE(Valeur, '&', '&amp;'), '<', '&lt;'), '>', '&gt;'), '"', '&quot;'), '"'));;

CREATE OR REPLACE PROCEDURE spI_tVente(INOUT Ven_GuidID BINARY(16), IN Ven_StrNomClient VARCHAR(255),
  IN Ven_DatVente DATETIME(3), IN Ven_StrProduit VARCHAR(255), IN Ven_LngQuantite INT, IN Ven_LngStatus INT)
BEGIN
  IF Ven_GuidID IS NULL THEN
    SET Ven_GuidID = UNHEX(REPLACE(UUID(), '-', ''));
  END IF;
  INSERT INTO tVente (Ven_GuidID, Ven_StrNomClient, Ven_DatVente, Ven_StrProduit, Ven_LngQuantite, Ven_LngStatus)
    VALUES (Ven_GuidID, Ven_StrNomClient, Ven_DatVente, Ven_StrProduit, Ven_LngQuantite, Ven_LngStatus);
END;;

CREATE OR REPLACE PROCEDURE spU_tVente(IN Ven_GuidID BINARY(16), IN Ven_StrNomClient VARCHAR(255),
  IN Ven_DatVente DATETIME(3), IN Ven_StrProduit VARCHAR(255), IN Ven_LngQuantite INT, IN Ven_LngStatus INT,
  IN ConsiderNull BOOLEAN)
BEGIN
  UPDATE tVente SET
    tVente.Ven_StrNomClient = IF(ConsiderNull OR Ven_StrNomClient IS NOT NULL, Ven_StrNomClient, tVente.Ven_StrNomClient),
    tVente.Ven_DatVente = IF(ConsiderNull OR Ven_DatVente IS NOT NULL, Ven_DatVente, tVente.Ven_DatVente),
    tVente.Ven_StrProduit = IF(ConsiderNull OR Ven_StrProduit IS NOT NULL, Ven_StrProduit, tVente.Ven_StrProduit),
    tVente.Ven_LngQuantite = IF(ConsiderNull OR Ven_LngQuantite IS NOT NULL, Ven_LngQuantite, tVente.Ven_LngQuantite),
    tVente.Ven_LngStatus = IF(ConsiderNull OR Ven_LngStatus IS NOT NULL, Ven_LngStatus, tVente.Ven_LngStatus)
  WHERE tVente.Ven_GuidID = Ven_GuidID;
END;;

CREATE OR REPLACE PROCEDURE spD_tVente(IN Ven_GuidID BINARY(16))
  DELETE FROM tVente WHERE tVente.Ven_GuidID = Ven_GuidID;;

CREATE OR REPLACE PROCEDURE spS_tVente(IN Ven_GuidID VARBINARY(16), IN ReturnXML BOOLEAN)
BEGIN
  IF ReturnXML THEN
    SELECT COALESCE(GROUP_CONCAT(CONCAT('<tVente', fAttributXML('Ven_GuidID', fGuidTexte(t.Ven_GuidID)),
        fAttributXML('Ven_StrNomClient', t.Ven_StrNomClient),
        fAttributXML('Ven_DatVente', DATE_FORMAT(t.Ven_DatVente, '%Y-%m-%dT%H:%i:%s')),
        fAttributXML('Ven_StrProduit', t.Ven_StrProduit), fAttributXML('Ven_LngQuantite', t.Ven_LngQuantite),
        fAttributXML('Ven_LngStatus', t.Ven_LngStatus), '/>') SEPARATOR ''), '') AS XML
      FROM tVente t WHERE Ven_GuidID IS NULL OR t.Ven_GuidID = Ven_GuidID;
  ELSE
    SELECT t.Ven_GuidID, t.Ven_StrNomClient, t.Ven_DatVente, t.Ven_StrProduit, t.Ven_LngQuantite, t.Ven_LngStatus
      FROM tVente t WHERE Ven_GuidID IS NULL OR t.Ven_GuidID = Ven_GuidID;
  END IF;
END;;

CREATE OR REPLACE PROCEDURE spS_tVente_Display(IN Ven_GuidID VARBINARY(16))
  SELECT t.Ven_GuidID AS ID1, t.Ven_StrNomClient AS Display
    FROM tVente t WHERE Ven_GuidID IS NULL OR t.Ven_GuidID = Ven_GuidID;;

CREATE OR REPLACE PROCEDURE spS_xObtenirProchaineCommande(INOUT Ven_GuidID BINARY(16),
  INOUT Ven_StrNomClient VARCHAR(255), INOUT Ven_DatVente DATETIME(3), INOUT Ven_StrProduit VARCHAR(255),
  INOUT Ven_LngQuantite INT)
BEGIN
  DECLARE CONTINUE HANDLER FOR NOT FOUND BEGIN END;
  SET Ven_GuidID = NULL, Ven_StrNomClient = NULL, Ven_DatVente = NULL, Ven_StrProduit = NULL, Ven_LngQuantite = NULL;
  SELECT t.Ven_GuidID, t.Ven_StrNomClient, t.Ven_DatVente, t.Ven_StrProduit, t.Ven_LngQuantite
    INTO Ven_GuidID, Ven_StrNomClient, Ven_DatVente, Ven_StrProduit, Ven_LngQuantite
    FROM tVente t WHERE t.Ven_LngStatus = 0 ORDER BY t.Ven_DatVente LIMIT 1;
END;;

CREATE OR REPLACE PROCEDURE spU_xChangerStatut(IN Ven_GuidID BINARY(16))
  UPDATE tVente SET tVente.Ven_LngStatus = 1 WHERE tVente.Ven_GuidID = Ven_GuidID;;

CREATE OR REPLACE PROCEDURE spX_xCalculComplique(INOUT NbA INT, INOUT `Date` DATETIME(3))
  SET `Date` = `Date` + INTERVAL NbA DAY;;

CREATE OR REPLACE PROCEDURE spD_xDeleteDatabase()
  DELETE FROM tVente;;

CREATE OR REPLACE PROCEDURE spX_xRebuildIndexes()
  ALTER TABLE tVente FORCE;;

DELIMITER ;

-- The SQL login of the order service.
CREATE USER IF NOT EXISTS 'account'@'localhost' IDENTIFIED BY 'password';
GRANT EXECUTE ON Commandes.* TO 'account'@'localhost';
