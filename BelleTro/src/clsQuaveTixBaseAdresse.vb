''' <summary>
''' Publisher address filled by an article import (clsVLBAPI.GetVerlagsdaten).
''' </summary>
Public Class clsQuaveTixBaseAdresse
    ''' <summary>
    ''' Each property starts as an empty string, not Nothing, so reading an address that no import
    ''' filled gives empty text and never a null reference.
    ''' </summary>
    Public Property Name1() As String = ""
    Public Property Name2() As String = ""
    Public Property Strasse() As String = ""
    Public Property PLZ() As String = ""
    Public Property Ort() As String = ""
    Public Property Land() As String = ""
    Public Property Telefon() As String = ""
    Public Property eMail() As String = ""
    Public Property Fax() As String = ""
    Public Property VerkehrsNr() As String = ""
    Public Property UmsatzSteuerID() As String = ""
End Class
