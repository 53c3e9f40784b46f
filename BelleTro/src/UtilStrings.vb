''' <summary>
''' Provides string helpers for turning arbitrary text into usable file or directory names, reading
''' a whole text file, and splitting a line into words. Word splitting relies on Satzzeichen, which
''' treats every character other than ASCII letters, digits and German umlauts or ß as a separator.
''' </summary>
Module UtilStrings

    Private Const ForbiddenDirChars As String = "\/:*?""<>|" ' Zeichen für Directory-names
    Private Const ReplaceForbiddenDirChars As String = "__________"
    Public Function MakeValidFileName(ByVal strFilename As String) As String
        MakeValidFileName = MakeValidDirName(strFilename)
    End Function
    ''' <summary>
    ''' Each of the nine characters not allowed in Windows path names is replaced by an underscore,
    ''' so "a:b?c" becomes "a_b_c". Only the first nine underscores of the replacement constant are
    ''' used.
    ''' </summary>
    Public Function MakeValidDirName(ByVal strDir As String) As String
        Dim i As Integer
        Dim strTmpDir As String
        strTmpDir = strDir
        For i = 1 To Len(ForbiddenDirChars)
            strTmpDir = Replace(strTmpDir, Mid$(ForbiddenDirChars, i, 1), Mid$(ReplaceForbiddenDirChars, i, 1))
        Next
        MakeValidDirName = strTmpDir
    End Function

    Public Function FileToString(ByVal strFileName As String) As String
        ' Datei einlesen...
        Dim FS As System.IO.FileStream = Nothing
        ' Any failure, such as a missing file or denied access, yields an empty string instead of
        ' an exception.
        Try
            FS = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim m_SR As New System.IO.StreamReader(FS)
            FileToString = m_SR.ReadToEnd()
            m_SR.Close()
            FS.Close()
        Catch e As Exception
            FileToString = ""
            Exit Function
        Finally
            ' The file is released also when reading it fails.
            If FS IsNot Nothing Then FS.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns True for a string made only of spaces. VB's Trim turns Nothing into "", so Nothing
    ''' also counts as empty.
    ''' </summary>
    Public Function StringLeer(ByVal st As String) As Boolean
        StringLeer = Trim(st) = ""
    End Function
    Public Function GetNextWord(ByVal AZeile As String) As String
        ' nächstes Wort isolieren, Leerzeichen rechts abtrennen
        Dim WorkungsString As String
        Dim PosStart As Integer
        Dim PosEnd As Integer

        WorkungsString = Trim(AZeile)

        If Len(WorkungsString) > 0 Then
            PosStart = 1
            PosEnd = 1
            ' Skips leading separators but stops at the last character. Example: ",Hallo Welt"
            ' starts the word at position 2, the end scan stops at the space at 7, and the result
            ' is "Hallo".
            Do While (Satzzeichen(Mid(WorkungsString, PosStart, 1))) And (PosStart < Len(WorkungsString))
                PosStart = PosStart + 1
            Loop
            PosEnd = PosStart
            ' VB's And evaluates both sides, so at PosEnd = length + 1 Satzzeichen receives ""
            ' from Mid. Its error handler returns False there, and the length test then ends the
            ' loop.
            Do While (Not (Satzzeichen(Mid(WorkungsString, PosEnd, 1)))) And (PosEnd <= Len(WorkungsString))
                PosEnd = PosEnd + 1
            Loop
            GetNextWord = Mid(WorkungsString, PosStart, PosEnd - PosStart)
        Else
            GetNextWord = ""
        End If
    End Function
    Public Function Satzzeichen(ByVal ch As String) As Boolean
        On Error GoTo fehler
        Dim ascc As Integer
        ascc = Asc(ch)
        ' Separators are ASCII codes below "0", between "9" and "A", between "Z" and "a", and
        ' above "z", except the umlauts and ß.
        Satzzeichen = ((ascc < 48) Or ((ascc >= 58) And (ascc <= 64)) Or ((ascc >= 91) And (ascc <= 96)) Or (ascc >= 123)) And (InStr("äöüÄÖÜß", ch) = 0)
        Exit Function
fehler:
        Satzzeichen = False
    End Function
End Module
