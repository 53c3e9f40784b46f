Imports System.Data.SqlClient

''' <summary>
''' Putting every test in the xUnit collection "Datenbank" keeps them from running in parallel with
''' each other, which matters because they all change process-wide state through InitProgram,
''' GlobalVar.Reload and the shared Vorgaben settings.
''' </summary>
<Collection("Datenbank")>
Public Class ArtikelEintragenTests
    ''' <summary>
    ''' Every call builds an article with the same EAN, title and author, and only VK differs, so
    ''' repeated ArtikelEintragen calls in one test refer to the same stored article.
    ''' </summary>
    Private Shared Function NeuerArtikel(ByVal VK As Double) As clsBaseQuaveTixArtikel
        Dim objArtikel As New clsBaseQuaveTixArtikel
        objArtikel.EAN.Value = "9780306406157"
        objArtikel.Titel = "Faust"
        objArtikel.Autor = "Goethe"
        objArtikel.Verlag = "Reclam"
        objArtikel.VK = VK
        objArtikel.MWST = 2
        ' The space is deliberate: the first test expects it removed and expects "KN123" to be
        ' stored as TitelNr in the [Artikel Einkauf] row for LieferantNr 80001.
        objArtikel.KNONr = "KN 123"
        objArtikel.Warengruppe = "WG9"
        objArtikel.AddPreis(0, 0, 12.5, 0, "EUR(A)")
        Return objArtikel
    End Function

    <Fact>
    Public Sub ArtikelEintragen_LegtNeuenArtikelAnUndAktualisiertIhn()
        ' Each test gets its own database, so identities start at 1 and the first article number
        ' is expected to be "A0000001".
        Using con = NeueDatenbank()
            InitProgram(con)
            Dim objArtikel = NeuerArtikel(19.95)
            ArtikelEintragen("P1", False, 4711, objArtikel, 0)
            Assert.Equal(1, objArtikel.Artikelident)
            Assert.Equal("A0000001", Wert(con, "SELECT Artikelnummer FROM Artikel"))
            Assert.Equal("9780306406157", Wert(con, "SELECT ISBN FROM Artikel"))
            Assert.Equal("978-0-306-40615-7", Wert(con, "SELECT ISBN_Text FROM Artikel"))
            Assert.Equal("Faust;Goethe", Wert(con, "SELECT Matchcode FROM Artikel"))
            Assert.Equal(19.95, Wert(con, "SELECT VK FROM Artikel"))
            Assert.Equal(12.5, Wert(con, "SELECT VK FROM SonstPreise WHERE Artikelident=1 AND WKZ='EUR(A)'"))
            Assert.Equal("KN123", Wert(con, "SELECT TitelNr FROM [Artikel Einkauf] WHERE LieferantNr=80001"))
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=4711 AND Artikelident=1")))
            Assert.Equal(1, CInt(Wert(con, "SELECT LfdNr FROM TMP_Artikel_LetztImportierte_verarbeiten")))

            ' Passing the same EAN a second time must update the existing row. The Artikel count
            ' stays 1, VK becomes 21.5, SonstPreise still holds one row, and LfdNr for ProgID "P1"
            ' rises to 2.
            Dim objWieder = NeuerArtikel(21.5)
            ArtikelEintragen("P1", False, 4711, objWieder, 0)
            Assert.Equal(1, objWieder.Artikelident)
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM Artikel")))
            Assert.Equal(21.5, Wert(con, "SELECT VK FROM Artikel"))
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM SonstPreise")))
            Assert.Equal(2, CInt(Wert(con, "SELECT MAX(LfdNr) FROM TMP_Artikel_LetztImportierte_verarbeiten WHERE ProgID='P1'")))

            ' A blocked article keeps its VK of 21.5 even though 30 is passed in, yet a third row
            ' is still written to TMP_Artikel_LetztImportierte_verarbeiten.
            Ausfuehren(con, "UPDATE Artikel SET Artikel_blockieren=1")
            ArtikelEintragen("P1", False, 4711, NeuerArtikel(30), 0)
            Assert.Equal(21.5, Wert(con, "SELECT VK FROM Artikel"))
            Assert.Equal(3, CInt(Wert(con, "SELECT COUNT(*) FROM TMP_Artikel_LetztImportierte_verarbeiten")))
        End Using
    End Sub

    <Fact>
    Public Sub ArtikelEintragen_SchreibtHochkommasUndWarengruppen()
        Using con = NeueDatenbank()
            Dim objVorgaben As New clsVorgaben(con)
            objVorgaben.SetCustomProperty("DefaultWarenGruppe", "999")
            InitProgram(con)
            Dim objArtikel = NeuerArtikel(10)
            ' The author has 61 characters: 59 letters, then "'b". The stored value is expected to
            ' be the first 60 characters, so the single apostrophe survives truncation and is not
            ' doubled.
            objArtikel.Autor = New String("a"c, 59) & "'b"
            objArtikel.WarGrIndex = "1"
            ArtikelEintragen("P1", False, 4711, objArtikel, 0)
            Assert.Equal(New String("a"c, 59) & "'", Wert(con, "SELECT Autor FROM Artikel"))
            ' Under the initial setting, the given Warengruppe "WG9" is not stored; the
            ' DefaultWarenGruppe value "999" is stored instead.
            Assert.Equal("999", Wert(con, "SELECT Warengruppe FROM Artikel"))
            Assert.Equal("1", Wert(con, "SELECT WarGrIndex FROM Artikel"))
            ' After changing the setting directly in the table, GlobalVar.Reload is called before
            ' the next ArtikelEintragen call, and the group "O'W" is then expected to be stored
            ' unchanged.
            Ausfuehren(con, "UPDATE Vorgaben SET Wert='3' WHERE Feldname='KNO_Libri_Warengruppen'")
            GlobalVar.Reload()
            objArtikel = NeuerArtikel(10)
            objArtikel.Warengruppe = "O'W"
            objArtikel.WarGrIndex = "'"
            ArtikelEintragen("P1", False, 4711, objArtikel, 0)
            Assert.Equal("O'W", Wert(con, "SELECT Warengruppe FROM Artikel"))
            Assert.Equal("'", Wert(con, "SELECT WarGrIndex FROM Artikel"))
        End Using
    End Sub

    <Fact>
    Public Sub LieferantEintragen_BehaeltGespeicherteWerte()
        Using con = NeueDatenbank()
            InitProgram(con)
            Dim objArtikel As New clsBaseQuaveTixArtikel
            objArtikel.TitelNr = "T 1"
            objArtikel.EKNetto = 7.456
            ' Passing True marks the row as Hauptlieferant. TitelNr loses its space on the object
            ' itself, and EK is rounded to two places, so 7.456 becomes 7.46.
            LieferantEintragen(9, 4711, objArtikel, True)
            Assert.Equal("T1", objArtikel.TitelNr)
            Assert.True(CBool(Wert(con, "SELECT Hauptlieferant FROM [Artikel Einkauf]")))
            Assert.Equal(7.46, Wert(con, "SELECT EK FROM [Artikel Einkauf]"))
            ' An empty TitelNr and a zero EKNetto must leave the stored "T1" and 7.46 untouched,
            ' while the non-empty BestellNr overwrites its column.
            objArtikel.TitelNr = ""
            objArtikel.EKNetto = 0
            objArtikel.BestellNr = "B1"
            LieferantEintragen(9, 4711, objArtikel)
            Assert.Equal("T1", Wert(con, "SELECT TitelNr FROM [Artikel Einkauf]"))
            Assert.Equal(7.46, Wert(con, "SELECT EK FROM [Artikel Einkauf]"))
            Assert.Equal("B1", Wert(con, "SELECT BestellNr FROM [Artikel Einkauf]"))
            ' With 0 as the second argument, no second row may appear.
            LieferantEintragen(9, 0, objArtikel)
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM [Artikel Einkauf]")))
        End Using
    End Sub

    <Fact>
    Public Sub GetWarengruppeLautSystematik_InDenDreiArten()
        Using con = NeueDatenbank()
            Dim objVorgaben As New clsVorgaben(con)
            objVorgaben.SetCustomProperty("DefaultWarenGruppe", "999")
            InitProgram(con)
            ' Before any mapping or setting change, the code "123" falls back to the default
            ' "999".
            Assert.Equal("999", GetWarengruppeLautSystematik("123"))
            Ausfuehren(con, "INSERT INTO WarGrZuordnung_Quavetix_KNO(WarGr_KNO,WarGr_QuaveTix) VALUES('123','EIG')")
            Ausfuehren(con, "UPDATE Vorgaben SET Wert='13' WHERE Feldname='KNO_Libri_Warengruppen'")
            GlobalVar.Reload()
            ' With the setting at '13', a mapped code returns its mapped group and an unmapped
            ' code returns the default. With '3', the code is returned as it is.
            Assert.Equal("EIG", GetWarengruppeLautSystematik("123"))
            Assert.Equal("999", GetWarengruppeLautSystematik("456"))
            Ausfuehren(con, "UPDATE Vorgaben SET Wert='3' WHERE Feldname='KNO_Libri_Warengruppen'")
            GlobalVar.Reload()
            Assert.Equal("456", GetWarengruppeLautSystematik("456"))
        End Using
    End Sub

    <Fact>
    Public Sub VerlagsNummern_FormatierenDieISBN()
        Using con = NeueDatenbank()
            InitProgram(con)
            Dim objEAN As New clsEAN
            Assert.Equal("978-3-522-12345-6", objEAN.Make_ISBN_Format("9783522123456"))
            VerlagsNummerEintragen("35221")
            ' The second registration overwrites the first, so LandKZLänge ends as 2, and the same
            ' ISBN is then split 978-35-221-2345-6 instead of 978-3-522-12345-6.
            VerlagsNummerEintragen("35221", 2)
            Assert.Equal(2, CInt(Wert(con, "SELECT LandKZLänge FROM VerlagsNummern WHERE VerlagsNr='35221'")))
            Assert.Equal("978-35-221-2345-6", objEAN.Make_ISBN_Format("9783522123456"))
            ' An already hyphenated ISBN-10 comes back unchanged, and formatting it leaves a
            ' VerlagsNummern row for "386680" with LandKZLänge 1.
            Assert.Equal("3-86680-192-0", objEAN.Make_ISBN_Format("3-86680-192-0"))
            Assert.Equal(1, CInt(Wert(con, "SELECT LandKZLänge FROM VerlagsNummern WHERE VerlagsNr='386680'")))
            Assert.Equal("1234567008", objEAN.Make_ISSN_Format("9771234567003"))
        End Using
    End Sub
End Class
