''' <summary>
''' Through the vlbapi stand-in and its sample CD.
''' </summary>
<Collection("Datenbank")>
Public Class VLBAPITests
    ''' <summary>
    ''' Each call builds a new clsVLBAPI, so every check opens the CD at the given path afresh.
    ''' </summary>
    Private Shared Function CD(ByVal Pfad As String) As clsVLBAPI
        Dim objVLB As New clsVLBAPI
        objVLB.ProgID = "P1"
        objVLB.LieferantNr = 600
        objVLB.CDDB = "VLB"
        objVLB.CDPfad = Pfad
        Return objVLB
    End Function

    <Fact>
    Public Sub SearchISBN_ImportiertJedenTitelMitSeinenPreisen()
        Using con = NeueDatenbank()
            InitProgram(con)
            ' The trigger logs each insert into SonstPreise, so the count later shows how many
            ' extra prices the import wrote.
            Ausfuehren(con, "CREATE TABLE PreisLog(WKZ); CREATE TRIGGER PreisGeschrieben AFTER INSERT ON SonstPreise BEGIN INSERT INTO PreisLog VALUES(NEW.WKZ); END")
            Dim objVLB = CD(CDPfad())
            Assert.True(objVLB.SearchISBN("3-257-26169-1"))
            Assert.Equal("Das Parfum", Wert(con, "SELECT Bezeichnung FROM Artikel"))
            Assert.Equal("Die Geschichte eines Mörders", Wert(con, "SELECT Untertitel FROM Artikel"))
            Assert.Equal("Süskind, Patrick", Wert(con, "SELECT Autor FROM Artikel"))
            ' The main price goes to Artikel.VK. Only the SFR and EUR(A) prices are written as
            ' SonstPreise rows, which is why PreisLog counts 2.
            Assert.Equal(13.0, Wert(con, "SELECT VK FROM Artikel"))
            Assert.Equal(19.9, Wert(con, "SELECT VK FROM SonstPreise WHERE WKZ='SFR'"))
            Assert.Equal(2, CInt(Wert(con, "SELECT MWST FROM SonstPreise WHERE WKZ='SFR'")))
            Assert.Equal(13.4, Wert(con, "SELECT VK FROM SonstPreise WHERE WKZ='EUR(A)'"))
            Assert.Equal(2, CInt(Wert(con, "SELECT COUNT(*) FROM PreisLog")))
            ' The VLB title number is filed under supplier 80000, apart from the configured 600.
            Assert.Equal("L1234", Wert(con, "SELECT TitelNr FROM [Artikel Einkauf] WHERE LieferantNr=80000"))
            Assert.Equal("9783257261691", Wert(con, "SELECT EAN FROM TMP_Artikel_SucheErgebnis WHERE ProgID='P1'"))
            Assert.False(objVLB.SearchISBN("9780000000002"))
            ' A missing CD path makes OpenDatabase return False. Neither that call nor the unknown
            ' EAN adds an article.
            Assert.False(CD(CDPfad() & "/fehlt").OpenDatabase())
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM Artikel")))
            ' A Swiss price without a VAT field gets rate 0.
            Assert.True(objVLB.SearchISBN("3423130520"))
            ' The second imported title gets Artikelident 2.
            Assert.Equal(0, CInt(Wert(con, "SELECT MWST FROM SonstPreise WHERE WKZ='SFR' AND Artikelident=2")))
        End Using
    End Sub

    <Fact>
    Public Sub CheckArtikelVK_ISBN_SchreibtNurAbweichendenVK()
        Using con = NeueDatenbank()
            InitProgram(con)
            Ausfuehren(con, "INSERT INTO Artikel(Artikelident,VK) VALUES(7,99),(8,10.99),(9,99)")
            ' The trigger logs each update of Artikel. Article 7 goes from 99 to 10.99 and is
            ' logged; article 8 already has 10.99, so it stays unwritten and the log count is 1.
            Ausfuehren(con, "CREATE TABLE VKLog(id); CREATE TRIGGER VKGeschrieben AFTER UPDATE ON Artikel BEGIN INSERT INTO VKLog VALUES(NEW.Artikelident); END")
            CD(CDPfad()).CheckArtikelVK_ISBN(7, "9783499225635")
            Assert.Equal(10.99, Wert(con, "SELECT VK FROM Artikel WHERE Artikelident=7"))
            CD(CDPfad()).CheckArtikelVK_ISBN(8, "9783499225635")
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM VKLog")))
            ' Two hits with other prices: each is written, the last one stays.
            Assert.True(CD(CDPfad()).CheckArtikelVK_ISBN(9, "3596294312"))
            ' Article 9 starts at 99, and the last CD hit leaves 12.0.
            Assert.Equal(12.0, Wert(con, "SELECT VK FROM Artikel WHERE Artikelident=9"))
        End Using
    End Sub
End Class
