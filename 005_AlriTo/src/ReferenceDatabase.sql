-- The reference database that DatabaseController fills through DAO (setting DataBaseLocatie names
-- the file; GebruikDataBase / UseDatabase switch it on). Its plainest working form, as SQLite:
-- the table TblDocGeg (DatabaseTabel, ID column Volgnummer = DatabaseIDKolom) and the query
-- QryDocGeg that the code reads and changes records through.
CREATE TABLE TblDocGeg (
    Volgnummer INTEGER PRIMARY KEY AUTOINCREMENT,
    DatumDocument DATETIME,
    PostInUit VARCHAR(1),
    InternVan_Aan VARCHAR(255),
    Geadresseerde VARCHAR(255),
    emailadres VARCHAR(255),
    Bijlagen VARCHAR(255),
    InternCC VARCHAR(255),
    OnsKenmerk VARCHAR(50),
    Betreft VARCHAR(255),
    Archief VARCHAR(255),
    SoortDocument VARCHAR(50)
);
CREATE VIEW QryDocGeg AS SELECT * FROM TblDocGeg;
CREATE TRIGGER QryDocGegUpdate INSTEAD OF UPDATE ON QryDocGeg BEGIN
    UPDATE TblDocGeg SET DatumDocument = NEW.DatumDocument, PostInUit = NEW.PostInUit, InternVan_Aan = NEW.InternVan_Aan,
        Geadresseerde = NEW.Geadresseerde, emailadres = NEW.emailadres, Bijlagen = NEW.Bijlagen, InternCC = NEW.InternCC,
        OnsKenmerk = NEW.OnsKenmerk, Betreft = NEW.Betreft, Archief = NEW.Archief, SoortDocument = NEW.SoortDocument
    WHERE Volgnummer = OLD.Volgnummer;
END;
