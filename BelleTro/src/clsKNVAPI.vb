''' <summary>
''' Wraps a SOAP client for title lookup and quick ordering, and feeds found titles into the base
''' import class. OpenDatabase logs in on the first open and keeps the login response in objSession;
''' the title searches use its SessionID, and CloseDatabase passes it to logout when the outermost
''' open is closed. StartISBNSearch runs an exact ISBN search and keeps the response in
''' GefundeneTitel with SatzNr at 0. GefundeneDatenÜbernehmen copies record SatzNr into
''' objCurArtikel, and EndISBNSearch moves SatzNr on until no read records remain. Errors in the
''' order and search methods are shown in a message box and turned into Nothing or False.
''' </summary>
Public Class clsKNVAPI
    Inherits clsBaseQuaveTixArtikelImport
    Dim strLine As String
    Public KNVWeb As New de.pcbis.ws.KNOKVSWHService()
    Dim objSession As New de.pcbis.ws.loginResponse
    Dim lngSearch As Integer


    Dim strDiscVersion As Text.StringBuilder
    Dim strBuff As New Text.StringBuilder(5000)
''' <summary>
''' Nesting count of OpenDatabase calls. Only the first open logs in, and only the close that takes
''' the count from 1 logs out.
''' </summary>
Private intOpenCount As Integer
Private strVerkehrsnummer As String
''' <summary>
''' Response of the last successful ISBN search, and the index into its Saetze array of the record
''' currently being taken over.
''' </summary>
Private GefundeneTitel As de.pcbis.ws.titelSucheLesenResponse
Private SatzNr As Integer

Public Function KNV_QuickOla(ByVal VKN As String, ByVal Benutzer As String, ByVal PassWort As String, ByVal ISBN As String, ByVal Menge As Integer, ByVal Art As de.pcbis.ws.ArtType, Optional ByVal AbholerName As String = "", Optional ByVal UnterVerkehrsNr As String = "", Optional ByVal Bestellzeichen As String = "", Optional ByVal Abteilung As String = "") As de.pcbis.ws.quickOlaResponse

    Dim QuickOlaDaten As New de.pcbis.ws.QuickOlaIN
    Dim paramQuickOla As New de.pcbis.ws.quickOla()
    Dim strVKNR As New de.pcbis.ws.VKNType()
    Dim BestellDaten As New de.pcbis.ws.Bestelldatentyp
    Dim Bestellnr As New de.pcbis.ws.Bestellnummertyp

    Try

        ' An empty ISBN or a zero quantity sends nothing and returns Nothing. Optional order
        ' fields are only set when non-empty, so empty ones stay unset in the request.
        If Not ISBN = "" And Not Menge = 0 Then
            strVKNR.Value = VKN
            QuickOlaDaten.Art = Art
            QuickOlaDaten.VKN = strVKNR
            QuickOlaDaten.Benutzer = Benutzer
            QuickOlaDaten.Passwort = PassWort
            If Not AbholerName = "" Then
                BestellDaten.Abholname = AbholerName
            End If
            If Not UnterVerkehrsNr = "" Then
                BestellDaten.Untervkn = UnterVerkehrsNr
            End If
            If Not Bestellzeichen = "" Then
                BestellDaten.Bestellzeichen = Bestellzeichen
            End If
            If Not Abteilung = "" Then
                BestellDaten.Abteilung = Abteilung
            End If

            QuickOlaDaten.Bestelldaten = BestellDaten
            Bestellnr.ISBN = ISBN
            QuickOlaDaten.Bestellnummer = Bestellnr
            QuickOlaDaten.Menge = Menge
            paramQuickOla.parameter = QuickOlaDaten
            ' The Verkehrsnummer, user and password travel with this order call itself rather than
            ' through the session that KNV_WebService_login sets up.
            Return KNVWeb.quickOla(paramQuickOla)
        Else
            Return Nothing
        End If
    Catch ex As Exception
        MsgBox(ex.ToString)
        Return Nothing
    End Try

End Function

'Titelsuche
Public Function KNV_Titel_Suchen_Start(ByVal SatzVon As Integer, ByVal SatzBis As Integer, ByVal Sortierrichtung As de.pcbis.ws.RichtungType, ByVal Sortierfeld As de.pcbis.ws.SuchfeldType, ByVal SuchTermFeld As de.pcbis.ws.Suchterm(), Optional ByVal DB As String = "KNV") As de.pcbis.ws.titelSucheLesenResponse

    ' Searches one database, sorted as given and limited to records SatzVon to SatzBis, under the
    ' SessionID from objSession, so KNV_WebService_login has to have run first.
    Dim SuchIN As New de.pcbis.ws.TitelSucheLesenIN
    Dim ParamSuchIN As New de.pcbis.ws.titelSucheLesen
    Dim DBArray(0) As String
    Try

        DBArray(0) = DB
        SuchIN.SessionID = objSession.parameter.SessionID
        SuchIN.Datenbank = DBArray
        SuchIN.Suchangabe = SuchTermFeld
        SuchIN.Format = de.pcbis.ws.FormatType.KNOKVXMLLang

        SuchIN.OhneDuplikate = True      'gleiche Doppelte Werte unterdrücken
        SuchIN.SatzVon = SatzVon
        SuchIN.SatzBis = SatzBis
        SuchIN.Sortierfeld = Sortierfeld
        SuchIN.SortierfeldSpecified = True
        SuchIN.Sortierrichtung = Sortierrichtung
        SuchIN.SortierrichtungSpecified = True
        SuchIN.NeueWarengruppen = "YES"

        ParamSuchIN.parameter = SuchIN
        Return KNVWeb.titelSucheLesen(ParamSuchIN)
    Catch ex As Exception
        MsgBox(ex.ToString)

        Return Nothing
    End Try

End Function
''' <summary>
''' Exact match on the ISBN field, asking only for records 1 to 2, sorted by ISBN in the Vor
''' direction.
''' </summary>
Public Function KNV_Titel_Suchen(ByVal strISBN As String, Optional ByVal DB As String = "KNV") As de.pcbis.ws.titelSucheLesenResponse

    Try
        Dim SatzVon As Integer
        Dim SatzBis As Integer
        Dim SortierFeld As de.pcbis.ws.SuchfeldType
        Dim SortierRichtung As de.pcbis.ws.RichtungType
        Dim strSuchTermFeld As New de.pcbis.ws.Suchterm()
        Dim SuchTermFeld(0) As de.pcbis.ws.Suchterm
        strSuchTermFeld.Suchart = de.pcbis.ws.SuchartType.Genau
        strSuchTermFeld.SuchartSpecified = True
        strSuchTermFeld.Suchfeld = de.pcbis.ws.SuchfeldType.ISBN
        strSuchTermFeld.SuchfeldSpecified = True
        strSuchTermFeld.Suchwert = strISBN
        strSuchTermFeld.Suchwert2 = ""

        SuchTermFeld(0) = strSuchTermFeld
        SatzVon = 1
        SatzBis = 2
        SortierFeld = de.pcbis.ws.SuchfeldType.ISBN
        SortierRichtung = de.pcbis.ws.RichtungType.Vor
        Return KNV_Titel_Suchen_Start(SatzVon, SatzBis, SortierRichtung, SortierFeld, SuchTermFeld, DB)
    Catch ex As Exception
        MsgBox(ex.ToString)

        Return Nothing
    End Try

End Function
''' <summary>
''' Author is searched phonetically and title as a RechtsUngenau match, for records 1 to 25. The
''' session comes from objSession, not from LoginDaten.
''' </summary>
Public Function KNV_Titel_Suchen(ByVal strAutor As String, ByVal strTitel As String, ByVal LoginDaten As de.pcbis.ws.loginResponse, Optional ByVal DB As String = "KNV") As de.pcbis.ws.titelSucheLesenResponse

    Dim SatzVon As Integer = 1
    Dim SatzBis As Integer = 25
    Dim SortierFeld As de.pcbis.ws.SuchfeldType
    Try

        Dim strSuchterm As New de.pcbis.ws.Suchterm()
        ' Two slots: author at 0 and title at 1. A slot stays Nothing when its term is empty, and
        ' the array is sent as it is.
        Dim SuchTermFeld(1) As de.pcbis.ws.Suchterm

        If Not strAutor = "" Then

            strSuchterm.Suchart = de.pcbis.ws.SuchartType.RechtsUngenau
            strSuchterm.SuchartSpecified = True
            strSuchterm.Suchfeld = de.pcbis.ws.SuchfeldType.AutorPhonetisch
            strSuchterm.SuchfeldSpecified = True
            strSuchterm.Suchwert = strAutor
            strSuchterm.Suchwert2 = ""

            SuchTermFeld(0) = strSuchterm
            SortierFeld = de.pcbis.ws.SuchfeldType.Autor

        End If


        ' When both terms are given, the title replaces the author as sort field. With neither
        ' term, SortierFeld keeps the enum's default value.
        If Not strTitel = "" Then

            ' A fresh Suchterm is needed here because slot 0 holds a reference to the author term,
            ' and reusing that object would overwrite it.
            strSuchterm = New de.pcbis.ws.Suchterm()
            strSuchterm.Suchart = de.pcbis.ws.SuchartType.RechtsUngenau
            strSuchterm.SuchartSpecified = True
            strSuchterm.Suchfeld = de.pcbis.ws.SuchfeldType.Titel
            strSuchterm.SuchfeldSpecified = True
            strSuchterm.Suchwert = strTitel
            strSuchterm.Suchwert2 = ""

            SuchTermFeld(1) = strSuchterm
            SortierFeld = de.pcbis.ws.SuchfeldType.Titel

        End If


        Dim SortierRichtung As de.pcbis.ws.RichtungType

        SortierRichtung = de.pcbis.ws.RichtungType.Vor

        Return KNV_Titel_Suchen_Start(SatzVon, SatzBis, SortierRichtung, SortierFeld, SuchTermFeld, DB)
    Catch ex As Exception
        MsgBox(ex.ToString)

        Return Nothing
    End Try
End Function
    Public Function KNV_WebService_login(ByVal VKNR As String, ByVal Benutzer As String, ByVal Passwort As String) As Boolean

        Dim vkn As New de.pcbis.ws.VKNType()
        Dim parmLogin As de.pcbis.ws.login
        Dim LoginDaten As New de.pcbis.ws.LoginIN()
        Dim Version As String = KNVWeb.checkVersion("1.8")

        ' Anything other than "0" from checkVersion only raises a warning box. Login goes ahead
        ' either way, and True is returned whatever the login response is.
        If Not Version = "0" Then
            MsgBox("WEB-Service passt nicht zu client")
        Else

            Debug.Print("Version" & Version)

        End If

        vkn.Value = VKNR
        LoginDaten.VKN = vkn ' setzt die Verkehrsnummer
        LoginDaten.Benutzer = Benutzer
        LoginDaten.Passwort = Passwort

        parmLogin = New de.pcbis.ws.login()
        parmLogin.parameter = LoginDaten
        ' The response is kept as objSession; its SessionID goes with every title search and with
        ' the logout.
        ' Loginrückmeldung übernehmen
        objSession = KNVWeb.login(parmLogin)
        Return (True)
    End Function

    Public Function KNV_WebService_logout(ByVal LoginDaten As de.pcbis.ws.loginResponse) As de.pcbis.ws.logoutResponse

        ' Logout
        Dim ParamLogout As New de.pcbis.ws.logout
        Dim LogoutIN As New de.pcbis.ws.LogoutIN
        ' CloseDatabase passes objSession, so this ends the session opened by
        ' KNV_WebService_login.
        LogoutIN.SessionID = LoginDaten.parameter.SessionID
        ParamLogout.parameter = LogoutIN

        Return KNVWeb.logout(ParamLogout)
    End Function

Public Property Verkehrsnummer() As String
    Get
        Return strVerkehrsnummer
    End Get
    Set(ByVal Value As String)
        strVerkehrsnummer = Value
    End Set
End Property

Friend Overrides Sub GetVerlagsdaten(ByVal objAdr As clsQuaveTixBaseAdresse)
    ' objAdr is passed ByVal, so the caller's address object is left unchanged.
    objAdr = Nothing
End Sub

Friend Overrides Sub GefundeneDatenÜbernehmen()
    ' Reads the long XML record at SatzNr and uses the first entry of the EAN, AutorSachtitel and
    ' Titelnr lists. PreisEurD is divided by 100 for VK, so 1295 becomes 12.95.
    Dim Band As de.pcbis.ws.XMLLangTitel = Me.GefundeneTitel.parameter.Saetze(SatzNr).LangKNOKVXML.TITEL.BAND

    objCurArtikel.EAN.Value = Band.EAN(0).Value
    objCurArtikel.Autor = Band.AutorSachtitel(0).Value
    objCurArtikel.Einband = Band.Einband.Value
    objCurArtikel.Erscheinung = Band.Erschjahr.Value
    objCurArtikel.Gewicht = Band.Gewicht.Value
    objCurArtikel.KNONr = Band.Titelnr(0).Value
    objCurArtikel.MWST = Band.Mwstknz.Value
    objCurArtikel.VK = Band.PreisEurD.Value / 100
    objCurArtikel.WarGrIndex = Band.WG.Value
    objCurArtikel.Verlag = Band.Verlag.Value

    Band = Nothing

End Sub

Public Overrides Function OpenDatabase() As Boolean
        ' Only the first open logs in, with the Verkehrsnummer and the WebLogin and WebPwd values;
        ' nested opens just return True. The count rises on every call, whatever the login
        ' returns.
        If Me.intOpenCount = 0 Then
            OpenDatabase = KNV_WebService_login(Me.Verkehrsnummer, Me.WebLogin, Me.WebPwd)
        Else
            OpenDatabase = True
        End If

        Me.intOpenCount = Me.intOpenCount + 1
End Function
Public Overrides Sub CloseDatabase()
        ' Logout is sent only when this close ends the outermost open, and the count is lowered on
        ' every call.
        If Me.intOpenCount = 1 Then
            KNV_WebService_logout(objSession)
        End If
        Me.intOpenCount = Me.intOpenCount - 1
End Sub

''' <summary>
''' Resets SatzNr to 0 and searches for the ISBN. A hit count above zero in the first result entry
''' makes it True and stores the response; with no hits it returns False and leaves GefundeneTitel
''' as it was. An exception clears GefundeneTitel and returns False.
''' </summary>
Public Overrides Function StartISBNSearch(ISBN As String) As Boolean
    Try

        Me.SatzNr = 0
        Dim Titel As de.pcbis.ws.titelSucheLesenResponse = KNV_Titel_Suchen(ISBN)


            If (Titel.parameter.Ergebnis(Me.SatzNr).Treffer.Value > 0) Then
                StartISBNSearch = True  ' ISBN Gefunden in PC Bis
                Me.GefundeneTitel = Titel
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Me.GefundeneTitel = Nothing
            StartISBNSearch = False
        End Try


    End Function

Public Overrides Function EndISBNSearch(ISBN As String) As Boolean
        ' While records read by the search remain beyond the current one, this returns False and
        ' moves SatzNr on by one. For example, with 2 records it returns False once (SatzNr 1),
        ' then True, also when more hits were reported than records read.
        If Me.GefundeneTitel.parameter.Saetze.Length > Me.SatzNr + 1 Then
            EndISBNSearch = False
            Me.SatzNr = Me.SatzNr + 1

        Else
            EndISBNSearch = True
        End If
    End Function

End Class
