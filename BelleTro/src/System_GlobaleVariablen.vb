' Loads program-wide settings from the key/value table that the clsVorgaben base class reads and
' writes, keeps them in private fields, and hands them out through read-only functions. The
' constructor calls Reload right after the base constructor has built the database commands, so
' every field is filled before any getter runs. Reload can be called again later to pick up
' changed values. Each read uses the GetCustomProperty overload that writes the given default into
' the table when the key is missing, so the first Reload on a new database also fills the table
' with defaults.
Imports System.Data.SqlClient

Public Class System_GlobaleVariablen
    Inherits clsVorgaben

    Private m_Hauswährung As String
    Private m_Druckwährung As String
    Private m_Kassenwährung As String
    Private m_DefaultSuchKey As Integer
    Private m_IndexEAN As String
    Private m_AbholscheinFürJedenArtikel As Boolean
    Private m_EigeneArtikelNrAnzeigen As Boolean
    Private m_EigeneArtikelNrEindeutig As Boolean
    Private m_SerienNrVerarbeitung As Boolean
    Private m_MatchcodeNeuAufbauen As Boolean
    Private m_TrennzeichenMatchcode As String
    Private m_WelcheWarengruppenVerarbeitung As Int16
    Private m_DefaultWarenGruppe As String
    Private m_DefaultWarenGruppeVerwenden As Boolean
    Private m_KönemannAdrNummer As Integer
    Private m_lngAdrNr_Libri As Integer
    Private m_lngAdrNr_SchulbuchLieferant As Integer
    Private m_lngAdrNr_KNO As Integer
    Private m_lngAdrNr_KOE As Integer
    Private m_lngAdrNr_Büchergilde As Integer
    Private m_lngAdrNr_Umbreit As Integer
    Private m_lngAdrNr_Asaph As Integer

    ''' <summary>
    ''' The address-number getters widen their Integer fields to Long; the values come from Reload.
    ''' </summary>
    Public Function ASAPH_AdressNr() As Long
        Return m_lngAdrNr_Asaph
    End Function

    Public Function Libri_AdressNr() As Long
        Return m_lngAdrNr_Libri
    End Function

    Public Function SchulbuchLieferant_AdressNr() As Long
        Return m_lngAdrNr_SchulbuchLieferant
    End Function

    Public Function KNO_AdressNr() As Long
        Return m_lngAdrNr_KNO
    End Function

    Public Function KOE_AdressNr() As Long
        Return m_lngAdrNr_KOE
    End Function

    Public Function Büchergilde_AdressNr() As Long
        Return m_lngAdrNr_Büchergilde
    End Function

    Public Function Umbreit_AdressNr() As Long
        Return m_lngAdrNr_Umbreit
    End Function

    Public Function EigeneArtikelNrEindeutig() As Boolean
        Return m_EigeneArtikelNrEindeutig
    End Function

    Public Function SerienNrVerarbeitung() As Boolean
        Return m_SerienNrVerarbeitung
    End Function

    Public Function Artikel_TrennzeichenMatchcode() As String
        Return m_TrennzeichenMatchcode
    End Function

    Public Function Artikel_MatchcodeNeuAufbauen() As Boolean
        Return m_MatchcodeNeuAufbauen
    End Function

    ''' <summary>
    ''' The three product-group predicates test the same number from the key KNO_Libri_Warengruppen:
    ''' 3, 13 and 0 each select one mode, and any other stored value makes all three return False.
    ''' </summary>
    Public Function KNO_Libri_WarenGruppen_3stellig() As Boolean
        Return m_WelcheWarengruppenVerarbeitung = 3
    End Function

    Public Function KNO_Libri_WarenGruppen_3stellig_zugeordnet() As Boolean
        Return m_WelcheWarengruppenVerarbeitung = 13
    End Function

    Public Function Eigen_WarenGruppen() As Boolean
        Return m_WelcheWarengruppenVerarbeitung = 0
    End Function

    Public Function GetDefaultWarenGruppe() As String
        GetDefaultWarenGruppe = m_DefaultWarenGruppe
    End Function

    Public Function GetDefaultWarenGruppeVerwenden() As Boolean
        GetDefaultWarenGruppeVerwenden = m_DefaultWarenGruppeVerwenden
    End Function

    Public Function AbholscheinFürJedenArtikel() As Boolean
        Return m_AbholscheinFürJedenArtikel
    End Function

    Public Function EigeneArtikelNrAnzeigen() As Boolean
        Return m_EigeneArtikelNrAnzeigen
    End Function

    Public Function GetKassenwährung() As String
        GetKassenwährung = m_Kassenwährung
    End Function

    Public Function GetHauswährung() As String
        GetHauswährung = m_Hauswährung
    End Function

    Public Function GetDruckwährung() As String
        Return m_Druckwährung
    End Function

    Public Function VK_kalkulieren() As Boolean
        ' ist nun ein Aufruf der Kasse
    End Function

    ''' <summary>
    ''' The base constructor runs Init, which prepares the select and insert commands. Reload
    ''' depends on them, so it must come after MyBase.New.
    ''' </summary>
    Public Sub New(ByVal MyConn As SQLConnection)
        MyBase.New(MyConn)
        Reload()
    End Sub

    Public Sub Reload()
        m_Hauswährung = GetCustomProperty("Hauswährung", "EUR")
        m_Druckwährung = GetCustomProperty("Druckwährung", "EUR")
        m_Kassenwährung = GetCustomProperty("Kassenwährung", "EUR")
        ' Str(1) yields " 1" with a leading sign space, and Val reads that as 1.
        m_DefaultSuchKey = Val(GetCustomProperty("Default_SuchKey", Str(1)))
        m_IndexEAN = GetCustomProperty("IndexFeld_EAN", "ISBN")
        ' Flags are stored as text and become True for any nonzero number. The default "-1"
        ' switches the feature on, and "0" or text that Val cannot read as a number (Val gives 0)
        ' turns it off.
        m_AbholscheinFürJedenArtikel = Val(GetCustomProperty("AbholscheinFürJedenArtikel", "-1")) <> 0
        m_EigeneArtikelNrAnzeigen = Val(GetCustomProperty("EigeneArtikelNrAnzeigen", "-1")) <> 0
        m_EigeneArtikelNrEindeutig = Val(GetCustomProperty("EigeneArtikelNrEindeutig", "0")) <> 0
        m_SerienNrVerarbeitung = Val(GetCustomProperty("SerienNrVerarbeitung", "0")) <> 0
        m_TrennzeichenMatchcode = GetCustomProperty("TzMatchcode", ";")
        ' Here the text is converted to Boolean directly, not through Val. "0" gives False and
        ' "-1" gives True, but text that is neither a number nor True/False raises a conversion
        ' error.
        m_MatchcodeNeuAufbauen = GetCustomProperty("Artikel_MatchcodeNeu", "0")
        m_WelcheWarengruppenVerarbeitung = Val(GetCustomProperty("KNO_Libri_Warengruppen", "0"))
        m_DefaultWarenGruppe = GetCustomProperty("DefaultWarenGruppe", "")
        m_DefaultWarenGruppeVerwenden = GetCustomProperty("DefaultWarGrVerw", "-1")
        ' This line and the m_lngAdrNr_KOE line read the same key KOEAdressNr, so both fields
        ' always hold the same number after Reload.
        m_KönemannAdrNummer = Val(GetCustomProperty("KOEAdressNr", "80003"))
        m_lngAdrNr_Libri = Val(GetCustomProperty("LibriAdressNr", "80000"))
        m_lngAdrNr_SchulbuchLieferant = Val(GetCustomProperty("SchulbuchAdressNr", "0"))
        m_lngAdrNr_KNO = Val(GetCustomProperty("KNOAdressNr", "80001"))
        m_lngAdrNr_KOE = Val(GetCustomProperty("KOEAdressNr", "80003"))
        m_lngAdrNr_Büchergilde = Val(GetCustomProperty("BüchergildeAdressNr", ""))
        m_lngAdrNr_Umbreit = Val(GetCustomProperty("UmbreitAdressNr", "80002"))
        m_lngAdrNr_Asaph = Val(GetCustomProperty("ASAPHAdressNr", "80005"))

    End Sub

End Class
