''' <summary>
''' Through the web-service stand-in, which the README test command starts and reaches as proxy.
''' </summary>
<Collection("Datenbank")>
Public Class KNVAPITests
    Private Shared Function Angemeldet() As clsKNVAPI
        Dim objKNV As New clsKNVAPI
        Assert.True(objKNV.KNV_WebService_login("12345", "belletro", "belletro"))
        Return objKNV
    End Function

    Private Shared Function Sitzung(ByVal objKNV As clsKNVAPI) As de.pcbis.ws.loginResponse
        Dim objAntwort As New de.pcbis.ws.loginResponse
        objAntwort.parameter = New de.pcbis.ws.LoginOUT
        ' The title search is made here only to read a current SessionID from its response. The
        ' login itself returns just a Boolean.
        objAntwort.parameter.SessionID = objKNV.KNV_Titel_Suchen("3150000017").parameter.SessionID
        Return objAntwort
    End Function

    <Fact>
    Public Sub Login_Suche_Logout()
        Dim objKNV = Angemeldet()
        Dim objTitel = objKNV.KNV_Titel_Suchen("978-3-15-000001-4")
        ' Treffer is a nullable unsigned hit count. The hyphenated ISBN-13 yields exactly one
        ' record.
        Assert.Equal(1UL, objTitel.parameter.Ergebnis(0).Treffer.Value)
        Dim objBand = objTitel.parameter.Saetze(0).LangKNOKVXML.TITEL.BAND
        Assert.Equal("9783150000014", objBand.EAN(0).Value)
        Assert.Equal("280", objBand.PreisEurD.Value)
        ' An unknown EAN still returns a response, with a hit count of zero.
        Assert.Equal(0UL, objKNV.KNV_Titel_Suchen("9780000000002").parameter.Ergebnis(0).Treffer.Value)
        Dim objSitzung = Sitzung(objKNV)
        ' After logout, a direct proxy call through KNVWeb that reuses the old session id must
        ' raise a SoapException, which shows that the session was ended. ThrowsAny also accepts
        ' derived exception types.
        objKNV.KNV_WebService_logout(objSitzung)
        Dim objSuche As New de.pcbis.ws.titelSucheLesen
        objSuche.parameter = New de.pcbis.ws.TitelSucheLesenIN
        objSuche.parameter.SessionID = objSitzung.parameter.SessionID
        Assert.ThrowsAny(Of Web.Services.Protocols.SoapException)(Function() objKNV.KNVWeb.titelSucheLesen(objSuche))
    End Sub

    <Fact>
    Public Sub Titel_Suchen_NachAutorUndTitel()
        Dim objKNV = Angemeldet()
        Dim objSitzung = Sitzung(objKNV)
        ' The overload with a session searches by author and title, and an empty title leaves only
        ' the author filter.
        Dim objTitel = objKNV.KNV_Titel_Suchen("goethe", "", objSitzung)
        Assert.Equal(2UL, objTitel.parameter.Ergebnis(0).Treffer.Value)
        Assert.Equal(2, objTitel.parameter.Saetze.Length)
        ' Author matching ignores case, and a title prefix narrows the two Goethe hits to one EAN.
        objTitel = objKNV.KNV_Titel_Suchen("GOETHE", "Faust. Der Tragödie z", objSitzung)
        Assert.Equal("9783150000212", objTitel.parameter.Saetze(0).LangKNOKVXML.TITEL.BAND.EAN(0).Value)
        objTitel = objKNV.KNV_Titel_Suchen("", "der", objSitzung)
        Assert.Equal(2UL, objTitel.parameter.Ergebnis(0).Treffer.Value)
    End Sub

    <Fact>
    Public Sub QuickOla_BestelltUndPrueftEingaben()
        Dim objKNV As New clsKNVAPI
        ' KNV_QuickOla takes the credentials itself and needs no prior login. The hyphenated ISBN
        ' comes back as ten plain digits, and of the 5 ordered copies 3 are reported deliverable.
        Dim objAntwort = objKNV.KNV_QuickOla("12345", "belletro", "belletro", "3-15-000021-1", 5, de.pcbis.ws.ArtType.Bestellung, AbholerName:="Laden")
        Assert.Equal("3150000211", objAntwort.parameter.Bestellnummer.ISBN)
        Assert.Equal(5UI, objAntwort.parameter.Bestellmenge.Value)
        Assert.Equal(3UI, objAntwort.parameter.Lieferbaremenge.Value)
        Assert.StartsWith("AU", objAntwort.parameter.Auftragsnummer)
        ' An empty ISBN or a quantity of zero yields Nothing instead of a response.
        Assert.Null(objKNV.KNV_QuickOla("12345", "belletro", "belletro", "", 5, de.pcbis.ws.ArtType.Bestellung))
        Assert.Null(objKNV.KNV_QuickOla("12345", "belletro", "belletro", "3150000211", 0, de.pcbis.ws.ArtType.Bestellung))
    End Sub

    <Fact>
    Public Sub SearchISBN_ImportiertTrefferUndUebergehtUnbekannte()
        Using con = NeueDatenbank()
            InitProgram(con)
            Dim objKNV As New clsKNVAPI
            ' SearchISBN writes under ProgID and LieferantNr, so both are set before the first
            ' search, together with InitProgram for the database.
            objKNV.ProgID = "P1"
            objKNV.LieferantNr = 600
            objKNV.Verkehrsnummer = "12345"
            ' An unknown EAN returns False and leaves Artikel empty.
            Assert.False(objKNV.SearchISBN("9780000000002"))
            Assert.Equal(0, CInt(Wert(con, "SELECT COUNT(*) FROM Artikel")))
            Assert.True(objKNV.SearchISBN("3423130520"))
            Assert.Equal("Kafka, Franz: Der Process", Wert(con, "SELECT Autor FROM Artikel"))
            Assert.Equal(9.95, Wert(con, "SELECT VK FROM Artikel"))
            ' One import writes two purchase rows: the KNV title number under 80001, the
            ' KNO_AdressNr default that VorgabenTests asserts, and a second row under the
            ' configured supplier 600.
            Assert.Equal("3456789", Wert(con, "SELECT TitelNr FROM [Artikel Einkauf] WHERE LieferantNr=80001"))
            Assert.Equal(1, CInt(Wert(con, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=600")))
            ' The result row carries Artikelident 0, and the ISBN-10 searched for is stored as its
            ' EAN-13.
            Assert.Equal("9783423130523", Wert(con, "SELECT EAN FROM TMP_Artikel_SucheErgebnis WHERE ProgID='P1' AND Artikelident=0"))
            ' Three hits, of which the search reads the first two records.
            Assert.True(objKNV.SearchISBN("3518100165"))
            Assert.Equal(2, CInt(Wert(con, "SELECT COUNT(*) FROM TMP_Artikel_SucheErgebnis WHERE EAN='9783518100165'")))
        End Using
    End Sub
End Class
