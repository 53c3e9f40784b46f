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

    ''' <summary>
    ''' The sample CD of the vlbapi stand-in, found from the test's folder upwards.
    ''' </summary>
    Public Function CDPfad() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(strDir, "stubs"))
            strDir = IO.Path.GetDirectoryName(strDir.TrimEnd("/"c))
        Loop
        Return IO.Path.Combine(strDir, "stubs", "vlbapi", "cd")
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
