''' <summary>
''' Checks that ArtikelSucheSQL resolves articles from every kind of key and reports their block
''' flags. Each test opens its own fresh database and seeds it with INSERTs after InitProgram.
''' InitProgram must run before the first search, because it makes this connection global
''' (objActiveConnection). Lookups go through Suche, which turns the Boolean result and the ByRef
''' ident into one number, so each case is a single assertion.
''' </summary>
<Collection("Datenbank")>
Public Class ArtikelSucheTests
    Private Shared Function Suche(ByVal Key As String, Optional ByVal KeyArt As Integer = Unbekannt, Optional ByVal DeaktiveAusschliessen As Boolean = True) As Long
        Dim Ident As Long
        ' Ident is read only when the call reports success. Otherwise the helper returns -1, which
        ' no seeded article uses.
        If ArtikelSucheSQL("P1", Key, Ident, True, KeyArt, DeaktiveAusschließen:=DeaktiveAusschliessen) Then Return Ident
        Return -1
    End Function

    <Fact>
    Public Sub ArtikelSucheSQL_FindetJedeSchluesselart()
        Using con = NeueDatenbank()
            InitProgram(con)
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,Artikelnummer,ISBN,Matchcode,EigeneArtikelNummer,Warengruppe) VALUES(1,'A0000001','9780306406157','Faust;Goethe','EIGEN17','WG1')")
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,Artikelnummer,ISBN,Matchcode,Warengruppe,Artikel_deaktiv) VALUES(2,'A0000002','9783161484100','Faust II;Goethe','WG2',1)")
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,Artikelnummer,ISBN,Matchcode,Warengruppe) VALUES(3,'A0000003','4006381333931','Zauberberg;Mann','WG3')")
            ' The ISBN-10 0306406152 finds article 1, which is stored only under the EAN
            ' 9780306406157, and the hyphenated EAN finds it too. So both forms match and the
            ' separators are ignored.
            Assert.Equal(1, Suche("0306406152"))
            Assert.Equal(1, Suche("9780306406157"))
            Assert.Equal(1, Suche("978-0-306-40615-7"))
            Assert.Equal(3, Suche("4006381333931"))
            Assert.Equal(1, Suche("A0000001"))
            Assert.Equal(1, Suche("EIGEN17"))
            Assert.Equal(3, Suche("Zauberberg"))
            Assert.Equal(1, Suche("WG1", Warengruppe))
            Assert.Equal(-1, Suche("Unbekannt"))
            ' Article 2 has Artikel_deaktiv=1, so its EAN finds nothing until deactivated articles
            ' are allowed in the next assertion.
            Assert.Equal(-1, Suche("9783161484100"))
            Assert.Equal(2, Suche("9783161484100", DeaktiveAusschliessen:=False))
            ' With article 2 allowed, "Faust" fits both 'Faust;Goethe' and 'Faust II;Goethe', and
            ' no ident comes back. Excluding article 2 again leaves article 1 as the one hit.
            Assert.Equal(-1, Suche("Faust", DeaktiveAusschliessen:=False))
            Assert.Equal(1, Suche("Faust"))
            ' The doubled quote stores O'Brien, so the search for "O'Brien" must quote the
            ' apostrophe itself. A0000099 sits only in EigeneArtikelNummer, not in Artikelnummer.
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,Matchcode,EigeneArtikelNummer) VALUES(4,'O''Brien;Flann','A0000099')")
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,ISBN) VALUES(6,'9771234567003')")
            Ausfuehren(con, "INSERT INTO Artikel_SerienNr(Artikelident,ArtikelKey) VALUES(3,'S1234567')")
            Assert.Equal(4, Suche("O'Brien"))
            Assert.Equal(4, Suche("A0000099"))
            Assert.Equal(6, Suche("9771234567003"))
            ' Serial numbers live in Artikel_SerienNr and are found only with KeyArt
            ' Serien_Nummer.
            Assert.Equal(3, Suche("S1234567", Serien_Nummer))
            Assert.Equal(-1, Suche("S7654321", Serien_Nummer))
        End Using
    End Sub

    <Fact>
    Public Sub ArtikelSucheSQL_GibtSperrenZurueck()
        Using con = NeueDatenbank()
            InitProgram(con)
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,Artikelnummer,ISBN,Matchcode,Artikel_blockieren,Warengruppe_Blockieren,Matchcode_Blockieren) VALUES(5,'A0000005','9780306406157','Faust;Goethe',1,1,1)")
            Dim Ident As Long, Art, VK, WG, MC As Boolean
            ' Article 5 sets three block columns but no VK block, so Art, WG and MC come back True
            ' and VK comes back False.
            Assert.True(ArtikelSucheSQL("P1", "Faust", Ident, True, Unbekannt, False, False, False, Art, VK, WG, MC))
            Assert.Equal(5, Ident)
            Assert.True(Art)
            Assert.False(VK)
            Assert.True(WG)
            Assert.True(MC)
            ' Seeding the opposite values shows that the second call overwrites both outputs
            ' rather than leaving them as they were.
            Ident = 0 : Art = False : VK = True
            Assert.True(ArtikelSucheSQL("P1", "9780306406157", Ident, True, Unbekannt, False, False, False, Art, VK))
            Assert.True(Art)
            Assert.False(VK)
        End Using
    End Sub

    <Fact>
    Public Sub OpenRecordset_UndSuchApis()
        Using con = NeueDatenbank()
            Ausfuehren(con, "INSERT INTO Artikel_ISBN_Stapel(ISBN) VALUES('1'),('2')")
            ' OpenRecordset takes the connection explicitly, so it works here without InitProgram.
            ' Tables(0) holds the result rows.
            Assert.Equal(2, OpenRecordset("SELECT * FROM Artikel_ISBN_Stapel", con).Tables(0).Rows.Count)
            InitListSuchApis()
            RegisterSuchApi(New clsKNVAPI)
        End Using
    End Sub
End Class
