-- Creates an empty article and returns its new Artikelnummer: "A" and seven digits.
INSERT INTO Artikel (Artikelnummer) VALUES ('');
UPDATE Artikel SET Artikelnummer = 'A' || substr('0000000' || Artikelident, -7) WHERE Artikelident = last_insert_rowid();
SELECT Artikelnummer FROM Artikel WHERE Artikelident = last_insert_rowid();
