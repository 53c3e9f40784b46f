-- Stand-in data for Form2's database librasvva (ProgID 071013091241), run when the SQL Server
-- stand-in creates it: the wholesaler source points at the web-service stand-in (stubs/knv).
INSERT INTO Artikel_KNV_Biblio (ProgID, SortID, LieferantNr, VKN, Login, Pwd, CDDB) VALUES ('071013091241', 1, 80001, '12345', 'belletro', 'belletro', 'KNV');
