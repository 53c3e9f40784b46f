' Two SQL Server CLR procedures look up ISBNs through clsVLBAPI and then link the results to
' existing articles. Each opens the in-process context connection and reads the Artikel_VLB_Biblio
' settings rows for the ProgID in SortID order. For each settings row, the same clsVLBAPI instance
' is reconfigured, opened, searched and closed, so the sources are queried one after another.
' Results are keyed by ProgID in TMP_Artikel_SucheErgebnis, and a final UPDATE fills Artikelident
' where EAN equals Artikel.ISBN.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server

Public Class ArtikelProcedures
    ''' <summary>
    ''' Searches every ISBN in Artikel_ISBNStapel against each configured source. Unlike
    ''' SEARCH_ISBN_DIRECT_VLB, it does not delete earlier results for the ProgID first.
    ''' </summary>
    <SqlProcedure()> _
    Public Shared Sub SEARCH_ISBN_STAPEL_DIRECT_VLB(ByVal ProgID As String)
        Dim oConnection As New SqlClient.SqlConnection()
        Dim oCmd As New SqlCommand()
        oConnection.ConnectionString = "context connection=true"
        oConnection.Open()
        ' Assigned before OpenRecordset and clsVLBAPI run, so the shared globals refer to this
        ' procedure's connection.
        objActiveConnection = oConnection
        GlobalVar = New System_GlobaleVariablen(oConnection)
        ' @ProgID is bound once and reused by the closing UPDATE. A Nothing ProgID is sent as an
        ' empty string.
        oCmd.Parameters.AddWithValue("@ProgID", If(ProgID, ""))
        Try

            Dim Einstellungen As DataSet
            ' The ProgID is placed in the text with its single quotes doubled, so O'Hara becomes
            ' O''Hara. With no matching rows the loop is skipped and only the UPDATE runs.
            Einstellungen = OpenRecordset("SELECT * FROM Artikel_VLB_Biblio WHERE ProgID='" & Replace(ProgID, "'", "''") & "' ORDER BY SortID", oConnection)
            Dim EinstellungDR As DataRow

            Dim VLB As New clsVLBAPI
            VLB.ProgID = ProgID
            Dim I As Integer

            For I = 0 To Einstellungen.Tables(0).Rows.Count - 1
                EinstellungDR = Einstellungen.Tables(0).Rows(I)
                With EinstellungDR
                    ' CInt throws on a null or non-numeric LieferantNr, which ends the whole
                    ' search through the Catch.
                    VLB.LieferantNr = CInt(EinstellungDR("LieferantNr"))
                    VLB.CDDB = EinstellungDR("CDDB").ToString()
                    VLB.CDLogin = EinstellungDR("login").ToString()
                    VLB.CDPwd = EinstellungDR("Pwd").ToString()
                    VLB.CDPfad = EinstellungDR("PfadZuCD").ToString()
                End With
                VLB.OpenDatabase()

                Dim Rst As DataSet
                ' The stack table is read again for every settings row and is not filtered by
                ' ProgID, so each source is searched for every stacked ISBN.
                Rst = OpenRecordset("SELECT * FROM Artikel_ISBNStapel", oConnection)
                Dim DR As DataRow
                For Each DR In Rst.Tables(0).Rows
                    VLB.SearchISBN(DR("ISBN").ToString())
                Next

                VLB.CloseDatabase()
            Next
        Catch objException As Exception
            ' A failed search reaches the caller as an error, and nothing is linked.
            oConnection.Close()
            Throw
        End Try

        ' This runs once the search loop has finished. Only rows for this ProgID still at
        ' Artikelident 0 are linked, by matching EAN to Artikel.ISBN.
        oCmd.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID=@ProgID"
        oCmd.Connection = oConnection
        oCmd.ExecuteNonQuery()
        oConnection.Close()
    End Sub
    ''' <summary>
    ''' Searches one ISBN against each configured source, first clearing this ProgID's earlier
    ''' results so the table holds only this search.
    ''' </summary>
    <SqlProcedure()> _
    Public Shared Sub SEARCH_ISBN_DIRECT_VLB(ByVal ProgID As String, ByVal ISBN As String)
        Dim oConnection As New SqlClient.SqlConnection()
        Dim oCmd As New SqlCommand()
        oConnection.ConnectionString = "context connection=true"
        oConnection.Open()
        objActiveConnection = oConnection
        GlobalVar = New System_GlobaleVariablen(oConnection)
        oCmd.Parameters.AddWithValue("@ProgID", If(ProgID, ""))
        Try
            ' Because this runs inside the Try, a failed delete also closes the connection and
            ' rethrows.
            oCmd.CommandText = "DELETE FROM TMP_Artikel_SucheErgebnis WHERE TMP_Artikel_SucheErgebnis.ProgID=@ProgID"
            oCmd.CommandType = CommandType.Text
            oCmd.Connection = oConnection
            oCmd.ExecuteNonQuery()


            Dim Einstellungen As DataSet
            Einstellungen = OpenRecordset("SELECT * FROM Artikel_VLB_Biblio WHERE ProgID='" & Replace(ProgID, "'", "''") & "' ORDER BY SortID", oConnection)
            Dim EinstellungDR As DataRow

            Dim VLB As New clsVLBAPI
            VLB.ProgID = ProgID
            Dim I As Integer
            For I = 0 To Einstellungen.Tables(0).Rows.Count - 1
                EinstellungDR = Einstellungen.Tables(0).Rows(I)
                With EinstellungDR
                    VLB.LieferantNr = CInt(EinstellungDR("LieferantNr"))
                    VLB.CDDB = EinstellungDR("CDDB").ToString()
                    VLB.CDLogin = EinstellungDR("login").ToString()
                    VLB.CDPwd = EinstellungDR("Pwd").ToString()
                    VLB.CDPfad = EinstellungDR("PfadZuCD").ToString()
                End With
                VLB.OpenDatabase()
                VLB.SearchISBN(ISBN)
                VLB.CloseDatabase()
            Next
        Catch objException As Exception
            oConnection.Close()
            Throw
        End Try

        ' Only rows still at Artikelident 0 are matched, so results already linked keep their
        ' article.
        oCmd.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID=@ProgID"
        oCmd.Connection = oConnection
        oCmd.ExecuteNonQuery()
        oConnection.Close()
    End Sub

    ''' <summary>
    ''' Certificate callback that accepts a server certificate only when validation reported no
    ''' policy errors, such as a name mismatch or an untrusted chain.
    ''' </summary>
    Private Shared Function ValidateCertificate(ByVal sender As Object, _
                                                ByVal certificate As Security.Cryptography.X509Certificates.X509Certificate, _
                                                ByVal chain As Security.Cryptography.X509Certificates.X509Chain, _
                                                ByVal sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None

    End Function
End Class
