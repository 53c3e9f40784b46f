''' <summary>
''' Checks the shared helper functions: key-kind detection, check digits, rounding, number
''' extraction and string utilities. Each test calls the functions directly, with no database.
''' </summary>
Public Class ModulTests
    <Theory>
    <InlineData("0-306-40615-2", 1)>
    <InlineData("9783161484100", 4)>
    <InlineData("9771234567003", 12)>
    <InlineData("4006381333931", 2)>
    <InlineData("03178471", 11)>
    <InlineData("A0000012", 3)>
    <InlineData("L0000012", 14)>
    <InlineData("R12345678901", 7)>
    <InlineData("Goethe Faust", 8)>
    <InlineData("", 8)>
    Public Sub WhichKey_ErkenntJedeSchluesselart(ByVal Nr As String, ByVal Art As Integer)
        ' Each key shape maps to a fixed code. Free text and the empty string share code 8.
        Assert.Equal(Art, WhichKey(Nr))
    End Sub

    <Fact>
    Public Sub WhichKey_SeriennummerNurAufWunsch()
        ' The serial-number code appears only when the second argument is True; otherwise the same
        ' text falls back to code 8.
        Assert.Equal(10, WhichKey("S123456", True))
        Assert.Equal(8, WhichKey("S123456", False))
    End Sub

    <Fact>
    Public Sub Modulo_11_Algorithm_LiefertPruefziffer()
        Dim Pz As String = ""
        ' Pz receives the computed check character, and "X" stands for a remainder value of 10. A
        ' code with too few digits or a letter among the digits returns False.
        Assert.True(Modulo_11_Algorithm("0-306-40615-2", 10, 10, Pz))
        Assert.Equal("2", Pz)
        Assert.True(Modulo_11_Algorithm("080442957X", 10, 10, Pz))
        Assert.Equal("X", Pz)
        Assert.False(Modulo_11_Algorithm("03064061", 10, 10, Pz))
        Assert.False(Modulo_11_Algorithm("03A6406152", 10, 10, Pz))
    End Sub

    <Fact>
    Public Sub ArrayToCollection_BehaeltAlleWerte()
        Dim col As Collection = ArrayToCollection("a", "b")
        Assert.Equal(2, col.Count)
        ' A VB Collection is indexed from 1, so the first array value is at index 1.
        Assert.Equal("a", col(1))
        Assert.Equal("b", col(2))
    End Sub

    <Fact>
    Public Sub SetNachkomma_RundetKaufmaennisch()
        ' Halves round away from zero in both signs, so 3.45 gives 3.5. A negative digit count
        ' rounds to tens, so 1235 gives 1240.
        Assert.Equal(3.46, SetNachkomma(3.456, 2))
        Assert.Equal(-3.46, SetNachkomma(-3.456, 2))
        Assert.Equal(3.5, SetNachkomma(3.45, 1))
        Assert.Equal(1240.0, SetNachkomma(1235, -1))
        Assert.Equal(-3.0, SetNachkomma(-3.2, 0))
    End Sub

    <Fact>
    Public Sub Maximum_Minimum_BehaltenNachkommastellen()
        ' The results keep their fractional part instead of being cut to whole numbers.
        Assert.Equal(2.5, Maximum(2.5, 2.4))
        Assert.Equal(2.4, Minimum(2.5, 2.4))
    End Sub

    <Fact>
    Public Sub GetXth_Number_FindetDieXteZahl()
        ' A comma is read as the decimal separator. A number at the very end of the text is found,
        ' and text without any number gives 0.
        Assert.Equal(12.5, GetXth_Number("Preis 12,50 EUR", 1))
        Assert.Equal(7.0, GetXth_Number("3 mal 7 Tage", 2))
        Assert.Equal(0.0, GetXth_Number("kein Preis", 1))
        Assert.Equal(5.0, GetXth_Number("Preis 5", 1))
    End Sub

    <Fact>
    Public Sub VKFuerSQLString_SchreibtPunkt()
        ' The VK of 12.5 is written with a point and a leading space, as needed in SQL text.
        Assert.Equal(" 12.5", New clsPreisInfo(0, 0, 12.5, 1, "EUR").VKFürSQLString)
    End Sub

    <Fact>
    Public Sub UtilStrings_DateinameUndNaechstesWort()
        ' Each of ':', '*' and '?' becomes '_'. GetNextWord skips leading spaces and stops at the
        ' comma, and whitespace alone gives "".
        Assert.Equal("a_b_c_d", UtilStrings.MakeValidFileName("a:b*c?d"))
        Assert.Equal("hello", UtilStrings.GetNextWord(" hello, world"))
        Assert.Equal("", UtilStrings.GetNextWord("   "))
    End Sub
End Class
