Imports System.Data.SqlClient
Public Class clsEAN
    Inherits EZString

    ''' <summary>
    ''' Hyphens are ignored. When the check fails, SollCheck receives the expected digit as a
    ''' character.
    ''' </summary>
    Public Overloads Function EAN_Ok(ByVal NR As String, ByRef SollCheck As String) As Boolean
        Dim gerade As Integer
        Dim ungerade As Integer
        Dim Ziffer As String
        Dim Prüfziffer As Integer
        Dim EANokResult As Boolean
        EANokResult = False
        NR = Replace(NR, "-", "")
        If Not Trim(NR) = "" Then
            Dim c As Byte
            If Len(NR) = 8 Then
                For c = 1 To 7
                    Ziffer = Mid(NR, c, 1)
                    ' A non-digit returns False at once and leaves SollCheck untouched.
                    If Ziffer >= "0" And Ziffer <= "9" Then
                        ' For eight digits the weights are swapped: odd positions count three
                        ' times, even positions once.
                        If c Mod 2 = 0 Then
                            gerade += Val(Ziffer)
                        Else
                            ungerade += Val(Ziffer)
                        End If
                    Else
                        GoTo exitEAN_Ok
                    End If
                Next
                Prüfziffer = 10 - ((ungerade * 3 + gerade) Mod 10)
            ElseIf Len(NR) = 13 Then
                For c = 1 To 12
                    Ziffer = Mid(NR, c, 1)
                    If Ziffer >= "0" And Ziffer <= "9" Then
                        If c Mod 2 = 1 Then
                            gerade += Val(Mid(NR, c, 1))
                        Else
                            ungerade += Val(Mid(NR, c, 1))
                        End If
                    Else
                        GoTo exitEAN_Ok
                    End If
                Next
            End If
            ' For 13 digits, odd positions count once and even positions three times. Example:
            ' 978030640615 gives 27 + 3*22 = 93, and 10 - 3 = 7.
            Prüfziffer = 10 - ((ungerade * 3 + gerade) Mod 10)
            ' A weighted sum already ending in 0 yields 10, which maps to check digit 0.
            If Prüfziffer = 10 Then Prüfziffer = 0
            ' Only an 8- or 13-character number can pass. Otherwise the expected digit goes to
            ' SollCheck; lengths other than 8 or 13 leave both sums at zero, giving "0".
            If (Len(NR) = 8 Or Len(NR) = 13) And Prüfziffer = Val(Mid(NR, Len(NR), 1)) Then
                EANokResult = True
            Else
                EANokResult = False
                SollCheck = Chr(48 + Prüfziffer)
            End If
        End If
exitEAN_Ok:
        Return EANokResult
    End Function

    Public Overloads Function EAN_Ok(ByRef SollPrüfziffer As String) As Boolean
        Return EAN_Ok(Me.Value, SollPrüfziffer)
    End Function


#Region "IsbnNrFunc"
    ' Die ISBN-Prüfziffer ist die letzte Stelle im ISBN. 
    ' Sie wird mit Hilfe des sogenannten modulo 11-Algorithmus errechnet 
    ' und enspricht ein Zeichen zwischen 0 und 9, oder ein "X".
    ' Zur Berechneung muss man zunächst alle Stellen von der
    ' ersten ab durchnummerieren und dann
    ' die Produkte der Stelle mit ihrer Nummer bilden. Anschließend
    ' addiert man die erhaltenen Zahlen. Die Summe wird durch elf
    ' geteilt, der Rest der Division ist die Prüfziffer. Der Rest kann 
    ' werden, bei
    ' 0:	Prüfziffer "0"
    ' 1-9:	Prüfziffer 1-9
    ' 10:	Prüfziffer "X" (römisch 10)
    '*************************************************************************************
    '  18.8.1999 erstellt
    Public Overloads Function ISBN_Ok(ByVal NR As String, ByRef sollPrüfziffer As String) As Boolean
        Dim ISBNokResult As Boolean
        Dim isbn As String
        ISBNokResult = False
        ' Blank input counts as a valid ISBN.
        If Trim(NR) = "" Then
            ISBNokResult = True
        Else
            isbn = NR
            isbn = Replace(isbn, "-", "")
            If Len(isbn) = 10 Then
                If IsNumeric(Mid(isbn, 1, 9)) Then
                    Dim i As Integer, pz As Integer
                    Dim sum As Long
                    sum = 0
                    For i = 1 To 9
                        ' Example: 030640615 gives a weighted sum of 145, and 145 Mod 11 = 2, so
                        ' the check digit is 2.
                        sum = sum + i * Val(Mid(isbn, i, 1))
                    Next i
                    ' Only an upper-case "X" stands for 10; any other character is read through
                    ' Val.
                    If Mid(isbn, 10, 1) = "X" Then
                        pz = 10
                    Else
                        pz = Val(Mid(isbn, 10, 1))
                    End If
                    If sum Mod 11 <> pz Then
                        If sum Mod 11 = 10 Then
                            sollPrüfziffer = "X"
                        Else
                            sollPrüfziffer = Chr(48 + sum Mod 11)
                        End If
                    Else
                        ISBNokResult = True
                    End If
                Else
                    ISBNokResult = False
                End If
            ElseIf Len(isbn) = 13 Then
                ' Thirteen digits are checked as an EAN. Any other length returns False and leaves
                ' sollPrüfziffer unchanged.
                ISBNokResult = EAN_Ok(isbn, sollPrüfziffer)
            End If
        End If
        Return ISBNokResult
    End Function
    Public Overloads Function ISBN_Ok(Optional ByRef SollPrüfziffer As String = "") As Boolean
        Return ISBN_Ok(Me.Value, SollPrüfziffer)
    End Function

    Public Overloads Function ISSN_Ok(ByVal NR As String, ByRef sollPrüfziffer As String) As Boolean
        Dim vPrüfzeichen As String
        vPrüfzeichen = ""
        If Not NR = "" Then
            ' The last character is compared only when Modulo_11_Algorithm succeeds; otherwise the
            ' result stays False.
            If Modulo_11_Algorithm(NR, 8, 8, vPrüfzeichen) = True Then
                Dim issn As String
                issn = NR
                issn = Replace(issn, "-", "")
                If (Right(issn, 1)) = vPrüfzeichen Then
                    ISSN_Ok = True
                Else
                    ISSN_Ok = False
                    sollPrüfziffer = vPrüfzeichen
                End If
            End If
        End If
    End Function
    Public Overloads Function ISSN_Ok(ByRef SollPrüfziffer As String) As Boolean
        Return ISSN_Ok(Me.Value, SollPrüfziffer)
    End Function


#End Region


    Overloads Function Make_ISSN_Format() As String
        Return Make_ISSN_Format(Me.Value)
    End Function
    Overloads Function Make_ISSN_Format(ByVal NR As String, Optional ByVal result As String = "") As String
        'überprüft eine Barcode Nummer und stellt falls eine ISBN oder ISBNP112 vorliegt 
        'die Barcode Nummer so zusammen, das sie nach der Konvention des Börsenvereins und
        'des Bertelsmann Barcode Liefer Service zusammengestellt ist
        'Eingabe: NR   die Barcode Nummer
        '.       result    kann weitere Informationen unter Umstanden enthalten
        'Rückgabe:Die Barcode Nummer als String   

        Dim ZusammengestellterCode, StringAusgabe As String
        Dim sollPrüfziffer As String
        sollPrüfziffer = ""
        StringAusgabe = ""

        ZusammengestellterCode = NR
        ZusammengestellterCode = Replace(ZusammengestellterCode, "-", "")

        If Len(ZusammengestellterCode) = 8 Then
            ' Eight characters become "NNNN-NNNN", and upper-casing turns a trailing "x" into "X".
            result = StrConv(Left(ZusammengestellterCode, 4) & "-" & Right(ZusammengestellterCode, 4), vbUpperCase)
            StringAusgabe = result
        ElseIf Len(ZusammengestellterCode) = 13 Then
            ' The first three digits are dropped and the remaining ten are treated as an ISBN. Its
            ' check digit is recomputed because the EAN check digit is not the modulo-11 one.
            ZusammengestellterCode = Mid(ZusammengestellterCode, 4, 10)
            If Not ISBN_Ok(ZusammengestellterCode, sollPrüfziffer) = True Then
                ZusammengestellterCode = Left(ZusammengestellterCode, 9) & sollPrüfziffer
            End If
            Make_ISBN_Format(ZusammengestellterCode)
            StringAusgabe = Replace(ZusammengestellterCode, "-", "")
        Else
            StringAusgabe = NR
        End If

        Return StringAusgabe
    End Function
    '*********************************************************************************************************
    Function Make_ISBN_Format(ByVal NR As String) As String
        'überprüft eine Barcode Nummer und stellt falls eine ISBN oder ISBNP112 vorliegt 
        'die Barcode Nummer so zusammen, das sie nach der Konvention des Börsenvereins und
        'des Bertelsmann Barcode Liefer Service zusammengestellt ist
        'Eingabe: NR   die Barcode Nummer
        'Rückgabe:Die Barcode Nummer als String   

        ' The longest publisher prefix that VerlagsNummerEintragen stores has 8 digits.
        Dim VerlagsNummerLänge As Integer = 8
        Dim certain0, Fertig As Boolean
        Dim cmd As New SqlCommand
        Dim strCmdText As String


        Dim eanz As New EZString
        Dim dsVerlagsNummer As DataSet
        Dim dtrVerlagsNummer As DataRow
        Dim dta As SqlDataAdapter


        dsVerlagsNummer = New DataSet
        dta = New SqlDataAdapter

        If WhichKey(NR, False) = EAN_Nummer Then ' Excel Format
            NR = Replace(NR, "-", "")
            Make_ISBN_Format = NR
            Exit Function
        End If

        eanz.Value = NR


        If eanz.AnzahlPatternFound("-") = 3 And Mid(eanz.Value, 12, 1) = "-" Then
            '978-3-522
            Dim StringPosition As Integer
            StringPosition = InStr(eanz.Value, "-")
            ' An ISBN already hyphenated up to the check digit hands on its publisher prefix and
            ' country group length, then is returned unchanged. For example, "3-522-12345-6" hands
            ' on "3522" and 1.
            VerlagsNummerEintragen(Replace(Mid(eanz.Value, 1, InStr(StringPosition + 1, eanz.Value, "-")), "-", ""), StringPosition - 1)
            Make_ISBN_Format = NR
            Exit Function
        ElseIf eanz.AnzahlPatternFound("-") = 4 And Mid(NR, 16, 1) = "-" Then
            'EAN-Code

            eanz.Value = Mid(eanz.Value, 5, 20)
            ' A hyphenated 13-digit form is formatted without its first four characters, and those
            ' four are put back in front.
            eanz.Value = Make_ISBN_Format(eanz.Value)
            Return Left(NR, 4) & eanz.Value
        End If
        eanz.Value = Replace(eanz.Value, "-", "")
        If Len(eanz.Value) > 10 Then eanz.Value = Mid(eanz.Value, Len(eanz.Value) - 9, 10)

        ' Input shorter than ten characters is returned unchanged.
        If Len(NR) >= 10 Then

            eanz.Value = NR

            Fertig = False

            cmd.Connection = objActiveConnection
            cmd.CommandType = CommandType.Text

            If Len(NR) = 10 Then        'Beginnende 0 bei 10-stelliger ISBN vermeiden

                certain0 = False

            Else

                certain0 = True

            End If

            ' The loop ends only through a Return. Each pass looks up the prefix at the current
            ' length and shortens it by one when nothing matches.
            Do While Fertig = False

                strCmdText = "SELECT * FROM VerlagsNummern WHERE VerlagsNr = @VerlagsNr"
                cmd.Parameters.Clear()
                ' For input other than ten characters, the three-digit EAN prefix is skipped and
                ' the lookup reads from the fourth character.
                If certain0 = True Then 'Beginnende 0 bei 10-stelliger ISBN?

                    cmd.Parameters.AddWithValue("@VerlagsNr", Mid(eanz.Value, 4, VerlagsNummerLänge))
                Else
                    cmd.Parameters.AddWithValue("@VerlagsNr", Mid(eanz.Value, 1, VerlagsNummerLänge))

                End If


                cmd.CommandText = strCmdText

                dta.SelectCommand = cmd
                ' Fill adds to the same DataSet on each pass; this holds because the loop repeats
                ' only while Tables(0) is still empty.
                dta.Fill(dsVerlagsNummer)

                If dsVerlagsNummer.Tables(0).Rows.Count = 0 Then
                    VerlagsNummerLänge = VerlagsNummerLänge - 1
                    If VerlagsNummerLänge < 3 Then
                        ' Below three prefix digits, a fixed 3-1-3-5-1 grouping is used, so
                        ' "9783522123456" becomes "978-3-522-12345-6".
                        Return (Mid(eanz.Value, 1, 3) & "-" & Mid(eanz.Value, 4, 1) & "-" & _
                            Mid(eanz.Value, 5, 3) & "-" & Mid(eanz.Value, 8, 5) & "-" & Mid(eanz.Value, 13, 1))
                    End If

                Else
                    dtrVerlagsNummer = dsVerlagsNummer.Tables(0).Rows.Item(0)
                    ' When a prefix matches, VerlagsNr holds country group plus publisher, and
                    ' LandKZLänge gives the country group length. The title group fills the rest
                    ' of the nine digits. Example: VerlagsNr "3522" with LandKZLänge 1 on
                    ' "9783522123456" gives "978-3-522-12345-6".
                    Return Left(eanz.Value, 3) & "-" & Mid(eanz.Value, 4, _
                                dtrVerlagsNummer("LandKZLänge")) & _
                                "-" & Mid(eanz.Value, dtrVerlagsNummer("LandKZLänge") + 4, _
                                Len(dtrVerlagsNummer("VerlagsNr")) - dtrVerlagsNummer("LandKZLänge")) & _
                                "-" & Mid(eanz.Value, Len(dtrVerlagsNummer("VerlagsNr")) + 4, 9 - _
                                Len(dtrVerlagsNummer("VerlagsNr"))) & "-" & _
                                Mid(eanz.Value, Len(eanz.Value), 1)

                End If

            Loop

            dsVerlagsNummer = Nothing
            dta = Nothing
        End If

        Return NR
    End Function
    Function IsISBN() As Boolean

        IsISBN = Me.ISBN_Ok(Me.Value, "")

    End Function

    Function IsEAN() As Boolean

        IsEAN = Me.EAN_Ok(Me.Value, "")
    End Function
    Function IsEANmitISBN() As Boolean
        ' For 13 digits ISBN_Ok delegates to EAN_Ok, so this is True only for a valid 13-digit
        ' EAN.
        Return Me.IsEAN And Me.IsISBN
    End Function
    Function GetEAN() As String
        Dim sollPrüfziffer As String
        sollPrüfziffer = ""

        If Me.EAN_Ok(Me.Value, "") = True Then
            GetEAN = Me.Value

        Else
            Dim sEAN As String
            ' The value is taken as a ten-digit ISBN without hyphens, and its check digit is
            ' replaced by the EAN one. For example, "0-306-40615-2" becomes "9780306406157".
            sEAN = "978" & Replace(Me.Value, "-", "")
            If Not Me.EAN_Ok(sEAN, sollPrüfziffer) Then
                sEAN = Left(sEAN, 12) & sollPrüfziffer
            End If
            GetEAN = sEAN

        End If
    End Function

    Function GetISBN() As String
        Dim sollPrüfziffer As String
        sollPrüfziffer = ""

        If Me.IsEANmitISBN() Then
            Dim sISBN As String
            ' The EAN check digit is replaced by the modulo-11 one, so "9780306406157" becomes
            ' "0306406152".
            sISBN = Mid(Replace(Me.Value, "-", ""), 4, 10)
            If Me.ISBN_Ok(sISBN, sollPrüfziffer) Then
                GetISBN = sISBN
            Else
                GetISBN = Left(sISBN, 9) & sollPrüfziffer ' Überprüfung nur ob 13-stelliger EAN
            End If
        ElseIf Me.ISBN_Ok(Me.Value, "") = True Then
            GetISBN = Me.Value

        Else
            GetISBN = ""
        End If

    End Function


    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal S As String)
        MyBase.New(S)
    End Sub
End Class
