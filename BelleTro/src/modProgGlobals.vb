' Holds the shared connection and the settings object used across the program. InitProgram must
' run before GlobalVar is read, and ReleaseGlobals clears both.
Imports System.Data.SqlClient

Public Module modProgGlobals

    Public Const InitDatum As String = "01.01.1900" ' Initialisierungswert für ABfrage auf Initialisierung bei Datums
    Public Const MarkerFilialbestellung As String = "$Filialbestellung$"
    Public GlobalVar As System_GlobaleVariablen
    Public objActiveConnection As SqlConnection

    Public Sub InitProgram(ByVal MyConn As SQLConnection)
        objActiveConnection = MyConn
        ' Creating the object reads all settings at once.
        GlobalVar = New System_GlobaleVariablen(MyConn)
    End Sub

    Public Sub ReleaseGlobals()
        GlobalVar = Nothing
        objActiveConnection = Nothing
    End Sub

End Module
