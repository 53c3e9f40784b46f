' Rounds amounts according to a table of ranges (V from, B to) with a digit position A, loaded
' from the Rundung table for one order number. DatenLaden fills a 1-based Collection sorted by V;
' SetAuftragRundung reloads it for another order over the same connection. Runde searches that
' collection from the highest V down and rounds with SetNachkomma from modDouble.
Imports System.Data.SQLClient

' Liefert den gerundeten Wert zurück, der sich anhand der Rundungstabelle ergibt
Public Class clsRundung
    Private objColRundung As Collection
    Private objCon As SQLConnection

    Public Sub SetAuftragRundung(ByVal AuftragNr As String)
        DatenLaden(objCon, AuftragNr)
    End Sub

    Public Function Runde(ByVal Wert As Double) As Double
        ' bewege den Wert auf die Dezimalstelle
        Dim i As Int16
        ' Tabelle Rundung
        ' muss von oben nach unten sortiert sein
        ' dann reingehen...
        i = objColRundung.Count
        Do While i > 0
            ' The first row checked is the one with the largest V, so with overlapping ranges the
            ' range starting highest wins.
            If (Wert >= objColRundung(i).item("V")) And (Wert <= objColRundung(i).item("B")) Then
                Exit Do
            End If
            i = i - 1
            ' A value outside every range is returned unrounded.
            If i = 0 Then
                ' out of range guess nothing to do
                Runde = Wert
                Exit Function
            End If
        Loop
        If (i > 0) Then
            ' A digit of 3 gives i = 2: 1234.567 / 100 = 12.34567, rounded to 12.35, times 100
            ' gives 1235.
            i = objColRundung(i).item("A") - 1
            Runde = SetNachkomma(Wert / (10 ^ i), 2) * (10 ^ i)
        Else
            ' Only an empty table reaches this branch, and then the value is rounded to two
            ' decimals.
            Runde = SetNachkomma(Wert, 2)
        End If
    End Function

    Public Sub New(ByVal myConnSt As SQLClient.SQLConnectionStringBuilder)
        Me.New(myConnSt.ConnectionString)
    End Sub

    Public Sub New()
        ' "context connection=true" is the in-process connection available to code running inside
        ' SQL Server.
        Me.New("context connection=true")
    End Sub

    Public Sub New(ByVal MyConn As SQLConnection)
        MyBase.New()
        DatenLaden(MyConn, "")
    End Sub

    Private Sub New(ByVal myConnSt As String)
        MyBase.New()
        Dim MyC As New SQLConnection
        MyC.ConnectionString = myConnSt
        DatenLaden(MyC, "")
    End Sub

    Private Sub DatenLaden(ByVal MyConn As SQLConnection, ByVal AuftragNr As String)
        Dim objSQL As New SqlDataAdapter
        Dim objCmd As New SqlCommand
        Dim dsWährung As New DataSet

        objCon = MyConn
        objColRundung = New Collection
        ' Sorting by V ascending puts the highest range at the end of the collection, where Runde
        ' starts.
        objCmd.CommandText = "SELECT V, B, A FROM Rundung WHERE AuftragNr=@AuftragNr ORDER BY V"
        objCmd.Parameters.AddWithValue("@AuftragNr", AuftragNr)
        objCmd.Connection = objCon
        objSQL.SelectCommand = objCmd
        objSQL.Fill(dsWährung)
        Dim currentRow As DataRow
        For Each currentRow In dsWährung.Tables(0).Rows
            objColRundung.Add(currentRow)
        Next
    End Sub

End Class
