Imports System.Data.SQLClient

''' <summary>
''' Basisklasse für Db-Klassen mit Connection und 
''' </summary>
Public Class clsBaseSQLAssembly
    Friend objCon As SQLConnection
    Friend objSQL As SqlDataAdapter ' Allgemeine Adapter für Selects und Update, für Insert und Update individuelle Adapter

    Public Sub New(ByVal MyConn As SQLConnection)
        ' The connection is shared with the caller; nothing here opens or closes it.
        objCon = MyConn
    End Sub

End Class
