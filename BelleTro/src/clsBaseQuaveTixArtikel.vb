Imports System.Data.SqlClient

''' <summary>
''' One article as an import fills it (clsBaseQuaveTixArtikelImport.objCurArtikel) and as
''' modArtikel.ArtikelEintragen writes it. Texts are empty and numbers 0 until set.
''' </summary>
Public Class clsBaseQuaveTixArtikel
    Private objEAN As New clsEAN
    Private objColPreise As New Collection
    Private strMatchcode As String = ""

    Public Property Artikelident() As Integer
    Public Property Titel() As String = ""
    Public Property Untertitel() As String = ""
    Public Property Autor() As String = ""
    Public Property Verlag() As String = ""
    Public Property BandNr() As String = ""
    Public Property Barsortiment() As String = ""
    Public Property Auflage() As String = ""
    Public Property Einband() As String = ""
    Public Property Erscheinung() As String = ""
    Public Property Zusatztext() As String = ""
    Public Property Reihe() As String = ""
    Public Property PreisInfo() As String = ""
    Public Property TitelNr() As String = ""
    Public Property KNONr() As String = ""
    Public Property LibriNr() As String = ""
    Public Property KOENr() As String = ""
    Public Property UmbreitNr() As String = ""
    Public Property Meldeschlüssel() As String = ""
    Public Property BestellNr() As String = ""
    Public Property Warengruppe() As String = ""
    Public Property WarGrIndex() As String = ""
    Public Property VerpackEinheit() As String = ""
    Public Property VK() As Double
    Public Property EKNetto() As Double
    Public Property Gewicht() As Double
    Public Property MinBestand() As Double
    Public Property MaxBestand() As Double
    Public Property VerpackMenge() As Double
    Public Property Preisbindung() As Integer
    Public Property SkontoFähig() As Integer
    Public Property MWST() As Byte

    Public ReadOnly Property EAN() As clsEAN
        Get
            Return objEAN
        End Get
    End Property

    ''' <summary>
    ''' Unless set, Titel and Autor joined by the separator of the setting TzMatchcode.
    ''' </summary>
    Public Property Matchcode() As String
        Get
            If strMatchcode = "" Then
                Return Titel & GlobalVar.Artikel_TrennzeichenMatchcode() & Autor
            End If
            Return strMatchcode
        End Get
        Set(ByVal Value As String)
            strMatchcode = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a further price of the article for SonstPreisSpeichern, one per call.
    ''' </summary>
    Public Sub AddPreis(ByVal EKNetto As Double, ByVal Rabatt As Double, ByVal VK As Double, ByVal MWST As Byte, ByVal WKZ As String)
        objColPreise.Add(New clsPreisInfo(EKNetto, Rabatt, VK, MWST, WKZ))
    End Sub

    ''' <summary>
    ''' Writes the kept prices for Artikelident into SonstPreise, replacing a stored price of the
    ''' same currency.
    ''' </summary>
    Public Sub SonstPreisSpeichern(ByVal MyConn As SqlConnection)
        Dim objPreis As clsPreisInfo
        Dim cmd As New SqlCommand

        cmd.Connection = MyConn
        cmd.CommandText = "DELETE FROM SonstPreise WHERE Artikelident=@Artikelident AND WKZ=@WKZ;" & _
            "INSERT INTO SonstPreise(Artikelident,WKZ,EKNetto,Rabatt,VK,MWST) VALUES(@Artikelident,@WKZ,@EKNetto,@Rabatt,@VK,@MWST)"
        For Each objPreis In objColPreise
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@Artikelident", Artikelident)
            cmd.Parameters.AddWithValue("@WKZ", objPreis.WKZ)
            cmd.Parameters.AddWithValue("@EKNetto", objPreis.EKNetto)
            cmd.Parameters.AddWithValue("@Rabatt", objPreis.Rabatt)
            cmd.Parameters.AddWithValue("@VK", objPreis.VK)
            cmd.Parameters.AddWithValue("@MWST", CInt(objPreis.MWST))
            cmd.ExecuteNonQuery()
        Next
    End Sub

    Public Sub WeitereISBNSpeichern(ByVal MyConn As SqlConnection)
        ' No import supplies further ISBNs of an article, so there is nothing to store.
    End Sub
End Class
