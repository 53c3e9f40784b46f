Imports System.Data.SqlClient

''' <summary>
''' Each call opens a connection to a new, empty database of the SQL Server stand-in that the
''' README test command starts.
''' </summary>
Public Module TestDatenbank
    Public Function NeueDatenbank() As SqlConnection
        Dim con As New SqlConnection("Data Source=127.0.0.1;Initial Catalog=vb" & Guid.NewGuid().ToString("N") & ";User ID=sa;Password=test")
        con.Open()
        Return con
    End Function

    Public Sub Ausfuehren(ByVal con As SqlConnection, ByVal Sql As String)
        Dim cmd As New SqlCommand(Sql, con)
        cmd.ExecuteNonQuery()
    End Sub

    Public Function Wert(ByVal con As SqlConnection, ByVal Sql As String) As Object
        Dim cmd As New SqlCommand(Sql, con)
        Return cmd.ExecuteScalar()
    End Function
End Module
