Imports System.Data.SqlClient

Public Class clsWährungen
    ' entweder umwandeln mit festem Multiplikator
    ' oder zu einem Währungscode

    Private objCol As Collection
    Private objColID As Collection
    Private objColWKZ As Collection ' als Zugriff auf WKZ
    Private objRundung As clsRundung
    ''' <summary>
    ''' While this is non-zero, every Umrechnen ignores both currency codes and only multiplies by
    ''' it; SetUmrechnungsfaktor(0) goes back to the table.
    ''' </summary>
    Private dblWKZFaktor As Double = 0 ' Anderen Währungsfaktor als Standard-Tabelle - die Datenbank.. eigentlich ist 0 der Default

    ''' <summary>
    ''' Setzt den Wechselkurs für weitere Umrechnungen bis Inaktivierung 
    ''' </summary>
    ''' <param name="dblW"></param>
    ''' <remarks></remarks>
    Public Sub SetUmrechnungsfaktor(ByVal dblW As Double)
        dblWKZFaktor = dblW
    End Sub

    ''' <summary>
    ''' Rundungstabelle für ein Auftrag setzen - die kann von der Standard-Tabelle abweichen
    ''' </summary>
    ''' <param name="AuftragNr"></param>
    ''' <remarks></remarks>
    Public Sub SetAuftragRundung(ByVal AuftragNr As String)
        objRundung.SetAuftragRundung(AuftragNr)
    End Sub

    ''' <summary>
    ''' Umrechnung von einem Währungscode in einen anderen Währungscode, anhand der vorhandenen Tabelle
    ''' </summary>
    ''' <param name="Wert"></param>
    ''' <param name="VonWährung"></param>
    ''' <param name="NachWährung"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Umrechnen(ByVal Wert As Double, ByVal VonWährung As Byte, ByVal NachWährung As Byte) As Double
        ' vorhanden sein muss der Eintrag in der Währungstabelle
        If dblWKZFaktor = 0 Then
            ' The byte code is looked up by its decimal text, so WKZ must hold that number as
            ' text. Example: factor 1.1 for the target and 1 for the source turn 10 into 11.
            Umrechnen = (Wert * FaktorWKZtoEUR(CStr(NachWährung))) / FaktorWKZtoEUR(CStr(VonWährung))
        Else
            Umrechnen = (Wert * dblWKZFaktor)
        End If
    End Function

    ''' <summary>
    ''' Umrechnung von einem Währungscode in einen anderen Währungscode, anhand der vorhandenen Tabelle
    ''' </summary>
    ''' <param name="Wert"></param>
    ''' <param name="VonWährung"></param>
    ''' <param name="NachWährung"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Umrechnen(ByVal Wert As Double, ByVal VonWährung As String, ByVal NachWährung As String) As Double
        ' vorhanden sein muss der Eintrag in der Währungstabelle
        If dblWKZFaktor = 0 Then
            Umrechnen = (Wert * FaktorWKZtoEUR(NachWährung)) / FaktorWKZtoEUR(VonWährung)
        Else
            Umrechnen = (Wert * dblWKZFaktor)
        End If
    End Function

    ''' <summary>
    ''' With RundungsTabelleVerwenden, RundenAuf is ignored and the rounding table decides.
    ''' </summary>
    Public Function Umrechnen(ByVal Wert As Double, ByVal VonWährung As String, ByVal NachWährung As String, ByVal RundenAuf As Integer, Optional ByVal RundungsTabelleVerwenden As Boolean = False) As Double
        ' vorhanden sein muss der Eintrag in der Währungstabelle
        If RundungsTabelleVerwenden Then
            If dblWKZFaktor = 0 Then
                Umrechnen = objRundung.Runde((Wert * FaktorWKZtoEUR(NachWährung)) / FaktorWKZtoEUR(VonWährung))
            Else
                Umrechnen = objRundung.Runde(Wert * dblWKZFaktor)
            End If
        Else
            If dblWKZFaktor = 0 Then
                Umrechnen = SetNachkomma(((Wert * FaktorWKZtoEUR(NachWährung)) / FaktorWKZtoEUR(VonWährung)), RundenAuf)
            Else
                Umrechnen = SetNachkomma(Wert * dblWKZFaktor, RundenAuf)
            End If
        End If
    End Function

    Public Sub New(ByVal myConnSt As SQLClient.SQLConnectionStringBuilder)
        Me.New(myConnSt.ConnectionString)
    End Sub

    Public Sub New()
        ' A context connection only works for code running inside SQL Server.
        Me.New("context connection=true")
    End Sub

    Public Sub New(ByVal MyConn As SQLConnection)
        MyBase.New()
        DatenLaden(MyConn)
    End Sub

    Private Function FaktorWKZtoEUR(ByVal WKZ As String) As Double
        Try
            ' An unknown code counts as factor 1, so a currency missing from the table converts
            ' silently. The factors are stored as text and converted back under the current
            ' culture.
            FaktorWKZtoEUR = objCol("K" & WKZ)
        Catch e As Exception
            FaktorWKZtoEUR = 1
        End Try
    End Function

    Private Sub New(ByVal myConnSt As String)
        MyBase.New()
        Dim MyC As New SQLConnection
        MyC.ConnectionString = myConnSt
        ' The connection is not opened here; Fill opens and closes it as needed.
        DatenLaden(MyC)
    End Sub

    Private Sub DatenLaden(ByVal MyConn As SQLConnection)
        Dim objSQL As New SqlDataAdapter
        Dim objCon As SQLConnection
        Dim objCmd As New SqlCommand
        Dim dsWährung As New DataSet

        objColID = New Collection
        objCol = New Collection
        objColWKZ = New Collection
        objCon = MyConn
        objCmd.CommandText = "SELECT * FROM Umrechnungskurse"
        objCmd.Connection = objCon
        objSQL.SelectCommand = objCmd
        objSQL.Fill(dsWährung)
        Dim currentRow As DataRow
        For Each currentRow In dsWährung.Tables(0).Rows
            ' A duplicate WKZ raises an exception, because Collection keys must be unique; lookups
            ' ignore case.
            objCol.Add(currentRow("FaktorNachEUR").ToString(), "K" & currentRow("WKZ").ToString())
        Next
        ' The rounding table uses the same connection.
        objRundung = New clsRundung(MyConn)
    End Sub

End Class
