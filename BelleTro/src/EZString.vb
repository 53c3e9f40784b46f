''' <summary>
''' Base for string classes such as clsEAN: holds the text in Value and offers the checks the
''' derived classes share.
''' </summary>
Public Class EZString
    Private strValue As String = ""

    Public Property Value() As String
        Get
            Return strValue
        End Get
        Set(ByVal Value As String)
            strValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the places where Pattern occurs in Value, without overlaps: "3-522-1-2" holds "-"
    ''' three times.
    ''' </summary>
    Public Function AnzahlPatternFound(ByVal Pattern As String) As Integer
        Dim intPos As Integer
        Dim intAnzahl As Integer

        If Pattern = "" Then Return 0
        intPos = InStr(strValue, Pattern)
        Do While intPos > 0
            intAnzahl += 1
            intPos = InStr(intPos + Len(Pattern), strValue, Pattern)
        Loop
        Return intAnzahl
    End Function

    Public Function StringLeer() As Boolean
        Return UtilStrings.StringLeer(strValue)
    End Function

    ''' <summary>
    ''' Gives Default for a database NULL or Nothing, else the value itself.
    ''' </summary>
    Public Shared Function Nz(ByVal Wert As Object, ByVal [Default] As Object) As Object
        If Wert Is Nothing OrElse IsDBNull(Wert) Then
            Return [Default]
        End If
        Return Wert
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal S As String)
        MyBase.New()
        strValue = S
    End Sub
End Class
