''' <summary>
''' Checks how clsVorgaben and System_GlobaleVariablen read and write named settings in the Vorgaben
''' table, and how InitProgram sets up and ReleaseGlobals clears the global objects.
''' GetCustomProperty with a default stores that default when the name is missing; afterwards the
''' stored value wins over any later default. SetCustomProperty reports what happened: 1 for a new
''' row, 2 for an unchanged value, 3 for a changed value and 0 when the write fails.
''' System_GlobaleVariablen caches its values, so changes show only after Reload.
''' </summary>
<Collection("Datenbank")>
Public Class VorgabenTests
    <Fact>
    Public Sub GetCustomProperty_MitUndOhneDefault()
        Using con = NeueDatenbank()
            Dim objVorgaben As New clsVorgaben(con)
            ' Without a default, a missing name gives "" and no row is inserted.
            Assert.Equal("", objVorgaben.GetCustomProperty("Fehlt"))
            Assert.Equal(0, CInt(Wert(con, "SELECT COUNT(*) FROM Vorgaben")))
            Assert.Equal("EUR", objVorgaben.GetCustomProperty("Währung", "EUR"))
            Assert.Equal("EUR", Wert(con, "SELECT Wert FROM Vorgaben WHERE Feldname='Währung'"))
            Assert.Equal("EUR", objVorgaben.GetCustomProperty("Währung", "CHF"))
            Assert.Equal("EUR", objVorgaben.GetCustomProperty("Währung"))
        End Using
    End Sub

    <Fact>
    Public Sub SetCustomProperty_LiefertJedesErgebnis()
        Using con = NeueDatenbank()
            Dim objVorgaben As New clsVorgaben(con)
            Assert.Equal(1, objVorgaben.SetCustomProperty("Drucker", "Laser"))
            Assert.Equal(2, objVorgaben.SetCustomProperty("Drucker", "Laser"))
            Assert.Equal(3, objVorgaben.SetCustomProperty("Drucker", "Tinte"))
            Assert.Equal("Tinte", objVorgaben.GetCustomProperty("Drucker"))
            ' An empty default still creates a row, so the later Set counts as a change (3) rather
            ' than an insert (1).
            objVorgaben.GetCustomProperty("Leer", "")
            Assert.Equal(3, objVorgaben.SetCustomProperty("Leer", "voll"))
            Assert.Equal("voll", objVorgaben.GetCustomProperty("Leer"))
            ' The trigger aborts every insert, and SetCustomProperty returns 0 instead of
            ' throwing.
            Ausfuehren(con, "CREATE TRIGGER Gesperrt BEFORE INSERT ON Vorgaben BEGIN SELECT RAISE(ABORT, 'gesperrt'); END")
            Assert.Equal(0, objVorgaben.SetCustomProperty("Neu", "x"))
        End Using
    End Sub

    <Fact>
    Public Sub GlobaleVariablen_DefaultsUndReload()
        Using con = NeueDatenbank()
            Dim objGlobal As New System_GlobaleVariablen(con)
            Assert.Equal(";", objGlobal.Artikel_TrennzeichenMatchcode())
            Assert.Equal(80001, objGlobal.KNO_AdressNr())
            Assert.True(objGlobal.EigeneArtikelNrAnzeigen())
            Assert.True(objGlobal.Eigen_WarenGruppen())
            ' Constructing the object already wrote its defaults, including Default_SuchKey stored
            ' as " 1".
            Assert.Equal(" 1", Wert(con, "SELECT Wert FROM Vorgaben WHERE Feldname='Default_SuchKey'"))
            Assert.Equal(3, objGlobal.SetCustomProperty("DefaultWarenGruppe", "123"))
            Ausfuehren(con, "UPDATE Vorgaben SET Wert='13' WHERE Feldname='KNO_Libri_Warengruppen'")
            ' Both the Set and the direct UPDATE are invisible until Reload refreshes the cached
            ' values.
            Assert.Equal("", objGlobal.GetDefaultWarenGruppe())
            objGlobal.Reload()
            Assert.Equal("123", objGlobal.GetDefaultWarenGruppe())
            Assert.True(objGlobal.KNO_Libri_WarenGruppen_3stellig_zugeordnet())
        End Using
    End Sub

    <Fact>
    Public Sub InitProgram_UndReleaseGlobals()
        Using con = NeueDatenbank()
            InitProgram(con)
            ' InitProgram stores this very connection globally and creates GlobalVar, whose home
            ' currency defaults to EUR. ReleaseGlobals sets both back to Nothing.
            Assert.Same(con, objActiveConnection)
            Assert.Equal("EUR", GlobalVar.GetHauswährung())
            ReleaseGlobals()
            Assert.Null(GlobalVar)
            Assert.Null(objActiveConnection)
        End Using
    End Sub
End Class
