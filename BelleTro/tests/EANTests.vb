''' <summary>
''' Checks the check digits that clsEAN computes for EAN, ISBN and ISSN codes, and its conversions
''' between formats. For example, the ISBN-10 0-306-40615-2 gives weighted sum
''' 0·10+3·9+0·8+6·7+4·6+0·5+6·4+1·3+5·2 = 130, so 11 − (130 mod 11) = 2. For the EAN 978030640615,
''' alternating weights 1 and 3 give 93, so the check digit is 10 − 3 = 7. A wrong code returns
''' False and puts the correct digit into the ByRef Soll. An eight-digit EAN is accepted, since
''' 9·3+6+3·3+8+5·3+0+7·3 = 86 gives check digit 4.
''' </summary>
Public Class EANTests
    <Fact>
    Public Sub EAN_Ok_PrueftDreizehnStellenUndNenntSollPruefziffer()
        Dim objEAN As New clsEAN
        Dim Soll As String = ""
        Assert.True(objEAN.EAN_Ok("978-0-306-40615-7", Soll))
        Assert.False(objEAN.EAN_Ok("9780306406150", Soll))
        Assert.Equal("7", Soll)
        Assert.False(objEAN.EAN_Ok("97803064061A7", ""))
        Assert.True(objEAN.EAN_Ok("96385074", Soll))
    End Sub

    <Fact>
    Public Sub ISBN_Ok_PrueftZehnUndDreizehnStellen()
        Dim objEAN As New clsEAN
        Dim Soll As String = ""
        Assert.True(objEAN.ISBN_Ok("0-306-40615-2", Soll))
        Assert.True(objEAN.ISBN_Ok("080442957X", Soll))
        Assert.False(objEAN.ISBN_Ok("0306406153", Soll))
        Assert.Equal("2", Soll)
        Assert.True(objEAN.ISBN_Ok("9780306406157", Soll))
        Assert.False(objEAN.ISBN_Ok("03064061", Soll))
    End Sub

    <Fact>
    Public Sub ISSN_Ok_BerechnetPruefzeichenNachModulo11()
        Dim objEAN As New clsEAN
        Dim Soll As String = ""
        Assert.True(objEAN.ISSN_Ok("0317-8471", Soll))
        Assert.True(objEAN.ISSN_Ok("2434-561X", Soll))
        Assert.False(objEAN.ISSN_Ok("0317-8472", Soll))
        Assert.Equal("1", Soll)
    End Sub

    <Fact>
    Public Sub GetEAN_Und_GetISBN_WandelnHinUndZurueck()
        Assert.Equal("9780306406157", New clsEAN("0306406152").GetEAN())
        Assert.Equal("9780306406157", New clsEAN("0-306-40615-2").GetEAN())
        Assert.Equal("9780306406157", New clsEAN("9780306406157").GetEAN())
        Assert.Equal("0306406152", New clsEAN("9780306406157").GetISBN())
        Assert.Equal("0306406152", New clsEAN("0306406152").GetISBN())
        Assert.Equal("", New clsEAN("12345").GetISBN())
        Assert.True(New clsEAN("9780306406157").IsEANmitISBN())
    End Sub

    <Fact>
    Public Sub Make_ISSN_Format_AchtStellenMitBindestrich()
        Assert.Equal("0317-847X", New clsEAN("0317847x").Make_ISSN_Format())
        Assert.Equal("123", New clsEAN().Make_ISSN_Format("123"))
    End Sub
End Class
