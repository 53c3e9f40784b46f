''' <summary>
''' Holds one price of an article: net purchase price, discount, retail price, VAT rate and currency
''' code. The constructor sets all five together, and each can be changed afterwards. VKFürSQLString
''' returns the retail price as text for building SQL statements.
''' </summary>
Public Class clsPreisInfo
    Private dblEKNetto As Double
    Private dblVK As Double
    Private dblRabatt As Double
    Private bytMWST As Byte
    Private strWKZ As String

    Public Property WKZ() As String
        Get
            Return strWKZ
        End Get
        Set(ByVal Value As String)
            strWKZ = Value
        End Set
    End Property
    Public Property Rabatt() As Double
        Get
            Return dblRabatt
        End Get
        Set(ByVal Value As Double)
            dblRabatt = Value
        End Set
    End Property

    Public Property EKNetto() As Double
        Get
            Return dblEKNetto
        End Get
        Set(ByVal Value As Double)
            dblEKNetto = Value
        End Set
    End Property

    Public ReadOnly Property VKFürSQLString() As String
        Get
            ' Str puts a leading space before a non-negative number and uses a period as decimal
            ' separator, so VK 12.5 yields " 12.5".
            Return Replace(Str(VK), ",", ".")
        End Get
    End Property
    Public Property VK() As Double
        Get
            Return dblVK
        End Get
        Set(ByVal Value As Double)
            dblVK = Value
        End Set
    End Property

    Public Property MWST() As Byte
        Get
            Return bytMWST
        End Get
        Set(ByVal Value As Byte)
            bytMWST = Value
        End Set
    End Property

    Public Sub New(ByVal EKNetto As Double, ByVal Rabatt As Double, ByVal VK As Double, ByVal MWSTArt As Byte, ByVal WKZ As String)
        Me.EKNetto = EKNetto
        Me.Rabatt = Rabatt
        Me.VK = VK
        MWST = MWSTArt
        Me.WKZ = WKZ
    End Sub
End Class
