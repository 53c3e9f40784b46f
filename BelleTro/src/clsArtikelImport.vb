' Searches a bibliographic directory, reached through the native vlbapi.dll, by ISBN and turns
' each hit into a clsBaseQuaveTixArtikel that is written to the SQL Server database.
' clsBaseQuaveTixArtikelImport runs each search in a fixed order: OpenDatabase, then
' StartISBNSearch, then for each hit a fresh objCurArtikel filled by GefundeneDatenÜbernehmen,
' until EndISBNSearch reports the end, and finally CloseDatabase. clsVLBAPI carries out these
' steps over a native session and search handle. It keeps a document cursor that
' GefundeneDatenÜbernehmen advances and EndISBNSearch checks. Hits are collected in
' clsArtikelImportResultCollection and stored through AddNewArtikel, and
' clsBaseQuaveTixAdresseImport defines the properties of an imported address.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
''' <summary>
''' Thin wrapper over a Visual Basic Collection of found articles. Indexes are 1-based as in
''' Collection, so Item(1) is the first article added and Item(Count()) the last; an index outside
''' that range raises an error.
''' </summary>
Public Class clsArtikelImportResultCollection
    Private objDaten As Collection

    Public Function Count() As Integer
        Count = objDaten.Count
    End Function

    Public Function Item(ByVal Index As Integer) As clsBaseQuaveTixArtikel
        Item = objDaten.Item(Index)
    End Function

    Public Sub Add(ByRef objA As clsBaseQuaveTixArtikel)
        objDaten.Add(objA)
    End Sub
    ''' <summary>
    ''' Adding a second article under a key already in use raises an ArgumentException from
    ''' Collection, and keys are compared without regard to case.
    ''' </summary>
    Public Sub Add(ByRef objA As clsBaseQuaveTixArtikel, ByVal Key As String)
        objDaten.Add(objA, Key)
    End Sub

    ''' <summary>
    ''' The inner Collection is created here, so Count and Item work as soon as the object exists
    ''' and Count starts at 0.
    ''' </summary>
    Public Sub New()
        objDaten = New Collection
    End Sub
End Class

''' <summary>
''' Shape of an imported address. The ten name and postal properties are abstract and read-write, so
''' each subclass must implement them. Every further property is read-only with a neutral default,
''' and a subclass overrides only those its source supplies.
''' </summary>
Public MustInherit Class clsBaseQuaveTixAdresseImport
    Public MustOverride Property Gruppe() As Integer
    Public MustOverride Property Nummer() As Integer
    Public MustOverride Property SuchName() As String

    Public MustOverride Property Anrede() As String
    Public MustOverride Property Name1() As String
    Public MustOverride Property Name2() As String
    '---------------------------------------------------------
    '   Die eigentliche Adresse:
    '---------------------------------------------------------
    Public MustOverride Property Strasse() As String
    Public MustOverride Property Land() As String
    Public MustOverride Property PLZ() As String
    Public MustOverride Property Ort() As String
    '---------------------------------------------------------
    '   So wird die Adresse an das Buch gedruckt.
    '---------------------------------------------------------
    Public Overridable ReadOnly Property Telefon() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Fax() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property eMail() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Handy() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property UserDefTelefon() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property UserDefTelefonBezeichnung() As String
        Get
            Return ""
        End Get
    End Property
    'Arbeitsfeld zur Briefschreibung:
    Public Overridable ReadOnly Property Briefanrede() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property zuHänden() As String
        Get
            Return ""
        End Get
    End Property

    '---------------------------------------------------------
    '         Sinnvoll?
    '       Derzeit Unklar
    '---------------------------------------------------------
    Public Overridable ReadOnly Property Bemerkung() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property BankName() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property BLZ() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property BankKontoNummer() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property KontoInhaber() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Bearbeiter() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property FibuKontonummer() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property SozialversicherungsNr() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property PreisGruppe() As String
        '---------------------------------------------------------
        '               Reicht das ??
        '   Besser wäre ein String mit der PG-Bezeichnung
        '---------------------------------------------------------
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property UmsatzSteuerID() As String
        '---------------------------------------------------------
        '                Reicht das ?
        '---------------------------------------------------------
        Get
            Return ""
        End Get
    End Property

#Region "Karteireiter Text - Welcher Typ ist wohl der Richtige?"
    '---------------------------------------------------------
    '                Besser Strings
    '---------------------------------------------------------
    Public Overridable ReadOnly Property VorTextNr() As String
        '---------------------------------------------------------
        '                Reicht das ?
        '---------------------------------------------------------
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property SchlussTextNr() As String
        '---------------------------------------------------------
        '                Reicht das ?
        '---------------------------------------------------------
        Get
            Return ""
        End Get
    End Property
#End Region

    Public Overridable ReadOnly Property ZahlBedingNr() As String
        Get
            Return ""
        End Get
    End Property

#Region "Was heisst das Feld VerkehrsNr"
    Public Overridable ReadOnly Property VerkehrsNr() As String
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property VerlagsStammNr() As String
        Get
            Return ""
        End Get
    End Property
#End Region


    Public Overridable ReadOnly Property UnsereKundennummer() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Kontaktperson() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property BAG() As Integer
        '---------------------------------------------------------
        '               Kann n Defaultwert widerspiegeln
        '               Oder ungesetzt sein.
        '---------------------------------------------------------
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property VersandArt() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Bestell_Verlagsauslieferung() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Franko() As Double
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property Rabatt_Limit() As Double
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property Kreditlimit() As Double
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' The four date properties default to 1 January 1900, parsed from text by CDate, as the value
    ''' for a date that was not supplied.
    ''' </summary>
    Public Overridable ReadOnly Property Anlagedatum() As Date
        Get
            Return CDate("01.01.1900")
        End Get
    End Property
    Public Overridable ReadOnly Property Geburtstag() As Date
        Get
            Return CDate("01.01.1900")
        End Get
    End Property
    Public Overridable ReadOnly Property Letzte_Änderung() As Date
        Get
            Return CDate("01.01.1900")
        End Get
    End Property
    Public Overridable ReadOnly Property AutoBestellung_Zeit() As Date
        Get
            Return CDate("01.01.1900")
        End Get
    End Property
    Public Overridable ReadOnly Property Homepage() As String
        Get
            Return ""
        End Get
    End Property

#Region "Mitgliedsnummer - Kann der auch mehr als einer Gruppe angehören?"
    Public Overridable ReadOnly Property Mitgliedsnummer() As String
        Get
            Return ""
        End Get
    End Property
#End Region

    Public Overridable ReadOnly Property KundenKartenNr() As String
        Get
            Return ""
        End Get
    End Property
    Public Overridable ReadOnly Property Bankeinzung() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Bestelleingang_eMail() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Bestelleingang_SMS() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Fehlermeldung_eMail() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Fehlermeldung_SMS() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Wareneingang_eMail() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Nachricht_Wareneingang_SMS() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property FirmenKunde() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Auto_RechnungsErstellung() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Könemann() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Kundendatenblatt_Gedruckt() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Vormerken() As Boolean
        Get
            Return False
        End Get
    End Property

#Region "VN Ausadresse"
    '---------------------------------------------------------
    '                     Was ist das denn?????
    '---------------------------------------------------------
    Public Overridable ReadOnly Property VNAusAdresse() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Organschaft - Sollen wir uns mal drüber unterhalten."
    Public Overridable ReadOnly Property Organschaft() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

    Public Overridable ReadOnly Property VVAAuslieferung() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property BestGruppieren() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Anrufen() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property AutoBestellung() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Markiert() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Verlagsauslieferung() As String
        Get
            Return False
        End Get
    End Property

#Region "Entspricht das der Definition im Konzept?"
    Public Overridable ReadOnly Property Jahresguthaben() As Double
        '---------------------------------------------------------
        '               Aus dem Konzept
        '    Guthaben eines Kunden
        '    Nur ein gutes Jahr lang
        '            Quatsch
        '       Jahresguthaben macht irgendwie keinen Sinn
        '       Ganz anders besteht wohl die Idee der KartenNr.
        '       Guthaben eines Kunden mit auflad-barer EC-Karte
        '---------------------------------------------------------
        Get
            Return 0
        End Get
    End Property
#End Region
    Public Overridable ReadOnly Property AktuellesGuthaben() As Double
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property Skonto() As Double
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property Rabatt() As Double
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property VersandBedingung() As Integer
        '---------------------------------------------------------
        '   Was ist was:
        '       frei Lager
        '       unfrei
        '       frei Haus / fei Verwendungsstelle
        '       Von QuaveTixIsEbayDingens wissen wir nur:
        '           "keine Angabe"
        '           "1 Lieferung"
        'OldComment:
        '                   Falsch
        '       Es fehlen noch Band/Einheit-Komplett
        '---------------------------------------------------------
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Rechnungskopien, FormVorlage01 and FormVorlage02 default to 1 rather than 0.
    ''' </summary>
    Public Overridable ReadOnly Property Rechnungskopien() As Integer
        Get
            Return 1
        End Get
    End Property
    Public Overridable ReadOnly Property Remissionstage() As Integer
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property AbobenachrichtigungspreisKz() As Integer
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property FormVorlage01() As Integer
        Get
            Return 1
        End Get
    End Property
    Public Overridable ReadOnly Property FormVorlage02() As Integer
        Get
            Return 1
        End Get
    End Property
    '---------------------------------------------------------
    '                   Ist das nicht Kundenabhängig?
    '---------------------------------------------------------
    Public Overridable ReadOnly Property Bonität() As Integer
        Get
            Return 0
        End Get
    End Property


#Region "MitgliedIn"
    '---------------------------------------------------------
    '                   Was ist das denn?
    '                  Berechtigungsgruppe?
    '---------------------------------------------------------
    Public Overridable ReadOnly Property MitgliedIn() As Integer
        Get
            Return 0
        End Get
    End Property
#End Region

    Public Overridable ReadOnly Property Zahlungsfrist() As Integer
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property Skontofrist() As Integer
        Get
            Return 0
        End Get
    End Property
End Class

''' <summary>
''' Base of an article import source. The subclass supplies the connection (OpenDatabase,
''' CloseDatabase), the iteration over hits (StartISBNSearch, EndISBNSearch) and the mapping of one
''' hit into objCurArtikel (GefundeneDatenÜbernehmen). This class runs the loop and stores each
''' result.
''' </summary>
Public MustInherit Class clsBaseQuaveTixArtikelImport
    ''' <summary>
    ''' Receives every article passed to AddNewArtikel for the lifetime of this object.
    ''' </summary>
    Private objSearchResults As New clsArtikelImportResultCollection
    ''' <summary>
    ''' The article being filled. SearchISBN and CheckArtikelVK_ISBN assign a fresh instance before
    ''' each GefundeneDatenÜbernehmen call, so an override writes into this one instead of creating
    ''' its own.
    ''' </summary>
    Friend objCurArtikel As clsBaseQuaveTixArtikel
    Private intRec As Integer
    Private lngArtikelident As Int32
    Private lngLieferantNr As Int32

    Private strProgID As String
    '---------------------------------------------------------
    '           Zugangsdaten für Suchen per WWW
    '           Die hoffentlich direkt hier gesetzt werden.
    '---------------------------------------------------------
    Private strWebLogin As String = ""
    Private strWebPwd As String = ""
    Private strWebDB As String = ""
    '---------------------------------------------------------
    '           Zugangsdaten für Suchen auf lockaler
    '           oder Netzwerk CD
    '---------------------------------------------------------
    Private strCDLogin As String = ""
    Private strCDPfad As String = ""
    Private strCDPwd As String = ""
    Private strCDDB As String = ""

    Public Property WebLogin() As String
        Get
            Return strWebLogin
        End Get
        Set(ByVal Value As String)
            strWebLogin = Value
        End Set
    End Property

    Public Property WebPwd() As String
        Get
            Return strWebPwd
        End Get
        Set(ByVal Value As String)
            strWebPwd = Value
        End Set
    End Property

    Public Property WebDB() As String
        Get
            Return strWebDB
        End Get
        Set(ByVal Value As String)
            strWebDB = Value
        End Set
    End Property

    ''' <summary>
    ''' CDLogin, CDPwd, CDPfad and CDDB are passed to the native session and database open in
    ''' clsVLBAPI.OpenDatabase.
    ''' </summary>
    Public Property CDLogin() As String
        Get
            Return strCDLogin
        End Get
        Set(ByVal Value As String)
            strCDLogin = Value
        End Set
    End Property

    Public Property CDPwd() As String
        Get
            Return strCDPwd
        End Get
        Set(ByVal Value As String)
            strCDPwd = Value
        End Set
    End Property

    Public Property CDPfad() As String
        Get
            Return strCDPfad
        End Get
        Set(ByVal Value As String)
            ' Adds a trailing backslash unless the path already ends in one or is the literal
            ' "online". For example, "D:\Daten" becomes "D:\Daten\" and "online" stays as it is;
            ' an empty value becomes "\".
            If Right(Value, 1) <> "\" And Value <> "online" Then
                strCDPfad = Value & "\"
            Else
                strCDPfad = Value
            End If
        End Set
    End Property

    Public Property CDDB() As String
        Get
            Return strCDDB
        End Get
        Set(ByVal Value As String)
            strCDDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty in the base class. An override fills objCurArtikel from the current hit and must move
    ''' on to the next one, because the search loops call it until EndISBNSearch returns True.
    ''' </summary>
    Friend Overridable Sub GefundeneDatenÜbernehmen()

    End Sub

    ''' <summary>
    ''' Contract as the loops below use it: StartISBNSearch returns True when at least one hit
    ''' exists and positions on the first. EndISBNSearch is asked after each hit and returns True
    ''' once all hits have been read.
    ''' </summary>
    Public MustOverride Function StartISBNSearch(ByVal ISBN As String) As Boolean
    Public MustOverride Function EndISBNSearch(ByVal ISBN As String) As Boolean
    ''' <summary>
    ''' Fills the given address with the publisher data of the hit at the current position.
    ''' </summary>
    Friend MustOverride Sub GetVerlagsdaten(ByVal objAdr As clsQuaveTixBaseAdresse)

    ''' <summary>
    ''' Opens the directory, stores every hit for the ISBN and closes the directory again. Returns
    ''' True when the ISBN was found. If the directory cannot be opened, a message box is shown and
    ''' the function returns False.
    ''' </summary>
    Public Function SearchISBN(ByVal ISBN As String) As Boolean
        Dim blnRet As Boolean

        ' When OpenDatabase returns False, both the search and CloseDatabase are skipped, so no
        ' close is issued for an open that did not succeed.
        If OpenDatabase() Then
            blnRet = False
            If StartISBNSearch(ISBN) Then
                blnRet = True
                ' Do...Loop Until runs the body before the first EndISBNSearch check, which suits
                ' StartISBNSearch having just confirmed a hit. With two hits, the first pass reads
                ' hit 0 and the check finds one left; the second pass reads hit 1 and the check
                ' ends the loop.
                Do
                    objCurArtikel = New clsBaseQuaveTixArtikel
                    GefundeneDatenÜbernehmen()
                    AddNewArtikel(objCurArtikel)
                Loop Until EndISBNSearch(ISBN)
            End If
            ' Runs whether or not the ISBN was found, balancing the OpenDatabase above.
            CloseDatabase()
            Return blnRet
        Else
            MsgBox("Datenbank konnte nicht geöffnet werden!")
        End If
    End Function

    ''' <summary>
    ''' For each hit, compares the directory's retail price with the VK stored for Artikelident and
    ''' writes the directory's price when they differ. A matching price, or an Artikelident with no
    ''' row, leaves the table unchanged. Returns True when the directory holds the ISBN.
    ''' </summary>
    Public Overridable Function CheckArtikelVK_ISBN(ByVal Artikelident As Integer, ByVal ISBN As String) As Boolean
        Dim blnRet As Boolean

        Dim cmdUpd As SqlCommand
        Dim ds As DataSet
        Dim dr As DataRow

        ' If the open fails, blnRet stays False and the table is not touched.
        If OpenDatabase() Then
            If StartISBNSearch(ISBN) Then
                blnRet = True
                Do
                    objCurArtikel = New clsBaseQuaveTixArtikel
                    GefundeneDatenÜbernehmen()
                    ' The stored VK is read again for each hit. With several hits, each one is
                    ' compared against the row as the previous hit's update left it.
                    ds = OpenRecordset("SELECT VK FROM Artikel WHERE Artikelident=" & Artikelident, objActiveConnection)
                    If ds.Tables(0).Rows.Count > 0 Then
                        dr = ds.Tables(0).Rows(0)
                        ' With Option Strict Off, the Double VK is compared directly with the
                        ' late-bound column value.
                        If objCurArtikel.VK <> dr("VK") Then
                            dr = Nothing
                            ds = Nothing
                            cmdUpd = New SqlCommand
                            cmdUpd.Connection = objActiveConnection
                            cmdUpd.CommandType = CommandType.Text
                            ' The price goes into the statement as an SQL literal. Replacing the
                            ' comma turns a decimal written by a comma culture, such as "12,5",
                            ' into "12.5", giving SET VK=12.5.
                            cmdUpd.CommandText = "UPDATE Artikel SET VK=" & Replace(objCurArtikel.VK.ToString, ",", ".") & " WHERE Artikelident=" & Artikelident
                            cmdUpd.ExecuteNonQuery()
                            cmdUpd = Nothing
                        End If
                    End If
                Loop Until EndISBNSearch(ISBN)
            End If
            ' Runs after the loop even when no hit was found, balancing the successful open.
            CloseDatabase()
            dr = Nothing
            ds = Nothing
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' Keeps the article in the in-memory results, passes it to ArtikelEintragen with the current
    ''' ProgID and LieferantNr, and records it as a hit of the ProgID in TMP_Artikel_SucheErgebnis.
    ''' </summary>
    Public Sub AddNewArtikel(ByVal Artikel As clsBaseQuaveTixArtikel)
        ' objActiveConnection must already be open, since the insert runs on it directly.
        Dim cmdErgebnis As New SqlCommand

        ' The article is added to the in-memory results before the database writes, so it stays
        ' there even if a later write throws.
        objSearchResults.Add(Artikel)
        ArtikelEintragen(strProgID, True, LieferantNr, Artikel, 0)
        ' The search links the row to the article by the EAN as Artikel.ISBN holds it.
        cmdErgebnis.Connection = objActiveConnection
        ' Each row written here gets Artikelident 0; only ProgID and EAN vary.
        cmdErgebnis.CommandText = "INSERT INTO TMP_Artikel_SucheErgebnis(ProgID,EAN,Artikelident) VALUES(@ProgID,@EAN,0)"
        cmdErgebnis.Parameters.AddWithValue("@ProgID", If(strProgID, ""))
        ' Hyphens are dropped, so the EAN text "978-3-16-148410-0" is stored as "9783161484100".
        cmdErgebnis.Parameters.AddWithValue("@EAN", Replace(Artikel.EAN.Value, "-", ""))
        cmdErgebnis.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Callers pair each True result of OpenDatabase with one CloseDatabase. clsVLBAPI counts these
    ''' pairs and keeps its session open until the outermost close.
    ''' </summary>
    Public MustOverride Function OpenDatabase() As Boolean
    Public MustOverride Sub CloseDatabase()

    ''' <summary>
    ''' AddNewArtikel reads ProgID and LieferantNr for the article entry and the search result row,
    ''' so both must be set before a search.
    ''' </summary>
    Public Property ProgID() As String
        Get
            Return strProgID
        End Get
        Set(ByVal Value As String)
            strProgID = Value
        End Set
    End Property

    Public Property LieferantNr() As Int32
        Get
            Return lngLieferantNr
        End Get
        Set(ByVal Value As Int32)
            lngLieferantNr = Value
        End Set
    End Property

End Class

Public Class clsVLBAdresseImport
    Inherits clsBaseQuaveTixAdresseImport


    Dim lngSession As Integer
    Dim lngSearch As Integer

    Public Sub Set_Session_Search_Document()

    End Sub

    Public Overrides Property Anrede() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Gruppe() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public Overrides Property Land() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Name1() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Name2() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Nummer() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public Overrides Property Ort() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property PLZ() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Strasse() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property SuchName() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
End Class

''' <summary>
''' Article import over the native vlbapi.dll. A session handle and a search handle are kept in
''' fields, and a cursor over the documents of the current search links StartISBNSearch,
''' GefundeneDatenÜbernehmen and EndISBNSearch.
''' </summary>
Public Class clsVLBAPI
    Inherits clsBaseQuaveTixArtikelImport

#Region "Fehlerkonstanten"
    ''' <summary>
    ''' Native result codes. The wrappers below treat 0 as success and any other result as failure.
    ''' </summary>
    Const VLB_ERROR_INVALIDPARAMS = 1
    Const VLB_ERROR_UNKNOWNDATABASE = 2
    Const VLB_ERROR_CANNOTOPENDATABASE = 3
    Const VLB_ERROR_TOOMANYSEARCHES = 4
    Const VLB_ERROR_EXPRESSIONERROR = 5
    Const VLB_ERROR_NOTAVAILABLEFIELD = 6
    Const VLB_ERROR_NOPUBLISHERBASE = 7
    Const VLB_ERROR_NOSERIES = 8
    Const VLB_ERROR_NOHIERARCHY = 9
    Const VLB_ERROR_NOANCESTORS = 10
    Const VLB_ERROR_UNKNOWNINDEX = 11
    Const VLB_ERROR_TOOMANYINDEXES = 12
    Const VLB_ERROR_INVALIDPOSITION = 13
    Const VLB_ERROR_INVALIDPASSWORD = 14
    Const VLB_ERROR_DATANOTFOUND = 15
    Const VLB_ERROR_BADSIGNATURE = 16
    Const VLB_ERROR_BADDISKFORMAT = 17
    Const VLB_ERROR_DATAINUSE = 18
    Const VLB_ERROR_CONNECTIONERROR = 20
    Const VLB_ERROR_SERVERERROR = 21
    Const VLB_ERROR_UNKNOWNUSER = 22
#End Region

    Private strLine As String
    ''' <summary>
    ''' Native handles, where 0 means no open session or search; the closing code resets them to 0.
    ''' </summary>
    Private lngSession As Integer
    Private lngSearch As Integer

    ''' <summary>
    ''' Cdecl matches the calling convention of the exports, and ExactSpelling binds the underscore
    ''' names exactly as written. StringBuilder arguments are passed as ANSI strings, and ByRef
    ''' Integer arguments receive handles or counts from the DLL.
    ''' </summary>
    <DllImport("vlbapi.dll", EntryPoint:="_VLB_OpenSession", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_OpenSession(ByVal CdPath As StringBuilder, ByVal UserID As StringBuilder, ByVal Passwort As StringBuilder, ByRef Session As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_GetDiscVersion", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_GetDiscVersion(ByVal Session As Integer, ByVal Buffer As StringBuilder, ByVal BuffSize As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_OpenDatabase", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_OpenDatabase(ByVal Session As Integer, ByVal DatabaseName As StringBuilder) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_OpenSearch", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_OpenSearch(ByVal Session As Integer, ByVal SearchExpression As StringBuilder, ByRef hSearch As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_CloseSearch", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_CloseSearch(ByVal Session As Integer, ByVal hSearch As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_CloseSession", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_CloseSession(ByVal Session As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_QueryNumDocuments", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_QueryNumDocuments(ByVal Session As Integer, ByVal hSearch As Integer, ByRef pNumDocuments As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_QueryCell", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_QueryCell(ByVal Session As Integer, ByVal hSearch As Integer, ByVal hDocumentIndex As Integer, ByVal Field As Integer, ByVal buffer As StringBuilder, ByVal BufferSize As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_QueryNumFields", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_QueryNumFields(ByVal Session As Integer, ByVal hSearch As Integer, ByVal hDocumentIndex As Integer, ByRef NumFields As Integer) As Integer
    End Function

    <DllImport("vlbapi.dll", EntryPoint:="_VLB_QueryFieldCode", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_QueryFieldCode(ByVal Session As Integer, ByVal hSearch As Integer, ByVal hDocumentIndex As Integer, ByVal FieldIndex As Integer, ByRef VLBFieldNr As Integer) As Integer
    End Function

    ''' <summary>
    ''' Bound to the same _VLB_QueryCell entry point as VLB_QueryCell, so both names call the same
    ''' native function.
    ''' </summary>
    <DllImport("vlbapi.dll", EntryPoint:="_VLB_QueryCell", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function VLB_QueryPublisherCell(ByVal Session As Integer, ByVal hSearch As Integer, ByVal hDocumentIndex As Integer, ByVal Field As Integer, ByVal buffer As StringBuilder, ByVal BufferSize As Integer) As Integer
    End Function

    Dim strDiscVersion As StringBuilder

    ''' <summary>
    ''' One buffer reused by every cell query. Each result is copied out with ToString before the
    ''' next query overwrites it, and queries give 1000 as its size, which is within the 5000
    ''' capacity.
    ''' </summary>
    Dim strBuff As New StringBuilder(5000)
    ''' <summary>
    ''' Number of OpenDatabase calls not yet matched by CloseDatabase; the session exists only while
    ''' this count is above 0.
    ''' </summary>
    Dim intOpenCount As Integer
    Dim intDocumentsFound As Integer
    ''' <summary>
    ''' Zero-based index of the next document to read, running from 0 up to intDocumentsFound.
    ''' </summary>
    Dim intCurDocument As Integer
    Dim intCellsFound As Integer

    Public Overrides Function OpenDatabase() As Boolean
        Dim intRes As Integer
        Dim blnRet As Boolean

        Dim strUserID As New StringBuilder
        Dim strPwd As New StringBuilder
        Dim strPfad As New StringBuilder
        Dim strDB As New StringBuilder

        ' Only the first open creates the session. Two opens give a count of 2; one close lowers
        ' it to 1 and keeps the session, and the next close ends the session and sets 0. A failed
        ' first open leaves the count at 0, so the next call tries again.
        If intOpenCount = 0 Then
            strUserID.Append(CDLogin)
            strPwd.Append(CDPwd)
            strPfad.Append(CDPfad)
            strDB.Append(CDDB)

            strDiscVersion = New StringBuilder(100)

            ' An exception, such as a missing DLL or entry point, or a native result code other
            ' than 0 makes this return False; a session opened before the failure is closed again.
            Try
                intRes = VLB_OpenSession(strPfad, strUserID, strPwd, lngSession)
                ' The database is opened only on a session that opened with result 0.
                If intRes = 0 Then intRes = VLB_OpenDatabase(lngSession, strDB)
                If intRes = 0 Then
                    intOpenCount += 1
                    blnRet = True
                ElseIf lngSession <> 0 Then
                    VLB_CloseSession(lngSession)
                    lngSession = 0
                End If
            Catch ex As Exception
                blnRet = False
            End Try
        Else
            intOpenCount += 1
            Return True
        End If

        Return blnRet
    End Function

    Public Overrides Sub CloseDatabase()
        ' Only the close that matches the first open ends the native session.
        If intOpenCount = 1 Then
            If lngSession <> 0 Then
                VLB_CloseSession(lngSession)
                lngSession = 0
            End If
            intOpenCount = 0
        Else
            intOpenCount -= 1
        End If
    End Sub

    Public Overrides Function StartISBNSearch(ByVal ISBN As String) As Boolean
        Dim intRes As Integer
        Dim strSuchText As New System.Text.StringBuilder

        Try
            intDocumentsFound = 0
            ' The search expression is the prefix IS= followed by the ISBN without hyphens, so
            ' "3-16-148410-X" gives "IS=316148410X".
            strSuchText.Append("IS=" & Replace(ISBN, "-", ""))
            intRes = VLB_OpenSearch(lngSession, strSuchText, lngSearch)
            ' The native result codes are not checked here; the document count alone decides the
            ' outcome.
            intRes = VLB_QueryNumDocuments(lngSession, lngSearch, intDocumentsFound)
            ' Without a document EndISBNSearch is never reached, so the search is closed here.
            If intDocumentsFound = 0 Then
                VLB_CloseSearch(lngSession, lngSearch)
                lngSearch = 0
            End If
            ' Resets the cursor so that GefundeneDatenÜbernehmen starts at the first document.
            intCurDocument = 0
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' After an exception the count can still be 0 from the reset at the top, and that reports
        ' no hit.
        Return (intDocumentsFound > 0)
    End Function

    Public Overrides Function EndISBNSearch(ByVal ISBN As String) As Boolean
        ' Once the cursor has passed the last document, this closes the search and returns True.
        ' Otherwise the function ends without a Return and yields False, which keeps the loop
        ' going.
        If intCurDocument >= intDocumentsFound Then
            VLB_CloseSearch(lngSession, lngSearch)
            lngSearch = 0
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads the field with the given code from the document at the cursor. Any nonzero native
    ''' result, such as for a field the document lacks, gives an empty string.
    ''' </summary>
    Private Function GetValue(ByVal VLBField As Integer) As String
        Dim intRes As Integer

        intRes = VLB_QueryCell(lngSession, lngSearch, intCurDocument, VLBField, strBuff, 1000)
        If intRes = 0 Then
            Return strBuff.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Copies publisher cells of the document at intCurDocument into the address by fixed field
    ''' codes, each empty when absent. GefundeneDatenÜbernehmen advances the cursor, so which
    ''' document is read depends on whether this runs before or after it.
    ''' </summary>
    Friend Overrides Sub GetVerlagsdaten(ByVal objAdr As clsQuaveTixBaseAdresse)
        objAdr.Name1 = Me.GetPublisherData(8224)
        objAdr.Name2 = Me.GetPublisherData(8240)
        objAdr.Strasse = Me.GetPublisherData(8304)
        objAdr.PLZ = Me.GetPublisherData(8325)
        objAdr.Ort = Me.GetPublisherData(8496)
        objAdr.Land = Me.GetPublisherData(8560)
        objAdr.Telefon = Me.GetPublisherData(8704)
        objAdr.eMail = Me.GetPublisherData(8768)
        objAdr.Fax = Me.GetPublisherData(8784)
        objAdr.VerkehrsNr = Me.GetPublisherData(8800)
        objAdr.UmsatzSteuerID = Me.GetPublisherData(8965)
    End Sub

    Private Function GetPublisherData(ByVal FieldNr As Integer) As String
        Dim intRes As Integer

        intRes = VLB_QueryPublisherCell(lngSession, lngSearch, intCurDocument, FieldNr, strBuff, 1000)
        If intRes = 0 Then
            Return strBuff.ToString
        Else
            Return ""
        End If
    End Function

    Friend Overrides Sub GefundeneDatenÜbernehmen()
        Dim intRes As Integer
        Dim i As Integer
        Dim Field As Integer

        ' Does nothing once the cursor has passed the last document, so an extra call neither
        ' reads nor advances.
        If intDocumentsFound > 0 And intCurDocument < intDocumentsFound Then
            MyBase.GefundeneDatenÜbernehmen()
            ' Walks the document's fields by position. Each position's field code picks the target
            ' property, and codes not listed below are skipped.
            intRes = VLB_QueryNumFields(lngSession, lngSearch, intCurDocument, intCellsFound)
            For i = 0 To intCellsFound - 1
                intRes = VLB_QueryFieldCode(lngSession, lngSearch, intCurDocument, i, Field)

                Select Case Field
                    Case 4128  'Haupttitel
                        objCurArtikel.Titel = GetValue(Field)
                    Case 4112  'Autor
                        objCurArtikel.Autor = GetValue(Field)
                    Case 4144  'Untertitel #Ich hab keinen, aber wir können uns abwechseln.
                        objCurArtikel.Untertitel = GetValue(Field)
                    Case 4707   'Ladenpreis
                        objCurArtikel.VK = GetXth_Number(GetValue(Field), 1)
                    Case 4708   'Ladenpreis deutsch
                        objCurArtikel.AddPreis(0, 0, GetXth_Number(GetValue(Field), 1), 0, "EUR(A)")
                    Case 4711   'MwStSatz
                        ' CByte accepts only numeric text in the Byte range; empty or other text
                        ' raises an exception.
                        objCurArtikel.MWST = CByte(GetValue(Field))
                    Case 4102  'LibriNummer
                        objCurArtikel.LibriNr = GetValue(Field)
                    Case 4103  'Umbreitnummer
                        objCurArtikel.UmbreitNr = GetValue(Field)
                    Case 4624   'Auflage
                        objCurArtikel.Auflage = GetValue(Field)
                    Case 4704   'Einbandart
                        objCurArtikel.Einband = GetValue(Field)
                    Case 4673   'Bandnummer
                        objCurArtikel.BandNr = GetValue(Field)
                    Case 5392   'Zusatztext
                        objCurArtikel.Zusatztext = GetValue(Field)
                    Case 12306  'EAN
                        ' The EAN is stored as delivered, and AddNewArtikel strips its hyphens
                        ' later.
                        objCurArtikel.EAN.Value = GetValue(Field)
                    Case 14600  'Warengruppenindex
                        objCurArtikel.WarGrIndex = GetValue(Field)
                    Case 14601  'Warengruppe
                        objCurArtikel.Warengruppe = GetValue(Field)
                    Case 4101   'Barsortiment
                        objCurArtikel.Barsortiment = GetValue(Field)
                    Case 4656  'Verlag
                        objCurArtikel.Verlag = GetValue(Field)
                    Case 4720  'LadenpreisCH
                        ' The VAT rate is queried again by its own code, so this price gets a rate
                        ' even when the MwStSatz field comes after this one in the document, and
                        ' rate 0 when the document has none.
                        objCurArtikel.AddPreis(0, 0, GetXth_Number(GetValue(Field), 1), CByte(Val(GetValue(4711))), "SFR")
                End Select
            Next
            ' Advancing the cursor here is what lets EndISBNSearch end the loop in SearchISBN.
            intCurDocument += 1
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

End Class
