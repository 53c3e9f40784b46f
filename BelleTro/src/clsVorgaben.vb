Imports System.Data.SqlClient

Public Class clsVorgaben
    Inherits clsBaseSQLAssembly

    Private objCmdLoad As SqlCommand ' Für Suche
    Private objCmdInsert As SqlCommand ' Für Insert
    Private objCmdDelete As SqlCommand
    Private objCmdUpdate As SqlCommand

    Public Function SetCustomProperty(ByVal strKey As String, ByVal Wert As String) As Integer
        ' Liefert Ergebnis mit 0 - fehlgeschlagen; 1 - inserted; 2 - unverändert; 3 - geändert
        Dim WertAlt As String

        WertAlt = GetCustomProperty(strKey)
        Dim dsVorgabe As New DataSet("Vorgaben")
        Dim dr As DataRow
        ' Because a missing key also reads as empty, setting an absent key to an empty value
        ' returns 2 without inserting.
        If WertAlt = Wert Then
            SetCustomProperty = 2 ' Unverändert
        Else
            Try
                ' The row is fetched again to tell an existing row, which gets an update,
                ' from a missing one, which gets an insert.
                ' Suchen, ob es das Feld bereits gibt
                ' und Update durchführen
                ' Parameter für den DataAdapter
                objSQL.SelectCommand.Parameters("@Feldname").Value = strKey
                ' Den DataAdapter mit dem Argument DataSet aufrufen
                objSQL.Fill(dsVorgabe)

                ' If a key occurs more than once, only the first row is used.
                If dsVorgabe.Tables(0).Rows.Count > 0 Then
                    ' Nur wenn es existiert, braucht man was zu Updaten
                    dr = dsVorgabe.Tables(0).Rows(0)
                    If dr("Wert").ToString = Wert Then
                        SetCustomProperty = 2
                        Exit Function
                    End If
                    ' Parameter für Update
                    objCmdUpdate.Parameters("@Feldname").Value = strKey
                    objCmdUpdate.Parameters("@Wert").Value = Wert
                    ' Zähler
                    objCmdUpdate.ExecuteNonQuery()
                    SetCustomProperty = 3
                Else
                    ' Einfügen
                    ' Parameter für insert
                    objCmdInsert.Parameters("@Feldname").Value = strKey
                    objCmdInsert.Parameters("@Wert").Value = Wert
                    objCmdInsert.ExecuteNonQuery()
                    SetCustomProperty = 1
                End If
            Catch
                ' Any database error gives 0 instead of an exception.
                SetCustomProperty = 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' A missing key, an empty value and a NULL value all give an empty string and cannot be told
    ''' apart.
    ''' </summary>
    Public Function GetCustomProperty(ByVal strKey As String) As String
        ' Liefert von strKey den Wert als String
        Dim dsVorgabe As New DataSet(GetTabellenName())
        ' Parameter für den DataAdapter
        objSQL.SelectCommand.Parameters("@Feldname").Value = strKey
        ' Den DataAdapter mit dem Argument DataSet aufrufen
        objSQL.Fill(dsVorgabe)
        ' Zugriff auf das DataSet
        If dsVorgabe.Tables(0).Rows.Count > 0 Then
            Dim dr As DataRow
            dr = dsVorgabe.Tables(0).Rows(0)
            GetCustomProperty = dr("Wert").ToString
        Else
            GetCustomProperty = ""
        End If

    End Function

    ''' <summary>
    ''' Den Wert von Key zurückgeben - wenn nicht vorhanden, Default-Wert einfügen und zurückgeben
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <param name="DefaultWert">Wird als String einsetzt</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCustomProperty(ByVal strKey As String,
                                       ByVal DefaultWert As String) As String
        ' Liefert von strKey den Wert als String
        Dim dsVorgabe As New DataSet(GetTabellenName())
        ' Parameter für den DataAdapter
        objSQL.SelectCommand.Parameters("@Feldname").Value = strKey
        ' Den DataAdapter mit dem Argument DataSet aufrufen
        objSQL.Fill(dsVorgabe)
        ' Zugriff auf das DataSet
        If dsVorgabe.Tables(0).Rows.Count > 0 Then
            Dim dr As DataRow
            dr = dsVorgabe.Tables(0).Rows(0)
            GetCustomProperty = dr("Wert").ToString
        Else
            ' Einfügen..
            objCmdInsert.Parameters("@Feldname").Value = strKey
            objCmdInsert.Parameters("@Wert").Value = DefaultWert
            objCmdInsert.ExecuteNonQuery()
            GetCustomProperty = DefaultWert
        End If
    End Function

    ''' <summary>
    ''' Called from the constructor, so an override of GetTabellenName runs before the derived class
    ''' has set its own fields and must not depend on them.
    ''' </summary>
    Public Overridable Sub Init()

        objSQL = New SqlDataAdapter

        ' Select-Command
        objCmdLoad = New SqlCommand
        objCmdLoad.Connection = objCon
        ' den Command-Text durch Anhängung holen, damit eine Namensänderung der Tabelle/View in einer abgeleiteten Klasse
        ' nicht scheitert
        objCmdLoad.CommandText = "SELECT Wert FROM " & GetTabellenName() & " WHERE Feldname=@Feldname"
        objCmdLoad.Parameters.Add("@Feldname", SqlDbType.NVarChar, 100)

        ' Parameter für den DataAdapter
        objSQL.SelectCommand = objCmdLoad

        objCmdInsert = New SqlCommand
        objCmdInsert.Connection = objCon
        objCmdInsert.CommandText = "INSERT INTO " & GetTabellenName() & "(Feldname,Wert) VALUES(@Feldname,@Wert)"
        objCmdInsert.Parameters.Add("@Feldname", SqlDbType.NVarChar, 100)
        ' Keys are limited to 100 Unicode characters, values to 200 non-Unicode characters.
        objCmdInsert.Parameters.Add("@Wert", SqlDbType.VarChar, 200)

        objSQL.InsertCommand = objCmdInsert

        objCmdDelete = New SqlCommand
        objCmdDelete.Connection = objCon
        objCmdDelete.CommandText = "DELETE FROM " & GetTabellenName() & " WHERE Feldname=@Feldname"
        objCmdDelete.Parameters.Add("@Feldname", SqlDbType.NVarChar, 100)

        objSQL.DeleteCommand = objCmdDelete

        objCmdUpdate = New SqlCommand
        objCmdUpdate.Connection = objCon
        objCmdUpdate.CommandText = "UPDATE " & GetTabellenName() & " SET Wert=@Wert WHERE Feldname=@Feldname"
        objCmdUpdate.Parameters.Add("@Feldname", SqlDbType.NVarChar, 100)
        objCmdUpdate.Parameters.Add("@Wert", SqlDbType.VarChar, 200)

        objSQL.UpdateCommand = objCmdUpdate

    End Sub

    Public Sub New(ByVal MyConn As SQLConnection)
        MyBase.New(MyConn)
        ' The commands exist before a derived constructor, such as that of
        ' System_GlobaleVariablen, starts reading settings.
        Init()
    End Sub

    ''' <summary>
    ''' Derived classes override this to point all four commands at another table or view.
    ''' </summary>
    Friend Overridable Function GetTabellenName() As String
        Return "Vorgaben"
    End Function

End Class
