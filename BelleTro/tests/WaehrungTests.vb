''' <summary>
''' Checks currency conversion through clsWährungen and table-driven rounding through clsRundung,
''' using the Umrechnungskurse and Rundung rows inserted per test. Rounding rows are selected by
''' amount range (V to B) and AuftragNr. In these rows A=1 leaves two decimals, A=2 one decimal and
''' A=3 none.
''' </summary>
<Collection("Datenbank")>
Public Class WaehrungTests
    <Fact>
    Public Sub Umrechnen_InAllenFormen()
        Using con = NeueDatenbank()
            Ausfuehren(con, "INSERT INTO Umrechnungskurse(WKZ,FaktorNachEUR) VALUES('EUR',1),('CHF',1.1),('2',2)")
            Ausfuehren(con, "INSERT INTO Rundung(AuftragNr,V,B,A) VALUES('',0,100,1),('',100,100000,3)")
            Dim objW As New clsWährungen(con)
            Assert.Equal(11.0, objW.Umrechnen(10, "EUR", "CHF"), 6)
            Assert.Equal(20.0, objW.Umrechnen(10, CByte(1), CByte(2)), 6)
            ' 1.0181 × 1.1 = 1.11991, rounded to two places gives 1.12.
            Assert.Equal(1.12, objW.Umrechnen(1.0181, "EUR", "CHF", 2))
            ' With the final True, the Rundung row for the amount replaces the digit argument.
            ' 1234.567 falls in 100–100000 (A=3) and becomes 1235; 12.345 falls in 0–100 (A=1) and
            ' becomes 12.35 despite the 0.
            Assert.Equal(1235.0, objW.Umrechnen(1234.567, "EUR", "EUR", 2, True), 6)
            Assert.Equal(12.35, objW.Umrechnen(12.345, "EUR", "EUR", 0, True), 6)
            ' A set factor overrides the table for both overloads, so 10 gives 30. Setting 0
            ' returns to the table, and the unknown XYZ then converts like EUR, giving 11.
            objW.SetUmrechnungsfaktor(3)
            Assert.Equal(30.0, objW.Umrechnen(10, "EUR", "CHF"), 6)
            Assert.Equal(30.0, objW.Umrechnen(10, CByte(1), CByte(2)), 6)
            objW.SetUmrechnungsfaktor(0)
            Assert.Equal(11.0, objW.Umrechnen(10, "XYZ", "CHF"), 6)
        End Using
    End Sub

    <Fact>
    Public Sub Runde_NachTabelleUndAuftrag()
        Using con = NeueDatenbank()
            Dim objOhne As New clsRundung(con)
            ' With no Rundung rows, the result falls back to two places. objOhne is built before
            ' the inserts, so a new instance is needed to see them.
            Assert.Equal(1.23, objOhne.Runde(1.2345), 6)
            Ausfuehren(con, "INSERT INTO Rundung(AuftragNr,V,B,A) VALUES('',0,10,1),('',10,1000,2),('A7',0,1000,3)")
            Dim objRundung As New clsRundung(con)
            Assert.Equal(1.23, objRundung.Runde(1.2345), 6)
            Assert.Equal(123.5, objRundung.Runde(123.456), 6)
            ' 5000.123 lies outside every range and is returned unchanged.
            Assert.Equal(5000.123, objRundung.Runde(5000.123), 6)
            ' After SetAuftragRundung, only the A7 row applies, so 123.456 rounds to 123.
            objRundung.SetAuftragRundung("A7")
            Assert.Equal(123.0, objRundung.Runde(123.456), 6)
            Dim objW As New clsWährungen(con)
            objW.SetAuftragRundung("A7")
            Assert.Equal(123.0, objW.Umrechnen(123.456, "EUR", "EUR", 2, True), 6)
        End Using
    End Sub
End Class
