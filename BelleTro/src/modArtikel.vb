' Classifies an entered number by its form, finds the matching article in the database, and
' imports supplier title data into Artikel and [Artikel Einkauf]. WhichKey picks the key kind, and
' ArtikelSucheSQL uses it to choose a search field and to run up to three queries through
' OpenRecordset, returning True with an ident when it settles on one article. ArtikelEintragen
' finds or creates the article and writes one UPDATE built from the imported fields. It then logs
' the article with AddToLetztImportierte and links each supplier number through
' LieferantEintragen. All database work uses the shared objActiveConnection, and InitListSuchApis
' must run before RegisterSuchApi.
Option Strict Off
Option Explicit On 
''' <summary>
''' Article lookup by the kind of number entered, and import of title data into Artikel and [Artikel
''' Einkauf]. Values are put into the SQL text with single quotes doubled; the imported texts that
''' ArtikelEintragen cuts to their column widths go in as parameters.
''' </summary>
Module modArtikel
	
	''' <summary>
	''' Key kinds returned by WhichKey and accepted as AKeyArt.
	''' </summary>
	Public Const Unbekannt As Integer = 0
	Public Const ISBN_Nummer As Integer = 1
	Public Const EAN_Nummer As Integer = 2
	Public Const Artikel_Nummer As Integer = 3
	Public Const EAN_mit_ISBN_Nummer As Integer = 4
	Public Const Bestell_Nummer As Integer = 5
	Public Const Titel_Nummer As Integer = 6
	Public Const Reservierung_Nummer As Integer = 7
	Public Const Matchcode_Suche As Integer = 8
	Public Const Eigene_Artikel_Nummer As Integer = 9
	Public Const Serien_Nummer As Integer = 10
	Public Const ISSN_Nummer As Integer = 11
	Public Const EAN_mit_ISSN_Nummer As Integer = 12
    Public Const Warengruppe As Integer = 13
    Public Const LagerReservierung_Nummer As Integer = 14
	
	''' <summary>
	''' First letters that WhichKey tests for: A and L on 8-character keys, R on 12-character keys
	''' and S on 7- or 8-character keys.
	''' </summary>
	Public Const ArtikelNrSuffix As String = "A"
	Public Const ReservierungSuffix As String = "R"
	Public Const SerienNrSuffix As String = "S"
	Public Const SofortAnfrageSuffix As String = "X"
    Public Const LagerReservierungSuffix As String = "L"

    ''' <summary>
    ''' Filled by RegisterSuchApi. It stays Nothing until InitListSuchApis runs, so registering
    ''' before that call fails on a null collection.
    ''' </summary>
    Private objColRegisteredSuchApi As Collection
	
	''' <summary>
	''' Column widths. Imported texts are cut to them with Left before writing. ArtikelEintragen
	''' cuts with Mid to the same widths when it compares an import with a matchcode hit, so both
	''' sides match a value that was stored already cut.
	''' </summary>
	Private Const cLenAutor As Integer = 60
	Private Const cLenErschJahr As Integer = 30
	Private Const cLenVerlag As Integer = 50
	Private Const cLenBandNr As Integer = 25
	Private Const cLenBarsortiment As Integer = 20
	Private Const cLenPreisinfo As Integer = 50
	Private Const cLenAuflage As Integer = 50
	Private Const cLenEinband As Integer = 5
	Private Const cLenEinheitText As Integer = 10
	Private Const cLenMatchcode As Integer = 50
	Private Const cLenReihe As Integer = 50
	Private Const cLenWarengruppe As Integer = 6
	Private Const cLenWarGrIndex As Integer = 1
	Private Const cLenTitelNr As Integer = 50
	
	Private intLastLfdImportNr As Integer = 0

    ''' <summary>
    ''' Runs a SELECT text on the given connection and returns every row in a new DataSet, with the
    ''' result in Tables(0). Fill opens a closed connection for the call and closes it again. Values
    ''' must already be quoted into the text, because no parameters are passed.
    ''' </summary>
    Public Function OpenRecordset(ByVal SelectCommand As String, ByVal objCon As SqlClient.SqlConnection) As DataSet
        OpenRecordset = New DataSet
        Dim SelCom As New SqlClient.SqlCommand
        Dim SelAdapter As New SqlClient.SqlDataAdapter

        SelCom.Connection = objCon
        SelCom.CommandType = CommandType.Text
        SelCom.CommandText = SelectCommand
        SelAdapter.SelectCommand = SelCom
        SelAdapter.Fill(OpenRecordset)
    End Function

	''' <summary>
	''' Replaces the registry with an empty collection and drops earlier registrations. It must be
	''' called before any RegisterSuchApi call.
	''' </summary>
	Public Sub InitListSuchApis()

		objColRegisteredSuchApi = New Collection
		
	End Sub
	
    Public Sub RegisterSuchApi(ByVal objAPI As Object)
        objColRegisteredSuchApi.Add(objAPI)
    End Sub

    ''' <summary>
    ''' Copies the arguments in order into a new Collection, whose items are read from index 1. With
    ''' no arguments UBound is -1, the loop does not run and an empty collection comes back. The
    ''' Short counter caps the usable count at 32767.
    ''' </summary>
    Public Function ArrayToCollection(ByVal ParamArray Werte() As Object) As Collection
        Dim iZaehler As Short
        Dim instringColl As New Collection

        For iZaehler = 0 To UBound(Werte)
            instringColl.Add(Werte(iZaehler))
        Next iZaehler
        ArrayToCollection = instringColl
    End Function
	
    ''' <summary>
    ''' The checks run in a fixed order and the first match wins, so an 8-character key starting
    ''' with A or L is never tested as an EAN. Hyphens are removed first, but the A and L checks
    ''' measure and validate the original NR: 'A123-456' fails NurInterneArtNrZeichen, shrinks to 7
    ''' characters and ends as Matchcode_Suche. The function never returns Unbekannt,
    ''' Bestell_Nummer, Titel_Nummer, Eigene_Artikel_Nummer or Warengruppe.
    ''' </summary>
    Public Function WhichKey(ByVal NR As String, Optional ByVal SerienNrVerarbeitung As Boolean = False) As Integer

        'Liefert:
        '  1 bei einer ISBN-Nummer
        '  2 bei einer EAN-Nummer
        '  3 bei einer Interne Artikel_Nummer
        '  4 bei einer EAN-Nummer mit integrierter ISBN-Nummer
        '  7 bei einer Reservierungs Nummer
        '  10 bei einer Seriennummer
        '  11 bei einer ISSN-Nummer
        '  12 bei einer ISSN-Nummer integriert in einem EAN-Code
        '  14 bei einer Lagerreservierungs Nummer
        '  8 (Matchcode-Suche) wenn keine der oberigen Bedingungen erfüllt wurden.

        Dim Nummer, TestParamN As String
        Dim objEan As New clsEAN

        WhichKey = Matchcode_Suche
        If NR <> "" Then
            Nummer = NR 'uebergebenen Paramter in temp Variable sichern
            TestParamN = NR
            'Bindestriche entfernen
            Nummer = Replace(Nummer, "-", "")
            objEan.Value = Nummer

            ' Serial numbers are recognised only when the caller sets SerienNrVerarbeitung;
            ' otherwise an S key falls through to the length tests. NurInterneArtNrZeichen rejects
            ' lower-case letters, so 's1234567' is never taken as a serial number.
            If Left(Nummer, 1) = "S" And Len(Nummer) <= 8 And Len(Nummer) > 6 And NurInterneArtNrZeichen(Nummer) And SerienNrVerarbeitung Then
                WhichKey = Serien_Nummer
            ElseIf Mid(Nummer, 1, 1) = "A" And Len(NR) = 8 And NurInterneArtNrZeichen(TestParamN) Then
                WhichKey = Artikel_Nummer
            ElseIf Mid(Nummer, 1, 1) = "L" And Len(NR) = 8 And NurInterneArtNrZeichen(TestParamN) Then
                WhichKey = LagerReservierung_Nummer
            ElseIf Mid(Nummer, 1, 1) = "R" And Len(Nummer) = 12 And Val(Mid(Nummer, 2, 12)) > 0 Then
                WhichKey = Reservierung_Nummer
            ElseIf Len(Nummer) = 10 Then
                If objEan.ISBN_Ok(TestParamN) Then
                    WhichKey = ISBN_Nummer
                End If
            ElseIf Len(Nummer) = 8 Or Len(Nummer) = 13 Then 'Prüft auf EAN-Code
                If Mid(Nummer, 1, 3) = "978" And Len(Nummer) = 13 Then
                    WhichKey = EAN_mit_ISBN_Nummer
                ElseIf Mid(Nummer, 1, 3) = "979" And Len(Nummer) = 13 Then
                    WhichKey = EAN_mit_ISBN_Nummer
                ElseIf Mid(Nummer, 1, 3) = "419" And Len(Nummer) = 13 Then
                    WhichKey = EAN_mit_ISSN_Nummer
                ElseIf Mid(Nummer, 1, 3) = "977" And Len(Nummer) = 13 Then 'Vereinfachung als Allgemeingültig für EAN-Magazin-Codes
                    WhichKey = EAN_mit_ISSN_Nummer
                ElseIf objEan.EAN_Ok(TestParamN) Then
                    WhichKey = EAN_Nummer
                ElseIf Len(Nummer) = 8 Then
                    If objEan.ISSN_Ok(TestParamN) Then
                        WhichKey = ISSN_Nummer
                    End If
                End If
            ElseIf InStr(NR, "-") = 1 Or InStr(NR, "-") = 2 Then    'Minus kann als 1 oder 2 Zeichen übergeben werden.
                WhichKey = ISBN_Nummer
            ElseIf Left(NR, 3) = "978" Or Left(NR, 3) = "979" Then
                WhichKey = EAN_Nummer
            End If
        End If

    End Function
	
    ''' <summary>
    ''' True when every character is a digit or an upper-case letter A–Z. An empty string gives True
    ''' because the loop does not run.
    ''' </summary>
    Private Function NurInterneArtNrZeichen(ByVal St As String) As Boolean

        Dim i As Integer

        For i = 1 To Len(St)
            If InStr("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(St, i, 1)) > 0 Then
            Else
                Return False
            End If
        Next i
        Return True
    End Function
	
	''' <summary>
	''' Computes the modulo 11 check character of NR into CalcPrüfziffer and returns True. After
	''' hyphen removal the text must be exactly StrLen long and its first StrLen-1 characters
	''' numeric; otherwise the result is False and CalcPrüfziffer is left untouched. The check
	''' position itself is not read. Digit i is weighted StartGewicht+1-i, so StrLen 10 with
	''' StartGewicht 10 gives weights 10 down to 2.
	''' </summary>
	Public Function Modulo_11_Algorithm(ByVal NR As String, ByVal StrLen As Integer, ByVal StartGewicht As Integer, ByRef CalcPrüfziffer As String) As Boolean

		Dim StWork As String
		Dim Zaehler As Integer
		Dim Summe As Integer
		Dim Result As Boolean
		
		Result = False
		
		StWork = NR
		'Bindestriche entfernen
		StWork = Replace(StWork, "-", "")
		
		If Len(StWork) = StrLen Then
			If Nummerisch(Mid(StWork, 1, StrLen - 1)) Then
				Summe = 0
				For Zaehler = 1 To StrLen - 1
					Summe = Summe + (StartGewicht + 1 - Zaehler) * CInt(Val(Mid(StWork, Zaehler, 1)))
				Next 
				' A sum that is not a multiple of 11 becomes the distance to the next multiple:
				' 130 gives 132 - 130 = 2. A distance of 10 is written as "X", and a multiple of
				' 11 gives "0".
				If (Summe Mod 11) <> 0 Then
					Summe = (1 + (Summe \ 11)) * 11 - Summe
				End If
				If (Summe Mod 11) = 10 Then
					CalcPrüfziffer = "X"
				Else
					CalcPrüfziffer = Chr(48 + (Summe Mod 11))
                End If
                Result = True
            End If
        End If

        Return Result
    End Function
	
    ''' <summary>
    ''' Tests the trimmed text character by character for 0–9. An empty or all-blank string returns
    ''' True, while signs or decimal points return False.
    ''' </summary>
    Function Nummerisch(ByVal S As String) As Boolean
        Dim i As Integer
        For i = 1 To Len(Trim(S))
            If Mid(Trim(S), i, 1) < "0" Or Mid(Trim(S), i, 1) > "9" Then
                Return False
            End If
        Next i
        Return True
    End Function
	
    ''' <summary>
    ''' Stores a publisher number with its country code length. Empty keys and keys longer than 8
    ''' characters after trimming are skipped. The INSERT is tried first, and any exception from it,
    ''' such as an existing key, leads to an UPDATE of that row instead. An error in the UPDATE
    ''' reaches the caller, and ExecuteNonQuery needs objActiveConnection to be open.
    ''' </summary>
    Public Sub VerlagsNummerEintragen(ByVal NR As String, Optional ByVal LandKZLänge As Integer = 1)
        Dim SQLCom As New SqlClient.SqlCommand
        If NR <> "" Then
            NR = Trim(NR)
            If Len(NR) > 8 Then
                'hier liegt ein Fehler vor,wird ignoriert
            Else
                SQLCom.Connection = objActiveConnection
                Try
                    SQLCom.CommandType = CommandType.Text
                    SQLCom.CommandText = "INSERT INTO VerlagsNummern(VerlagsNr,LandKZLänge) VALUES('" & Replace(NR, "'", "''") & "'," & CStr(LandKZLänge) & ")"
                    SQLCom.ExecuteNonQuery()
                Catch ex As Exception
                    SQLCom.CommandType = CommandType.Text
                    SQLCom.CommandText = "UPDATE VerlagsNummern SET LandKZLänge=" & CStr(LandKZLänge) & " WHERE VerlagsNr='" & Replace(NR, "'", "''") & "'"
                    SQLCom.ExecuteNonQuery()
                End Try

            End If
        End If
    End Sub
	
    ''' <summary>
    ''' Looks up one article for SuchKey. The key kind comes from AKeyArt when it is positive, else
    ''' from the key's form, and it selects the search field and the first query. A first-query hit
    ''' on a field counted as unique is taken directly; otherwise a second query runs and succeeds
    ''' only with exactly one row. Deactivated articles are left out unless DeaktiveAusschließen is
    ''' False.
    ''' </summary>
    Public Function ArtikelSucheSQL(ByVal ProgID As String, ByVal SuchKey As String, ByRef ResultIdent As Long, ByVal ISBNEindeutig As Boolean, Optional ByRef AKeyArt As Integer = Unbekannt, Optional ByVal AuchAufReservierungPrüfen As Boolean = False, Optional ByVal NurAboArtikelAnzeigen As Boolean = False, Optional ByVal ReservierungenPrüfen As Boolean = False, Optional ByRef ArtikelIstBlockiert As Boolean = False, Optional ByRef VKIstBlockiert As Boolean = False, Optional ByRef WarengruppeIstBlockiert As Boolean = False, Optional ByRef MatchcodeIstBlockiert As Boolean = False, Optional ByVal EigeneArtikelNrIgnorieren As Boolean = False, Optional ByVal DeaktiveAusschließen As Boolean = True) As Boolean

        '*** ArtikelSuche in Datenbank unter Anwendung der Strategien:
        '*** dem direkten Bestellsystem nicht angeschlossener Artikel (auch Serienteil)
        '*** direkt (dem Bestellsystem) angeschlossener Artikel (lieferbarer Artikel)

        '#### Bearbeitungsvermerk: - angepasst auf geänderte Datenbankstrukturen
        '                           - Artikeldeaktivierung eingeführt
        '                           - Blockieren-Kennzeichen eingeführt
        Dim SelCom As New SqlClient.SqlCommand
        Dim ArtikelRS As DataSet
        Dim ArtikelRow As DataRow
        Dim KeyArt As Integer 'Art der übergebenen Nummer
        Dim ArtikelSQL As String
        Dim EANNummer, SuchFeld, UmcodierteNr As String
        Dim EindeutigesKriterium As Boolean
        Dim ISBNNummer, SuchKeyPreis As String
        Dim ArtNr2 As String
        Dim EAN_Mit_Preis As Boolean
        Dim OK As Boolean
        Dim objEAN As clsEAN

        Dim SQLDeaktiveAusschließenBaseArtikel As String = ""
        Dim SQLDeaktiveAusschließenMaterialArtikel As String = ""

        objEAN = New clsEAN

        ArtNr2 = ""
        SuchFeld = ""
        EANNummer = ""
        UmcodierteNr = ""

        ' These fragments end with AND so they sit directly before the search condition of each
        ' WHERE clause. When deactivated articles are allowed they stay empty.
        If DeaktiveAusschließen Then
            SQLDeaktiveAusschließenBaseArtikel = "SArtikel_Suche.Artikel_deaktiv=0 AND "
            SQLDeaktiveAusschließenMaterialArtikel = "Artikel.Artikel_deaktiv=0 AND "
        End If

        ArtikelSucheSQL = False
        ' SuchKeyPreis keeps the key as entered, before the hyphen removal and ISSN rewriting
        ' below, because the price digits are later read from its positions 9 to 12.
        SuchKeyPreis = SuchKey
        objEAN.Value = SuchKey
        If AKeyArt > 0 Then
            KeyArt = AKeyArt
        Else
            EAN_Mit_Preis = False
            ' A 12-digit numeric key is later also compared with ISBN after a leading "0" is
            ' added, i.e. in its 13-digit form.
            If Len(SuchKey) = 12 Then
                If IsNumeric(SuchKey) Then
                    EAN_Mit_Preis = True
                End If
            End If

            ' A 16-character key with a slash at position 15 is treated as an order number. Any
            ' other 16-character key is classified after its hyphens are removed.
            If Len(SuchKey) = 16 Then 'Könemann ISBN-Codierung (mit NEGATIVEN Vorzeichen)
                ISBNNummer = SuchKey
                ISBNNummer = Replace(ISBNNummer, "-", "")
                If Len(SuchKey) = 16 And (Mid(SuchKey, 15, 1) = "/") Then 'Könemann
                    KeyArt = Bestell_Nummer
                Else
                    KeyArt = WhichKey(ISBNNummer)
                End If
            ElseIf Len(SuchKey) = 13 Then
                ISBNNummer = SuchKey
                '13 Zeichen: ISBN mit Bindestrichen
                'Bindestriche entfernen
                ISBNNummer = Replace(ISBNNummer, "-", "")
                KeyArt = WhichKey(ISBNNummer)
                If KeyArt = ISBN_Nummer Then
                    SuchKey = ISBNNummer
                Else
                    KeyArt = WhichKey(SuchKey)
                    If KeyArt = EAN_mit_ISSN_Nummer Then 'Oberstes Bit wegschneiden
                        objEAN = New clsEAN
                        objEAN.Value = SuchKey
                        SuchKey = objEAN.GetEAN()
                    End If
                End If
            Else
                KeyArt = WhichKey(SuchKey)
            End If
        End If

        If KeyArt = Titel_Nummer Then
            ArtikelSQL = "SELECT Artikel.* FROM Artikel INNER JOIN [Artikel Einkauf] ON Artikel.Artikelident=[Artikel Einkauf].Artikelident " & _
            "WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " [Artikel Einkauf].TitelNr='" & Replace(SuchKey, "'", "''") & "' "
            Exit Function
        End If

        ' In this function EindeutigesKriterium is True when the first query found nothing, and
        ' ArtikelRow is set only when it is False.
        If KeyArt = Serien_Nummer Then
            SuchFeld = "Seriennummer"
            ArtikelSQL = "SELECT Artikel.* FROM Artikel_SerienNr INNER JOIN Artikel ON Artikel_SerienNr.Artikelident=Artikel.Artikelident " & _
            "WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Artikel_SerienNr.ArtikelKey='" & Replace(SuchKey, "'", "''") & "'"
            ArtikelRS = OpenRecordset(ArtikelSQL, objActiveConnection)
            EindeutigesKriterium = (ArtikelRS.Tables(0).Rows.Count = 0)
            If Not EindeutigesKriterium Then
                ArtikelRow = ArtikelRS.Tables(0).Rows(0)
            End If
        Else

            Select Case KeyArt
                ' The ISBN-family kinds search SArtikel_Suche.EAN for two forms of one number,
                ' SuchKey and its counterpart in EANNummer. For a 10-digit ISBN the counterpart is
                ' the EAN from GetEAN, and for an EAN with an embedded ISBN it is the ISBN from
                ' GetISBN. For an EAN with ISSN the roles swap: the EAN stays in EANNummer and
                ' SuchKey becomes the ISSN form.
                Case ISBN_Nummer, EAN_Nummer, EAN_mit_ISBN_Nummer, ISSN_Nummer, EAN_mit_ISSN_Nummer
                    SuchFeld = "ISBN"
                    Select Case KeyArt
                        Case EAN_mit_ISBN_Nummer
                            EANNummer = objEAN.GetISBN()
                        Case ISSN_Nummer
                            EANNummer = SuchKey
                        Case EAN_mit_ISSN_Nummer
                            EANNummer = SuchKey
                            SuchKey = objEAN.Make_ISSN_Format()
                        Case ISBN_Nummer
                            EANNummer = objEAN.GetEAN()
                        Case EAN_Nummer
                            EANNummer = objEAN.GetISBN()
                    End Select
                    SuchKey = Replace(SuchKey, "-", "")
                    EANNummer = Replace(EANNummer, "-", "")
                    ArtikelSQL = "SELECT * FROM SArtikel_Suche WHERE " & SQLDeaktiveAusschließenBaseArtikel & " (EAN='" & Replace(SuchKey, "'", "''") & "' OR EAN='" & Replace(EANNummer, "'", "''") & "')"

                Case Artikel_Nummer
                    SuchFeld = "Artikelnummer"
                    If EAN_Mit_Preis = True Then
                        ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Artikelnummer='" & Replace(SuchKey, "'", "''") & "' OR ISBN='0" & Replace(SuchKey, "'", "''") & "'"
                    Else
                        ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Artikelnummer='" & Replace(SuchKey, "'", "''") & "'"
                    End If

                Case Matchcode_Suche
                    ' Before a matchcode search, the key is tried as an own article number by a
                    ' recursive call with AKeyArt set, which skips key detection; keys containing
                    ' an apostrophe skip that try. A hit returns True with ResultIdent set by the
                    ' nested call. The caller's blocking flags keep their values, because literals
                    ' are passed for those ByRef arguments.
                    If (Not EigeneArtikelNrIgnorieren) And InStr(SuchKey, "'") = 0 Then
                        OK = ArtikelSucheSQL(ProgID, SuchKey, ResultIdent, ISBNEindeutig, Eigene_Artikel_Nummer, False, False, False, False, False, False, False, False, DeaktiveAusschließen)
                    End If
                    If OK = False Then
                        SuchFeld = "Matchcode"
                        If EAN_Mit_Preis = True Then
                            ' A 12-digit numeric key is matched as a matchcode with a leading
                            ' zero, and as an ISBN both as given and with a leading zero.
                            ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Matchcode Like '0" & Replace(SuchKey, "'", "''") & "%' OR ISBN='" & Replace(SuchKey, "'", "''") & "' OR ISBN='0" & Replace(SuchKey, "'", "''") & "'"
                        Else
                            ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Matchcode Like '" & Replace(SuchKey, "'", "''") & "%'"
                        End If
                    Else
                        ArtikelSucheSQL = True
                        Exit Function
                    End If

                Case Warengruppe
                    SuchFeld = "Warengruppe"
                    ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " Warengruppe='" & Replace(SuchKey, "'", "''") & "'"

                Case Eigene_Artikel_Nummer
                    SuchFeld = "EigeneArtikelNummer"
                    If EAN_Mit_Preis = True Then
                        ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " EigeneArtikelNummer='" & Replace(SuchKey, "'", "''") & "' OR ISBN='0" & Replace(SuchKey, "'", "''") & "'"
                    Else
                        ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " EigeneArtikelNummer='" & Replace(SuchKey, "'", "''") & "'"
                    End If
                Case Else 'Buchhändler-Bestellnummer
                    SuchFeld = "EigeneArtikelNummer"
                    ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " EigeneArtikelNummer='" & Replace(SuchKey, "'", "''") & "'"
            End Select

            ' Only the first row is kept here. The search field decides below whether that row is
            ' used directly or a second query runs.
            ArtikelRS = OpenRecordset(ArtikelSQL, objActiveConnection)
            If ArtikelRS.Tables(0).Rows.Count > 0 Then
                ArtikelRow = ArtikelRS.Tables(0).Rows(0)
                EindeutigesKriterium = False
            Else
                EindeutigesKriterium = True
            End If

            'wenn bei mehreren Artikelnamen auch die eigene Artikelnummer angezeigt werden soll 
            If ((KeyArt <> Warengruppe)) Then
                ' When nothing was found and this setting is on, the key is retried against
                ' EigeneArtikelNummer in SArtikel_Suche. A hit switches the search field to a
                ' unique one, so the row is then taken directly.
                If GlobalVar.EigeneArtikelNrAnzeigen Then
                    If VarType(SuchKey) <> VariantType.String Or KeyArt = Eigene_Artikel_Nummer Then
                        'do nothing
                    Else
                        If EindeutigesKriterium And (Len(SuchKey) > 0) Then
                            ArtikelSQL = "SELECT * FROM SArtikel_Suche WHERE " & SQLDeaktiveAusschließenBaseArtikel & " EigeneArtikelNummer='" & Replace(SuchKey, "'", "''") & "'"
                            ArtikelRS = OpenRecordset(ArtikelSQL, objActiveConnection)
                            If ArtikelRS.Tables(0).Rows.Count > 0 Then
                                ArtikelRow = ArtikelRS.Tables(0).Rows(0)
                                SuchFeld = "EigeneArtikelNummer"
                                EindeutigesKriterium = False
                            End If
                        End If
                    End If
                End If
            Else
                SuchFeld = "Warengruppe"
            End If
        End If

        If SuchFeld = "ISBN" Then
            ' From here on ISBNEindeutig depends on the search field, and only an ISBN search keeps
            ' the caller's value.
            ISBNEindeutig = ISBNEindeutig 'berücksichtigt bei mehreren Artikeln als Suchkriterium angegebene ISBN
        ElseIf SuchFeld = "Artikelnummer" Then
            ISBNEindeutig = True
        ElseIf SuchFeld = "PrimaryKey" Then
            ISBNEindeutig = True
        ElseIf SuchFeld = "EigeneArtikelNummer" Then
            ISBNEindeutig = True
        ElseIf SuchFeld = "Seriennummer" Then
            ISBNEindeutig = True
        Else
            ISBNEindeutig = False
        End If

        ' Runs when the first query found nothing or the field is not unique, e.g. a Matchcode or
        ' Warengruppe hit among several candidates. The Else branch takes the first-query row
        ' directly.
        If EindeutigesKriterium Or Not ISBNEindeutig Then 'Dh. gefundener Artikel bekannt, zB von Textsuche

            If SuchFeld = "ISBN" Then
                ' For an ISBN search reaching this point, a nonzero ResultIdent passed in by the
                ' caller is kept and True is returned without a further query. ResultIdent =
                ' Nothing tests for 0.
                If ResultIdent = Nothing Then
                    'do nothing
                Else
                    ArtikelSucheSQL = True
                    Exit Function
                End If
            End If

            ' The second query uses a prefix LIKE on the search field, plus the ISBN forms for a
            ' numeric matchcode, and succeeds only with exactly one row. For example, 'Goethe'
            ' matching three matchcodes returns False, while a single match returns its ident and
            ' all four blocking flags. An empty key or field skips this query and returns False.
            If Len(SuchFeld) > 0 And Len(SuchKey) > 0 Then
                If IsNumeric(SuchKey) And SuchFeld = "Matchcode" Then
                    ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " (" & SuchFeld & " like '" & Replace(SuchKey, "'", "''") & "%' OR ISBN='" & Replace(SuchKey, "'", "''") & "' OR ISBN='" & "0" & Replace(SuchKey, "'", "''") & "')"
                ElseIf SuchFeld = "ISBN" Then
                    'Bei der Suche nach zusätzlichen ISBN-Codes den wegabstrahierten Preis und die Originalnr berücksichtigen.
                    ArtikelSQL = "SELECT * FROM SArtikel_Suche WHERE " & SQLDeaktiveAusschließenBaseArtikel & " (EAN = '" & Replace(SuchKey, "'", "''") & "' OR EAN='" & Replace(EANNummer, "'", "''") & "')"
                    'Aktuell Verwendet für Insert_Item für Buch+CD Verarbeitung

                Else
                    ArtikelSQL = "SELECT * FROM Artikel WHERE " & SQLDeaktiveAusschließenMaterialArtikel & " (" & SuchFeld & " like '" & Replace(SuchKey, "'", "''") & "%')"
                End If
                ArtikelRS = OpenRecordset(ArtikelSQL, objActiveConnection)
                ' Reset before the row count is checked, so every False result from this query
                ' leaves ResultIdent at 0.
                ResultIdent = Nothing
                If ArtikelRS.Tables(0).Rows.Count > 0 Then
                    If ArtikelRS.Tables(0).Rows.Count = 1 Then
                        ArtikelRow = ArtikelRS.Tables(0).Rows(0)
                        ResultIdent = ArtikelRow("ArtikelIdent")
                        ArtikelIstBlockiert = ArtikelRow("Artikel_blockieren")
                        VKIstBlockiert = ArtikelRow("VK_blockieren")
                        WarengruppeIstBlockiert = ArtikelRow("Warengruppe_Blockieren")
                        MatchcodeIstBlockiert = ArtikelRow("Matchcode_blockieren")
                        ArtikelSucheSQL = True
                        Exit Function
                    Else
                    End If
                End If
            End If
        Else
            ' A first-query row from a unique field is used directly, even when that query
            ' returned several rows.
            ArtikelSucheSQL = True
            ResultIdent = ArtikelRow("ArtikelIdent")
            'Prüfung ob die Non-BL-Preisveränderung zum zweiten Mal auftritt
            If WhichKey(SuchKeyPreis) = EAN_mit_ISSN_Nummer Then
                ' For an EAN with ISSN, digits 9–10 and 11–12 of the key as entered are read as a
                ' price, e.g. '04' and '50' give 4.50. If that differs from the stored VK, VK is
                ' updated with it. From here on any error, in the comparison, the update or the
                ' flag reads, is skipped.
                On Error Resume Next
                If ArtikelRow("VK") <> Val(Mid(SuchKeyPreis, 9, 2) & "." & Mid(SuchKeyPreis, 11, 2)) Then
                    'nur dann ausführen, wenn die Preisangabe im NichtBL-Format anders als im codierten Zustand ist

                    SelCom.CommandType = CommandType.Text
                    SelCom.Connection = objActiveConnection
                    SelCom.CommandText = "UPDATE Artikel SET VK=@VK WHERE Artikelident=" & CStr(ResultIdent)
                    SelCom.Parameters.AddWithValue("@VK", Mid(SuchKeyPreis, 9, 2) & "." & Mid(SuchKeyPreis, 11, 2))
                    SelCom.ExecuteNonQuery()
                End If
            End If
            ArtikelIstBlockiert = ArtikelRow("Artikel_blockieren")
            VKIstBlockiert = ArtikelRow("VK_blockieren")
            ArtikelRow = Nothing
        End If
    End Function
	
    ''' <summary>
    ''' Finds the article for an imported title, or creates it, and writes the title data into it.
    ''' The article is looked up by EAN through ArtikelSucheSQL, else by this supplier's TitelNr,
    ''' else by the first matchcode hit when all its descriptive fields equal the import. Any
    ''' exception is shown in a message box and not passed on.
    ''' </summary>
    Public Sub ArtikelEintragen(ByRef ProgID As String, ByRef KönemannKunde As Boolean, ByVal LieferantNr As Integer, ByRef Artikel As clsBaseQuaveTixArtikel, ByRef CurIdent As Integer)

        Dim Blockieren, VKBlockieren, Matchcode_Blockieren, WarengruppeBlockieren As Boolean
        Dim Label As String
        Dim iIdent As Integer
        Dim MatchcodeSchreiben As Boolean
        Dim SelCom As New SqlClient.SqlCommand
        Dim ArtikelRS As DataSet
        Dim EinkaufRS As DataSet
        Dim ArtikelRow As DataRow
        Dim EinkaufRow As DataRow
        Dim RS_Sql As String
        Dim UpdateSQL As String
        Dim AktuellerLieferant As Boolean
        Dim SuchKey As String
        Dim ArtNummer As String
        Dim PreisNachISBNVonLiB As Boolean
        Dim AktuelleEANNummer As Boolean
        Dim objEAN As clsEAN
        Dim TitelNrGefunden As Boolean
        Dim ArtikelIsbnInhalt As Boolean

        Try

            SelCom.Connection = objActiveConnection
            CurIdent = Nothing
            iIdent = 0
            SuchKey = Artikel.EAN.Value

            objEAN = Artikel.EAN
            If objEAN.ISBN_Ok("") Then
                Artikel.EAN.Value = Artikel.EAN.Make_ISBN_Format(Artikel.EAN.GetEAN())
                SuchKey = Artikel.EAN.Value
            End If
            AktuellerLieferant = False
            ArtikelIsbnInhalt = False

            If Not Artikel.EAN.StringLeer() Then
                ' The return value is not used; iIdent stays 0 when nothing is found. Because 0
                ' goes in, the ISBN path in ArtikelSucheSQL that keeps a nonzero ident passed in
                ' cannot return early here.
                ArtikelSucheSQL(ProgID, Artikel.EAN.Value, iIdent, True, Unbekannt, False, False, False, Blockieren, VKBlockieren, WarengruppeBlockieren, Matchcode_Blockieren, False, True)
            Else
                TitelNrGefunden = False
                If Trim(Artikel.TitelNr) <> "" Then
                    ' Without an EAN, the supplier's own title number identifies the article.
                    EinkaufRS = OpenRecordset("SELECT Artikel.* FROM [Artikel Einkauf] INNER JOIN Artikel ON [Artikel Einkauf].Artikelident=Artikel.Artikelident WHERE LieferantNr=" & CStr(LieferantNr) & " AND TitelNr='" & Replace(Artikel.TitelNr, "'", "''") & "'", objActiveConnection)
                    If EinkaufRS.Tables(0).Rows.Count > 0 Then
                        TitelNrGefunden = True
                        EinkaufRow = EinkaufRS.Tables(0).Rows(0)
                        iIdent = EinkaufRow("Artikelident")
                        Blockieren = EinkaufRow("Artikel_blockieren")
                        VKBlockieren = EinkaufRow("VK_blockieren")
                        WarengruppeBlockieren = EinkaufRow("Warengruppe_blockieren")
                        Matchcode_Blockieren = EinkaufRow("Matchcode_blockieren")
                    End If
                    EinkaufRow = Nothing
                    AktuellerLieferant = True
                End If
                'wenn auch kein TitelNr Nr übergeben, dann über Matchcode und eine Reihe von eindeutigen Kriterien gehen

                If Not TitelNrGefunden And Artikel.Matchcode <> "" Then


                    ' Only the first matchcode prefix hit is compared, and a match in a later row
                    ' is not seen. The title is compared uncut, while the other texts are cut to
                    ' their widths. Any differing field leads to a new article.
                    ArtikelRS = OpenRecordset("SELECT * FROM Artikel WHERE Matchcode LIKE '" & Artikel.Matchcode.Replace("'", "''") & "%'", objActiveConnection)
                    If ArtikelRS.Tables(0).Rows.Count > 0 Then
                        ArtikelRow = ArtikelRS.Tables(0).Rows(0)
                        If (ArtikelRow("Bezeichnung").ToString = Artikel.Titel) And _
                        (ArtikelRow("Autor").ToString = Mid(Artikel.Autor, 1, cLenAutor)) And _
                        (ArtikelRow("Verlag").ToString = Mid(Artikel.Verlag, 1, cLenVerlag)) And _
                        (ArtikelRow("BandNr") = Artikel.BandNr) And _
                        (ArtikelRow("MWST") = Artikel.MWST) And _
                        (ArtikelRow("ErschJahr").ToString = Mid(Artikel.Erscheinung, 1, cLenErschJahr)) And _
                        (ArtikelRow("Auflage").ToString = Mid(Artikel.Auflage, 1, cLenAuflage)) And _
                        (ArtikelRow("Einband").ToString = Mid(Artikel.Einband, 1, cLenEinband)) Then
                            iIdent = ArtikelRow("ArtikelIdent")
                        End If
                    End If
                    ArtikelRow = Nothing

                End If
            End If

            ' With no ident, the stored procedure creates an article and returns its
            ' Artikelnummer, which is used to load the new row. Otherwise the found row is loaded
            ' by ident. Either query must return a row, because Rows(0) is read without a check.
            If iIdent = 0 Then
                Label = "Artikel01"
                SelCom.CommandText = "Artikel_NeuenArtikelErzeugen"
                SelCom.CommandType = CommandType.StoredProcedure
                ArtNummer = SelCom.ExecuteScalar()
                RS_Sql = "SELECT * FROM Artikel WHERE Artikelnummer='" & Replace(ArtNummer, "'", "''") & "'"
            Else
                RS_Sql = "SELECT * FROM Artikel WHERE Artikelident=" & CStr(iIdent)
            End If

            ArtikelRS = OpenRecordset(RS_Sql, objActiveConnection)
            ArtikelRow = ArtikelRS.Tables(0).Rows(0)
            Artikel.Artikelident = ArtikelRow("Artikelident")

            ' A blocked article skips the UPDATE and the price and extra-ISBN saves, but it is
            ' still logged and linked to its suppliers.
            If Not Blockieren Then


                ' ISBN gets the EAN without hyphens, and ISBN_Text keeps it as written. Texts cut
                ' to their widths are added as parameters on SelCom, which also executes the
                ' finished statement.
                UpdateSQL = "UPDATE Artikel SET Artikelart=1,ISBN='" & Replace(Replace(Artikel.EAN.Value, "-", ""), "'", "''") & "',ISBN_Text='" & Replace(Artikel.EAN.Value, "'", "''") & "',"

                ' AndAlso binds tighter than Or. The title is therefore written when the stored
                ' one is empty, or when matchcode rebuilding is on and the matchcode is not
                ' blocked. The subtitle and the rebuild test for the matchcode follow the same
                ' reading.
                If UtilStrings.StringLeer(ArtikelRow("Bezeichnung").ToString) Or GlobalVar.Artikel_MatchcodeNeuAufbauen() AndAlso Not ArtikelRow("Matchcode_Blockieren") Then
                    UpdateSQL = UpdateSQL & "Bezeichnung='" & Replace(Artikel.Titel, "'", "''") & "',"
                End If

                If UtilStrings.StringLeer(ArtikelRow("Untertitel").ToString) Or ArtikelIsbnInhalt Or GlobalVar.Artikel_MatchcodeNeuAufbauen() AndAlso Not ArtikelRow("Matchcode_Blockieren") Then
                    UpdateSQL = UpdateSQL & "Untertitel='" & Replace(Artikel.Untertitel, "'", "''") & "',"
                End If

                ' The author is written when the import has one or rebuilding is on. Verlag,
                ' Erschjahr, Preisinfo, Auflage, Einband and Reihe are always written, so an empty
                ' import value clears them. BandNr, Barsortiment and EinheitText only overwrite
                ' with non-empty values.
                If Not UtilStrings.StringLeer(Artikel.Autor) Or GlobalVar.Artikel_MatchcodeNeuAufbauen() Then
                    UpdateSQL = UpdateSQL & "Autor=@Autor,"
                    SelCom.Parameters.AddWithValue("@Autor", Left(Artikel.Autor, cLenAutor))
                End If

                UpdateSQL = UpdateSQL & "Verlag=@Verlag,"
                SelCom.Parameters.AddWithValue("@Verlag", Left(Artikel.Verlag, cLenVerlag))

                If Not UtilStrings.StringLeer(Artikel.BandNr) Then
                    UpdateSQL = UpdateSQL & "Bandnr=@Bandnr,"
                    SelCom.Parameters.AddWithValue("@Bandnr", Left(Artikel.BandNr, cLenBandNr))
                End If

                If Not UtilStrings.StringLeer(Artikel.Barsortiment) Then
                    UpdateSQL = UpdateSQL & "Barsortiment=@Barsortiment,"
                    SelCom.Parameters.AddWithValue("@Barsortiment", Left(Artikel.Barsortiment, cLenBarsortiment))
                End If

                If ArtikelRow("VK") > 0 And Not AktuelleEANNummer Then
                    If ArtikelRow("VK") <> Artikel.VK Then
                        'alter Preis wird nicht überschrieben
                    End If
                End If

                If Not AktuelleEANNummer Then
                    ' Str always uses a period as the decimal separator, so the number reads
                    ' correctly in SQL. A MWST other than 1 or 2 is stored as 1.
                    UpdateSQL = UpdateSQL & "VK=" & Replace(Str(Artikel.VK), ",", ".") & ","

                    If Artikel.MWST <> 1 And Artikel.MWST <> 2 Then
                        UpdateSQL = UpdateSQL & "MWST=1,"
                    Else
                        UpdateSQL = UpdateSQL & "MWST=" & Artikel.MWST & ","
                    End If

                Else
                    UpdateSQL = UpdateSQL & "VK=ISNULL(VK,0),"
                End If

                UpdateSQL = UpdateSQL & "Erschjahr=@Erschjahr,"
                SelCom.Parameters.AddWithValue("@Erschjahr", Left(Artikel.Erscheinung, cLenErschJahr))

                UpdateSQL = UpdateSQL & "Preisinfo=@Preisinfo,"
                SelCom.Parameters.AddWithValue("@Preisinfo", Left(Artikel.PreisInfo, cLenPreisinfo))

                ' Val turns Preisbindung into a number, giving 0 for text without leading digits.
                UpdateSQL = UpdateSQL & "Preisbindung=" & Val(Artikel.Preisbindung) & ","

                UpdateSQL = UpdateSQL & "Auflage=@Auflage,"
                SelCom.Parameters.AddWithValue("@Auflage", Left(Artikel.Auflage, cLenAuflage))

                UpdateSQL = UpdateSQL & "Einband=@Einband,"
                SelCom.Parameters.AddWithValue("@Einband", Left(Artikel.Einband, cLenEinband))
                UpdateSQL = UpdateSQL & "Gewicht=" & Replace(Str(Artikel.Gewicht), ",", ".") & ","

                If PreisNachISBNVonLiB Then
                    UpdateSQL = UpdateSQL & "[Min Bestand]=" & Replace(Str(Artikel.MinBestand), ",", ".") & ","
                    UpdateSQL = UpdateSQL & "[Max Bestand]=" & Replace(Str(Artikel.MaxBestand), ",", ".") & ","
                    UpdateSQL = UpdateSQL & "SkontoFähig=" & Val(Artikel.SkontoFähig) & ","
                End If

                UpdateSQL = UpdateSQL & "VerpackEinh=" & Replace(Str(Artikel.VerpackMenge), ",", ".") & ","

                If Artikel.VerpackEinheit <> "" Then
                    UpdateSQL = UpdateSQL & "EinheitText=@EinheitText,"
                    SelCom.Parameters.AddWithValue("@EinheitText", Left(Artikel.VerpackEinheit, cLenEinheitText))
                End If

                If Left(EZString.Nz(ArtikelRow("Matchcode"), ""), 9) = "Inventur:" Then
                    'Platzhalter aus der Inventur, Matchcode überschreiben
                    MatchcodeSchreiben = True
                ElseIf EZString.Nz(ArtikelRow("Matchcode"), "") = "$Filialbestellung$" Then
                    'Platzhalter aus der Filialdisposition, Matchcode überschreiben
                    MatchcodeSchreiben = True
                ElseIf Left(EZString.Nz(ArtikelRow("Matchcode"), ""), 4) = "Inv." Then
                    'Platzhalter aus der Inventardisposition, Matchcode überschreiben
                    MatchcodeSchreiben = True
                ElseIf Left(EZString.Nz(ArtikelRow("Matchcode"), ""), 10) = "Bestellung" Then
                    'noch nicht angelieferter Artikel, Matchcode überschreiben
                    MatchcodeSchreiben = True
                ElseIf GlobalVar.Artikel_MatchcodeNeuAufbauen() And Not ArtikelRow("Matchcode_Blockieren") Then
                    MatchcodeSchreiben = True
                Else
                    ' Without a placeholder or a rebuild, the matchcode is filled only when the
                    ' stored one is empty or ArtikelIsbnInhalt is set.
                    MatchcodeSchreiben = UtilStrings.StringLeer(ArtikelRow("Matchcode").ToString) Or ArtikelIsbnInhalt
                End If

                If MatchcodeSchreiben Then
                    UpdateSQL = UpdateSQL & "Matchcode=@Matchcode,"
                    SelCom.Parameters.AddWithValue("@Matchcode", Left(Artikel.Matchcode, cLenMatchcode))
                End If

                UpdateSQL = UpdateSQL & "Reihe=@Reihe,"
                SelCom.Parameters.AddWithValue("@Reihe", Left(Artikel.Reihe, cLenReihe))

                ' Skipped entirely when the group is blocked. Without own groups, the group mapped
                ' by GetWarengruppeLautSystematik always overwrites, and so does the index when
                ' the import has one. With own groups, each is filled only where the stored value
                ' is empty and the import has one.
                If Not ArtikelRow("Warengruppe_Blockieren") Then
                    If PreisNachISBNVonLiB Or (Not GlobalVar.Eigen_WarenGruppen) Then
                        If Not GlobalVar.Eigen_WarenGruppen Then
                            UpdateSQL = UpdateSQL & "Warengruppe=@Warengruppe,"
                            SelCom.Parameters.AddWithValue("@Warengruppe", Left(GetWarengruppeLautSystematik(Artikel.Warengruppe), cLenWarengruppe))
                            If Not UtilStrings.StringLeer(Artikel.WarGrIndex) Then
                                UpdateSQL = UpdateSQL & "WarGrIndex=@WarGrIndex,"
                                SelCom.Parameters.AddWithValue("@WarGrIndex", Left(Artikel.WarGrIndex, cLenWarGrIndex))
                            End If
                        End If
                    Else
                        If UtilStrings.StringLeer(CStr(ArtikelRow("Warengruppe"))) And (Not UtilStrings.StringLeer(Artikel.Warengruppe)) Then
                            UpdateSQL = UpdateSQL & "Warengruppe=@Warengruppe,"
                            SelCom.Parameters.AddWithValue("@Warengruppe", Left(GetWarengruppeLautSystematik(Artikel.Warengruppe), cLenWarengruppe))
                        End If
                        If UtilStrings.StringLeer(CStr(ArtikelRow("WarGrIndex"))) AndAlso (Not UtilStrings.StringLeer(Artikel.WarGrIndex)) Then
                            UpdateSQL = UpdateSQL & "WarGrIndex=@WarGrIndex,"
                            SelCom.Parameters.AddWithValue("@WarGrIndex", Left(Artikel.WarGrIndex, cLenWarGrIndex))
                        End If
                    End If
                End If
                'LastUpdate---------------------------------------
                UpdateSQL = UpdateSQL & "Bestand=ISNULL(Bestand,0),"


                If PreisNachISBNVonLiB Then
                    UpdateSQL = UpdateSQL & "LastUpdate=GetDate(),"
                End If

                SelCom.CommandType = CommandType.Text
                ' The Bestand assignment above is always present, so the SET list is never empty.
                ' Left drops the trailing comma, since every appended piece ends with one.
                SelCom.CommandText = Left(UpdateSQL, Len(UpdateSQL) - 1) & " WHERE Artikelident=" & CStr(Artikel.Artikelident)
                ArtikelRow = Nothing

                'Artikel 
                SelCom.ExecuteNonQuery()
                If Not AktuelleEANNummer Then
                    If GlobalVar.VK_kalkulieren() Then
                        'VK-Kalkulation
                    Else
                        'Verkaufspreis in Tabelle [SonstPreise] übertragen
                        Artikel.SonstPreisSpeichern(objActiveConnection)
                    End If
                End If

                ' weitere ISBNs von Artikel
                Artikel.WeitereISBNSpeichern(objActiveConnection)
            End If

            Label = ""

            ' Every imported article is logged for ProgID, including new and blocked ones.
            AddToLetztImportierte(ProgID, Artikel.Artikelident)

            'Verknüpfung zusätzlicher Artikelnummer
            ArtNummer = Artikel.TitelNr

            ' Each extra supplier number is written through LieferantEintragen by putting it into
            ' TitelNr for that call. TitelNr is restored afterwards, because LieferantEintragen
            ' also strips its spaces.
            If Artikel.KNONr <> "" Then
                Artikel.TitelNr = Artikel.KNONr
                LieferantEintragen(Artikel.Artikelident, GlobalVar.KNO_AdressNr, Artikel)
            End If

            If Artikel.LibriNr <> "" Then
                Artikel.TitelNr = Artikel.LibriNr
                LieferantEintragen(Artikel.Artikelident, GlobalVar.Libri_AdressNr, Artikel)
            End If

            If Artikel.KOENr <> "" Then
                Artikel.TitelNr = Artikel.KOENr
                LieferantEintragen(Artikel.Artikelident, GlobalVar.KOE_AdressNr, Artikel)
            ElseIf KönemannKunde AndAlso (Artikel.EAN.Value <> "") Then
                ' Without a separate number, a KönemannKunde with an EAN links the EAN itself as
                ' that supplier's title number and asks for that supplier to become the main
                ' supplier.
                Artikel.TitelNr = Artikel.EAN.Value
                LieferantEintragen(Artikel.Artikelident, GlobalVar.KOE_AdressNr, Artikel, True)
            End If

            'Ursprungszustand wiederherstellen
            Artikel.TitelNr = ArtNummer

            ' The importing supplier is linked last, under the original TitelNr. LieferantNr 0
            ' links nothing.
            If LieferantNr <> 0 Then
                LieferantEintragen(Artikel.Artikelident, LieferantNr, Artikel)
                'Ursprungszustand wiederherstellen
                Artikel.TitelNr = ArtNummer
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps an incoming product group to the group to store. With mapping enabled, a row in the
    ''' mapping table supplies WarGr_QuaveTix, or the input when that is null; without a row, the
    ''' configured default or the input is used. Without mapping the input is kept unless own groups
    ''' are used. An empty result always becomes the default group, so own groups without mapping
    ''' give the default.
    ''' </summary>
    Public Function GetWarengruppeLautSystematik(ByVal WarGrVonKNO As String) As String
        Dim WarengruppeDefault As String
        Dim V_RS As DataSet
        Dim WarengruppeRow As DataRow
        Dim SelCom As New SqlClient.SqlCommand

        SelCom.Connection = objActiveConnection
        WarengruppeDefault = ""

        'Vom Aufrufer wurde die Warengruppe mitgegeben, und zwar unter der Annahme, daß 
        'diese Warengruppe aus dem Bestand von KNO stammt. Der KNO-Abgleich ist
        'ohne Zuordnung der 3-stelligen Warengruppen aufwärtskompatibel, daher kann es sein,
        'daß hier eine leere oder eine undefinierte Warengruppe mitgegeben wurde. Mit 
        'Einführung der Warengruppenzuordnung 
        ' (SELECT * FROM WarGrZuordnung_Quavetix_KNO) 
        'muß zusätzlich unterschieden werden, ob die (wie auch immer geartete) Warengruppe
        'zugeordnet ist, oder nicht, sonst kann es passieren, daß beim Import Kataloge
        'fehlzugeordnet werden (da Warengruppen im Leistungspaket 2005 nicht mehr 3-stellig
        'codiert sind.
        If GlobalVar.KNO_Libri_WarenGruppen_3stellig_zugeordnet Then
            V_RS = OpenRecordset("SELECT * FROM WarGrZuordnung_Quavetix_KNO WHERE WarGr_KNO='" & Replace(WarGrVonKNO, "'", "''") & "'", objActiveConnection)
            If V_RS.Tables(0).Rows.Count > 0 Then
                WarengruppeRow = V_RS.Tables(0).Rows(0)
            End If
            If GlobalVar.GetDefaultWarenGruppeVerwenden Then
                WarengruppeDefault = GlobalVar.GetDefaultWarenGruppe
            Else
                WarengruppeDefault = WarGrVonKNO
            End If
            If V_RS.Tables(0).Rows.Count > 0 Then
                WarengruppeDefault = EZString.Nz(WarengruppeRow("WarGr_QuaveTix"), WarGrVonKNO)
            End If
        Else
            If Not GlobalVar.Eigen_WarenGruppen Then
                WarengruppeDefault = WarGrVonKNO
            End If
        End If
        If UtilStrings.StringLeer(WarengruppeDefault) Then
            WarengruppeDefault = GlobalVar.GetDefaultWarenGruppe
        End If

        GetWarengruppeLautSystematik = WarengruppeDefault

    End Function

    ''' <summary>
    ''' Appends ArtikelIdent to the import log of ProgID with the next running number. That is
    ''' MAX(LfdNr)+1, or 1 when ProgID has no rows yet and MAX returns NULL. An empty ProgID logs
    ''' nothing, and LieferantNr is always written as 0.
    ''' </summary>
    Public Sub AddToLetztImportierte(ByRef ProgID As String, ByVal ArtikelIdent As Integer)

        Dim V_RS As DataSet
        Dim LfdNr As Integer
        Dim SelCom As New SqlClient.SqlCommand

        If ProgID <> "" Then

            V_RS = OpenRecordset("SELECT MAX(LfdNr) as MNr FROM TMP_Artikel_LetztImportierte_verarbeiten WHERE ProgID='" & Replace(ProgID, "'", "''") & "'", objActiveConnection)
            If V_RS.Tables(0).Rows.Count = 0 OrElse IsDBNull(V_RS.Tables(0).Rows(0).Item("MNr")) Then
                LfdNr = 1
            Else
                LfdNr = V_RS.Tables(0).Rows(0).Item("MNr") + 1
            End If
            V_RS = Nothing

            SelCom.CommandText = "INSERT INTO TMP_Artikel_LetztImportierte_verarbeiten(ProgID,LfdNr,Artikelident,LieferantNr) VALUES('" & Replace(ProgID, "'", "''") & "'," & CStr(LfdNr) & "," & CStr(ArtikelIdent) & ",0)"
            SelCom.Connection = objActiveConnection
            SelCom.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Ensures [Artikel Einkauf] has a row for this article and supplier, inserting it when
    ''' missing, then updates that row from the article's supplier data. LieferantNr 0 does nothing.
    ''' </summary>
    Public Sub LieferantEintragen(ByVal ArtikelIdent As Integer, ByVal LieferantNr As Integer, ByVal Artikel As clsBaseQuaveTixArtikel, Optional ByVal IstHauptlieferant As Boolean = False)

        Dim ArtikelEinkaufRS As DataSet
        Dim ArtikelEinkaufRow As DataRow
        Dim OhneHauptlieferant, Neuersatz As Boolean
        Dim HauptlieferantSetzen As Boolean
        Dim UpdateSQL As String
        Dim SelCom As New SqlClient.SqlCommand

        If LieferantNr = 0 Then
            Exit Sub
        End If

        ' Counted before the insert, so a row added by this call does not count as an existing
        ' main supplier.
        ArtikelEinkaufRS = OpenRecordset("SELECT * FROM [Artikel Einkauf] WHERE Hauptlieferant<>0 AND Artikelident=" & CStr(ArtikelIdent), objActiveConnection)
        If ArtikelEinkaufRS.Tables(0).Rows.Count <= 0 Then
            OhneHauptlieferant = True
        Else
            OhneHauptlieferant = False
        End If

        ArtikelEinkaufRS = OpenRecordset("SELECT * FROM [Artikel Einkauf] WHERE LieferantNr=" & CStr(LieferantNr) & " AND Artikelident=" & CStr(ArtikelIdent), objActiveConnection)

        SelCom.Connection = objActiveConnection
        SelCom.CommandType = CommandType.Text

        If ArtikelEinkaufRS.Tables(0).Rows.Count = 0 Then
            Neuersatz = True
            SelCom.CommandText = "INSERT INTO [Artikel Einkauf](Artikelident,LieferantNr) VALUES(" & CStr(ArtikelIdent) & "," & CStr(LieferantNr) & ")"

            SelCom.ExecuteNonQuery()
            ' A new row becomes main supplier only on request. For an existing row, its own
            ' Hauptlieferant flag also counts.
            HauptlieferantSetzen = IstHauptlieferant
        Else
            ArtikelEinkaufRow = ArtikelEinkaufRS.Tables(0).Rows(0)
            HauptlieferantSetzen = IstHauptlieferant Or ArtikelEinkaufRow("Hauptlieferant")
        End If

        UpdateSQL = "UPDATE [Artikel Einkauf] SET "

        If Not UtilStrings.StringLeer(Artikel.TitelNr) Then
            ' The space-free TitelNr is written back into Artikel, which is why callers restore it
            ' after the call.
            Artikel.TitelNr = Replace(Artikel.TitelNr, " ", "")
            UpdateSQL = UpdateSQL & "TitelNr='" & Replace(Left(Artikel.TitelNr, cLenTitelNr), "'", "''") & "',"
        End If

        If Not UtilStrings.StringLeer(Artikel.Meldeschlüssel) Then
            UpdateSQL = UpdateSQL & "Meldeschlüssel='" & Replace(Artikel.Meldeschlüssel, "'", "''") & "',"
        End If

        If Not UtilStrings.StringLeer(Artikel.BestellNr) Then
            UpdateSQL = UpdateSQL & "BestellNr='" & Replace(Artikel.BestellNr, "'", "''") & "',"
        End If
        'LastUpdate---------------------------------------
        UpdateSQL = UpdateSQL & "LetzterEintrag=GetDate(),"

        ' EK is written only when positive, passed through SetNachkomma with 2 places.
        If Artikel.EKNetto > 0 Then
            UpdateSQL = UpdateSQL & "EK=" & Replace(Str(SetNachkomma(Artikel.EKNetto, 2)), ",", ".") & ","
        End If

        ' Hauptlieferant=1 is written only while the article has no main supplier, so at most the
        ' first requesting supplier gets it. It is never reset to 0 here.
        If OhneHauptlieferant And HauptlieferantSetzen Then
            UpdateSQL = UpdateSQL & "Hauptlieferant=1,"
        End If

        SelCom.Connection = objActiveConnection
        SelCom.CommandType = CommandType.Text
        SelCom.CommandText = Left(UpdateSQL, Len(UpdateSQL) - 1) & " WHERE Artikelident=" & CStr(ArtikelIdent) & " AND LieferantNr=" & CStr(LieferantNr)
        SelCom.ExecuteNonQuery()

    End Sub
End Module
