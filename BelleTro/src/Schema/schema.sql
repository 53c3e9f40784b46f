-- The program's database: every table, view and column that its SQL names. Plain SQL that the
-- SQL Server stand-in (stubs/sqlserver) runs when it creates a database.
CREATE TABLE Vorgaben (Feldname nvarchar(100) NOT NULL, Wert varchar(200));

CREATE TABLE Umrechnungskurse (WKZ nvarchar(10) NOT NULL UNIQUE, FaktorNachEUR float NOT NULL);

CREATE TABLE Rundung (AuftragNr nvarchar(50) NOT NULL DEFAULT '', V float NOT NULL, B float NOT NULL, A int NOT NULL);

CREATE TABLE VerlagsNummern (VerlagsNr nvarchar(8) NOT NULL UNIQUE, LandKZLänge int NOT NULL DEFAULT 1);

CREATE TABLE Artikel (
    Artikelident integer PRIMARY KEY AUTOINCREMENT,
    Artikelnummer nvarchar(20) NOT NULL DEFAULT '',
    EigeneArtikelNummer nvarchar(50) NOT NULL DEFAULT '',
    Artikelart int NOT NULL DEFAULT 0,
    ISBN nvarchar(20) NOT NULL DEFAULT '',
    ISBN_Text nvarchar(20) NOT NULL DEFAULT '',
    Bezeichnung nvarchar(255) NOT NULL DEFAULT '',
    Untertitel nvarchar(255) NOT NULL DEFAULT '',
    Autor nvarchar(60) NOT NULL DEFAULT '',
    Verlag nvarchar(50) NOT NULL DEFAULT '',
    BandNr nvarchar(25) NOT NULL DEFAULT '',
    Barsortiment nvarchar(20) NOT NULL DEFAULT '',
    ErschJahr nvarchar(30) NOT NULL DEFAULT '',
    Preisinfo nvarchar(50) NOT NULL DEFAULT '',
    Auflage nvarchar(50) NOT NULL DEFAULT '',
    Einband nvarchar(5) NOT NULL DEFAULT '',
    EinheitText nvarchar(10) NOT NULL DEFAULT '',
    Matchcode nvarchar(50) NOT NULL DEFAULT '',
    Reihe nvarchar(50) NOT NULL DEFAULT '',
    Seriennummer nvarchar(50) NOT NULL DEFAULT '',
    Warengruppe nvarchar(6) NOT NULL DEFAULT '',
    WarGrIndex nvarchar(1) NOT NULL DEFAULT '',
    VK money NOT NULL DEFAULT 0,
    MWST int NOT NULL DEFAULT 0,
    Preisbindung int NOT NULL DEFAULT 0,
    Gewicht float NOT NULL DEFAULT 0,
    [Min Bestand] float NOT NULL DEFAULT 0,
    [Max Bestand] float NOT NULL DEFAULT 0,
    SkontoFähig int NOT NULL DEFAULT 0,
    VerpackEinh float NOT NULL DEFAULT 0,
    Bestand float,
    LastUpdate datetime,
    Artikel_deaktiv bit NOT NULL DEFAULT 0,
    Artikel_blockieren bit NOT NULL DEFAULT 0,
    VK_blockieren bit NOT NULL DEFAULT 0,
    Warengruppe_Blockieren bit NOT NULL DEFAULT 0,
    Matchcode_Blockieren bit NOT NULL DEFAULT 0);

CREATE VIEW SArtikel_Suche AS SELECT Artikel.*, Artikel.ISBN AS EAN FROM Artikel;

CREATE TABLE [Artikel Einkauf] (
    Artikelident int NOT NULL,
    LieferantNr int NOT NULL,
    TitelNr nvarchar(50) NOT NULL DEFAULT '',
    Meldeschlüssel nvarchar(50) NOT NULL DEFAULT '',
    BestellNr nvarchar(50) NOT NULL DEFAULT '',
    EK money NOT NULL DEFAULT 0,
    Hauptlieferant bit NOT NULL DEFAULT 0,
    LetzterEintrag datetime);

CREATE TABLE Artikel_SerienNr (Artikelident int NOT NULL, ArtikelKey nvarchar(50) NOT NULL);

CREATE TABLE SonstPreise (Artikelident int NOT NULL, WKZ nvarchar(10) NOT NULL, EKNetto money NOT NULL DEFAULT 0, Rabatt float NOT NULL DEFAULT 0, VK money NOT NULL DEFAULT 0, MWST int NOT NULL DEFAULT 0);

CREATE TABLE Artikel_KNV_Biblio (ProgID nvarchar(50) NOT NULL, SortID int NOT NULL DEFAULT 0, LieferantNr int NOT NULL, VKN nvarchar(20) NOT NULL DEFAULT '', Login nvarchar(50) NOT NULL DEFAULT '', Pwd nvarchar(50) NOT NULL DEFAULT '', CDDB nvarchar(50) NOT NULL DEFAULT '', PfadZuCD nvarchar(255) NOT NULL DEFAULT '');

CREATE TABLE Artikel_VLB_Biblio (ProgID nvarchar(50) NOT NULL, SortID int NOT NULL DEFAULT 0, LieferantNr int NOT NULL, CDDB nvarchar(50) NOT NULL DEFAULT '', Login nvarchar(50) NOT NULL DEFAULT '', Pwd nvarchar(50) NOT NULL DEFAULT '', PfadZuCD nvarchar(255) NOT NULL DEFAULT '');

CREATE TABLE TMP_Artikel_SucheErgebnis (ProgID nvarchar(50) NOT NULL, EAN nvarchar(20) NOT NULL, Artikelident int NOT NULL DEFAULT 0);

CREATE TABLE TMP_Artikel_LetztImportierte_verarbeiten (ProgID nvarchar(50) NOT NULL, LfdNr int NOT NULL, Artikelident int NOT NULL, LieferantNr int NOT NULL DEFAULT 0);

CREATE TABLE WarGrZuordnung_Quavetix_KNO (WarGr_KNO nvarchar(10) NOT NULL, WarGr_QuaveTix nvarchar(6));

CREATE TABLE Artikel_ISBN_Stapel (ISBN nvarchar(20) NOT NULL);

CREATE VIEW Artikel_ISBNStapel AS SELECT * FROM Artikel_ISBN_Stapel;
