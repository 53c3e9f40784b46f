-- Stand-in data for Form2's database librasvva (ProgID 071013091241), run when the SQL Server
-- stand-in creates it: the wholesaler source points at the web-service stand-in (stubs/knv), the
-- CD source at the sample CD of the vlbapi stand-in (a path from the repository's top, where run.sh
-- starts the program).
INSERT INTO Artikel_KNV_Biblio (ProgID, SortID, LieferantNr, VKN, Login, Pwd, CDDB) VALUES ('071013091241', 1, 80001, '12345', 'belletro', 'belletro', 'KNV');
INSERT INTO Artikel_VLB_Biblio (ProgID, SortID, LieferantNr, CDDB, Login, Pwd, PfadZuCD) VALUES ('071013091241', 1, 80000, 'VLB', 'belletro', 'belletro', 'stubs/vlbapi/cd');
