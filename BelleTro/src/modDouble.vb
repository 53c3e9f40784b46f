''' <summary>
''' Provides numeric helpers: extracting the n-th number embedded in text, taking the larger or
''' smaller of two doubles, and rounding half away from zero to a given number of decimals. The N
''' &gt; 0 path of SetNachkomma rounds through formatted text, while N &lt;= 0 rounds arithmetically
''' to tens, hundreds and so on.
''' </summary>
Public Module modDouble
    ' Sucht xNumber. Zahl aus einem String und liefert die Zahl
    Public Function GetXth_Number(ByVal St As String, ByVal xNumber As Integer) As Double
        Dim i As Integer, p_Start As Integer, p_Ende As Integer
        GetXth_Number = 0
        p_Ende = 0
        ' Each pass starts after the previous number, skips characters sorting below "0" or above
        ' "9", then extends over digits, commas and dots. If there is no n-th number, p_Start
        ' passes p_Ende, and an xNumber of 0 or less skips the loop; in both cases the result
        ' stays 0.
        For i = 1 To xNumber
            p_Start = p_Ende + 1
            While p_Start <= Len(St)
                ' zahl suchen
                If Mid$(St, p_Start, 1) > "9" Then
                    p_Start = p_Start + 1
                Else
                    If Mid$(St, p_Start, 1) < "0" Then
                        p_Start = p_Start + 1
                    Else
                        Exit While
                    End If

                End If

            End While
            If p_Start <= Len(St) Then
                p_Ende = p_Start
                While p_Ende <= Len(St)
                    If InStr("1234567890,.", Mid$(St, p_Ende, 1)) > 0 Then
                        p_Ende = p_Ende + 1
                    Else
                        Exit While
                    End If
                End While
            End If
        Next
        If p_Start < p_Ende Then
            ' The slice includes the first character after the number, which Val ignores. Example:
            ' "Preis 12,50 EUR", xNumber 1 gives "12,50 ", which becomes "12.50 " and then 12.5.
            GetXth_Number = Val(Replace(Mid$(St, p_Start, p_Ende - p_Start + 1), ",", "."))
        End If
    End Function

    Public Function Maximum(ByVal W1 As Double, ByVal W2 As Double) As Double
        If (W1 >= W2) Then
            Maximum = W1
        Else
            Maximum = W2
        End If
    End Function

    Public Function Minimum(ByVal W1 As Double, ByVal W2 As Double) As Double
        If (W1 <= W2) Then
            Minimum = W1
        Else
            Minimum = W2
        End If
    End Function

    ''' <summary>
    ''' Setzen der gewünschten Nachkomma-Stellen und Aufrunden, wenn notwendig... 0.5 geht an die ns. andere stelle... (3.5 hier auf 1 Stelle wird zu 4..)
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="N"></param>
    ''' <returns></returns>
    Public Function SetNachkomma(ByVal d As Double, ByVal N As Integer) As Double
        ' setzt einen Double-Wert auf N Nachkommastellen
        Dim ds As String
        Dim a As Double
        Dim mn As Double
        Dim Value As Double
        Dim tmpStr As String

        ' immer +- 1 oder Null auf der nachkommastelle
        Value = d
        With Value
            If N > 0 Then
                ' korrektur
                If d < 0 Then
                    Value = Value - 5 * (10 ^ (0 - (N + 1)))
                Else
                    ' Adding half a unit at digit N+1, on the side of the sign, lets the cut below
                    ' round half away from zero: with N = 2, 3.456 becomes 3.461 and then 3.46.
                    Value = Value + 5 * (10 ^ (0 - (N + 1)))
                End If
                tmpStr = Format(Value, "0.0##############")

                ' d.h. 15 Stellen Genauigkeit
                ds = Left(tmpStr, InStr(tmpStr, ",") + N)
                Value = CDbl(ds)
                SetNachkomma = Value
            Else
                Value = d

                mn = 10 ^ N

                ' d.h. 10 Stellen Genauigkeit
                If (Value < 0) Then
                    a = 0.5
                    ' For N = 0, -2.5 becomes Fix(-3.0) = -3 and -2.4 becomes Fix(-2.9) = -2. For
                    ' N = -1, mn = 0.1, and 1234 rounds to 1230.
                    SetNachkomma = CInt(Fix((Value * mn) - a) / mn)
                Else
                    a = 0.5
                    ' CInt limits the result to the Integer range, so larger values raise an
                    ' overflow.
                    SetNachkomma = CInt(Int((Value * mn) + a) / mn)
                End If
            End If
        End With
    End Function

End Module
