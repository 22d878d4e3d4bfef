' Looks up a search term as a documentation entry or as a definition in code text. The constructor
' does all the work. A case-insensitive exact match in MDIParent1.mAbbDefs opens a PDF at the
' entry's page. Otherwise createRegex builds mSearchRegex and SearchAll searches the text box and
' then the files below mRoot. Each check goes through inTextSuchen, which stores a hit in the mRes
' fields, and getFindCounter numbers repeated hits through mWortListe. mSearchRegex is set only by
' createRegex, so no search method may run before it.
Imports System.Text.RegularExpressions

Public Class SearchClassAbb
    Private mTextBox As BaseTextBox
    Private mSearchRegex As Regex
    ''' <summary>
    ''' Pattern prefix whose group is left open here; createRegex closes it and appends the escaped
    ''' term. The lookbehind rejects a match with a '!' anywhere earlier on the line. The
    ''' alternatives require a keyword before the term: for example "pers " plus one non-space word
    ''' and a space, "proc ", "record ", or name followed by a double quote.
    ''' </summary>
    Private mAbbRegexString As String = "(?<!\!.*)(const \S+ |pers \S+ |var \S+ |aliasio \S+ |func \S+ |alias \S+ |proc |record |name """
    Private mWortListe As New List(Of WortEintrag)
    Private mRoot As String
    ''' <summary>
    ''' Filled by the last successful inTextSuchen call: the file name, the running hit number for
    ''' that exact text, and the matched text in its original case.
    ''' </summary>
    Public mResPath As String
    Public mResNr As String
    Public mResWord As String

    ''' <summary>
    ''' Relative file paths that are appended to the VWAbbDokuPath setting, chosen by the group of
    ''' the matched entry.
    ''' </summary>
    Private mVwDokuBolzen As String = "\Bolzen\2016-10-27 PS_ROB-ABB_BZ.pdf"
    Private mVwDokuClinchenPneum As String = "\Clinchen Pneum\2016-10-27 PS_ROB-ABB_CZ-Pneum.pdf"
    Private mVwDokuClinchenServo As String = "\Clinchen Servo\2016-07-21 PS_ROB-ABB_CZ-Servo.pdf"
    Private mVwDokuFlowDrillSchrauben As String = "\FlowDrill-Schrauben\2016-10-27 PS_ROB-ABB_FD.pdf"
    Private mVwDokuGreifer As String = "\Greifer\2016-12-12 PS_ROB-ABB_Handling.pdf"
    Private mVwDokuGrundlagen As String = "\Grundlagen\2016-12-12 PS_ROB-ABB_Grundlagen.pdf"
    Private mVwDokuKamerasystem As String = "\Kamerasystem\2016-10-27 PS_ROB-ABB_KG.pdf"
    Private mVwDokuKleben As String = "\Kleben\2016-10-27 PS_ROB-ABB_KL.pdf"
    Private mVwDokuLaserloeten As String = "\Laserlöten\2016-10-27 PS_ROB-ABB_LL.pdf"
    Private mVwDokuNieten As String = "\Nieten\2016-10-27 PS_ROB-ABB_NZ-Servo.pdf"
    Private mVwDokuRollfalzen As String = "\Rollfalzen\2016-07-12 PS_ROB-ABB_Rollfalzen.pdf"
    Private mVwDokuWerkzeugwechsel As String = "\Werkzeugwechsel\2016-10-27 PS_ROB-ABB_DS.pdf"
    Private mVwDokuWpsmitEmz As String = "\WPS mit EMZ\2016-11-07 PS_ROB-ABB_WPS_KE.pdf"

    ''' <summary>
    ''' Outcome of the constructor; it stays none when neither a documentation entry nor a text
    ''' match was found.
    ''' </summary>
    Public mSuccess As defresult = defresult.none

    Private Declare Function BringWindowToTop Lib "user32" Alias "BringWindowToTop" (ByVal hwnd As Long) As Long


    Public Sub New(ByVal aTextBox As BaseTextBox, ByVal aRoot As String, ByVal aSearchText As String)
        Dim abbdefPara As String

        mTextBox = aTextBox
        mRoot = aRoot

        Dim abbdefPath As String = Globals.mMDIParent.mSettings.VWAbbDokuPath
        Dim abbdefProg As String = "AcroRd32.exe"

        mTextBox.mMainForm.mStructTypes.Clear()
        Dim abbdefClass As AbbDefClass = searchInAbbDefs(aSearchText)

        If Not abbdefClass Is Nothing Then
            ' Group "abbdef" replaces the base path with the AbbDokuPath setting as it is. A group
            ' that is not listed leaves abbdefPath as the bare VWAbbDokuPath value.
            Select Case abbdefClass.mGroup
                Case "abbdef"
                    abbdefPath = Globals.mMDIParent.mSettings.AbbDokuPath
                Case "Grundlagen"
                    abbdefPath = abbdefPath & mVwDokuGrundlagen
                Case "Bolzen"
                    abbdefPath = abbdefPath & mVwDokuBolzen
                Case "ClinchenPneum"
                    abbdefPath = abbdefPath & mVwDokuClinchenPneum
                Case "Clinchen"
                    abbdefPath = abbdefPath & mVwDokuClinchenServo
                Case "FlowDrill"
                    abbdefPath = abbdefPath & mVwDokuFlowDrillSchrauben
                Case "Handling"
                    abbdefPath = abbdefPath & mVwDokuGreifer
                Case "Kamera"
                    abbdefPath = abbdefPath & mVwDokuKamerasystem
                Case "Kleben"
                    abbdefPath = abbdefPath & mVwDokuKleben
                Case "Löten"
                    abbdefPath = abbdefPath & mVwDokuLaserloeten
                Case "Nieten"
                    abbdefPath = abbdefPath & mVwDokuNieten
                Case "Rollfalzen"
                    abbdefPath = abbdefPath & mVwDokuRollfalzen
                Case "Docking"
                    abbdefPath = abbdefPath & mVwDokuWerkzeugwechsel
                Case "WPS"
                    abbdefPath = abbdefPath & mVwDokuWpsmitEmz
            End Select

            ' For example, page 12 and path D:\doc\x.pdf give /A "page=12" "D:\doc\x.pdf". The
            ' quotes keep a path with spaces together as one argument.
            abbdefPara = "/A ""page=" & abbdefClass.mPage & """ """ & abbdefPath & """"

            Process.Start(abbdefProg, abbdefPara)
            mSuccess = defresult.abbreference
        Else
            ' Lowercased because inTextSuchen matches against lowercased lines and the regex is
            ' built without IgnoreCase.
            createRegex(aSearchText.ToLower)
            mSuccess = SearchAll()
        End If
    End Sub

    ''' <summary>
    ''' Each character of the term that appears in Globals.mSatzzeichen gets a backslash so it
    ''' matches literally. The trailing (\W|\b) makes the term end at a non-word character or a word
    ''' boundary. For example, the term "tool1" gives a pattern ending in name ")tool1(\W|\b).
    ''' </summary>
    Private Function createRegex(ByVal aSearchText As String) As String
        mAbbRegexString &= ")"

        'Searchtext begrenzen durch \n \s \b @ = ; , \ ^°'{(´`}) +*~# . <>| -
        'Zeichenweise zerlegen und wenn Sonderzeichen erscheinen, einen \ davor setzen.


        For i As Integer = 0 To (aSearchText.Length - 1)
            If Globals.mSatzzeichen.Contains(aSearchText.Chars(i)) Then
                mAbbRegexString &= "\"
            End If
            mAbbRegexString &= aSearchText.Chars(i)
        Next

        mAbbRegexString &= "(\W|\b)"

        mSearchRegex = New Regex(mAbbRegexString)
        Return mAbbRegexString
    End Function

    ''' <summary>
    ''' Compares the whole lowercased term with each entry's lowercased mText. The first equal entry
    ''' wins, and Nothing sends the constructor to the text search.
    ''' </summary>
    Private Function searchInAbbDefs(ByVal aSearchText As String) As AbbDefClass
        Dim st As String = aSearchText.ToLower
        For Each abbdefClass As AbbDefClass In MDIParent1.mAbbDefs
            If st = abbdefClass.mText.ToLower Then
                Return abbdefClass
            End If
        Next
        Return Nothing
    End Function

    Private Function searchLocal() As Boolean
        Dim filename As String = mTextBox.mFilename.ToLower

        mWortListe.Clear()

        'nur bis zum Fundort
        Dim hatFund As Boolean = False
        Dim letzteZeile As Integer = mTextBox.GetLineFromCharIndex(mTextBox.SelectionStart)
        Dim zeilen() As String = mTextBox.Lines
        For i As Integer = 0 To letzteZeile
            If inTextSuchen(filename, zeilen(i)) Then
                hatFund = True
            End If
        Next

        Return hatFund
    End Function

    ''' <summary>
    ''' Reached only when nothing matched up to the caret, so the first hit here lies below the
    ''' caret. It returns at that hit, so mResNr stays 1.
    ''' </summary>
    Private Function searchHere() As Boolean
        mWortListe.Clear()

        Dim filename As String = mTextBox.mFilename.ToLower

        For Each Linie As String In mTextBox.Lines
            If inTextSuchen(filename, Linie) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The first folder with a hit ends the search, and mRoot is searched last. Every hit reports
    ''' local; none is returned only after all folders fail.
    ''' </summary>
    Private Function SearchAll() As defresult

        If searchLocal() Then
            Return defresult.local
        ElseIf searchHere() Then
            Return defresult.local
        Else
            Dim foldern As New List(Of String)
            GetAllFolders(mRoot, foldern)

            foldern.Add(mRoot) 'an der letzten Stelle das Quellverzeichnis
            For i As Integer = 0 To foldern.Count - 1
                If inPfadSuchen(foldern(i)) Then
                    Return defresult.local
                End If
            Next
            Return defresult.none
        End If

    End Function

    ''' <summary>
    ''' Appends all direct subfolders before descending into each one. An exception, such as a
    ''' denied folder, quietly ends that call but keeps what was already added. An empty folder
    ''' gives UBound -1, which skips both loops.
    ''' </summary>
    Private Sub GetAllFolders(ByVal aPath As String, ByRef FolderArray As List(Of String))
        Dim currentFolders() As String
        Try
            currentFolders = System.IO.Directory.GetDirectories(aPath)
            For i As Integer = 0 To UBound(currentFolders)
                FolderArray.Add(currentFolders(i).ToString)
            Next i
            For i As Integer = 0 To UBound(currentFolders)
                GetAllFolders(currentFolders(i), FolderArray)
            Next i
        Catch ex As Exception
        End Try
    End Sub

    Public Function inPfadSuchen(ByVal aPath As String) As Boolean
        Dim d As New System.IO.DirectoryInfo(aPath)

        Dim attributes As Integer = d.Attributes
        'return false if dir is invalid
        If (attributes = -1) Then
            Return False
        End If

        ' query a list of all the files in the directory specified by 
        ' the DirectoryInfo object
        Dim ary() As System.IO.FileInfo ' fill this array with the FileInfo objects that will represent the files in the foler specified

        Try
            ary = d.GetFiles() ' will contain all the file names as Systems.IO.FileInfo objects from FileInfo class
        Catch ex As Exception
            Return False
        End Try

        ' loops through all the files and searches each of them
        For Each file As System.IO.FileInfo In ary

            ' Cleared for each file, and inCommonTextsSuchen stops at a file's first hit, so
            ' mResNr is always 1 for hits found in folders.
            mWortListe.Clear()
            If selectSearchMethod(file.FullName) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Function selectSearchMethod(ByVal aFilename As String) As Boolean
        Dim suchEndung As Boolean = False
        ' Only these extensions are searched; any other file returns False.
        Dim endung As String = IO.Path.GetExtension(aFilename).ToLower
        Select Case endung
            Case ".mod"
                suchEndung = inCommonTextsSuchen(aFilename)
            Case ".sys"
                suchEndung = inCommonTextsSuchen(aFilename)
            Case ".cfg"
                suchEndung = inCommonTextsSuchen(aFilename)
            Case ".txt"
                suchEndung = inCommonTextsSuchen(aFilename)
            Case ".xml"
                suchEndung = inCommonTextsSuchen(aFilename)
        End Select
        Return suchEndung
    End Function

    ''' <summary>
    ''' Reads the file in the system default code page and returns at the first line that
    ''' inTextSuchen accepts. A file that cannot be opened or read shows a message box and returns
    ''' False, so the folder search moves on to the next file.
    ''' </summary>
    Public Function inCommonTextsSuchen(ByVal aFilename As String) As Boolean
        Dim line As String
        Dim row As Integer = 0

        Try
            Dim file As New System.IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(file, System.Text.Encoding.Default)
            While sr.Peek <> -1
                line = sr.ReadLine
                If inTextSuchen(aFilename, line) Then
                    sr.Close()
                    file.Close()
                    Return True
                End If
            End While
            sr.Close()
            file.Close()
        Catch ex As Exception
            MsgBox("Ungültiger Dateipfad")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Matches the trimmed, lowercased line, then cuts the same span from the trimmed original so
    ''' mResWord keeps its case. For example, "  PERS num Count:=0;" with the term "count" matches
    ''' at index 0 with length 15. mResWord is then "PERS num Count:", including the keyword and the
    ''' closing character. Only the first match in a line is used.
    ''' </summary>
    Public Function inTextSuchen(ByVal aFileName As String, ByVal aLine As String) As Boolean
        Dim startPos As Integer = 0
        Dim lineTrimmed As String = aLine.Trim
        Dim lineTrimmedLower As String = aLine.Trim.ToLower

        While startPos <= lineTrimmedLower.Length - 1
            Dim m As Match = mSearchRegex.Match(lineTrimmedLower, startPos)

            If m.Success Then
                startPos = m.Index + m.Length
                Dim posInOrigin As Integer = lineTrimmedLower.IndexOf(m.Value, m.Index)

                Dim foundText As String = lineTrimmed.Substring(posInOrigin, m.Length)

                mResPath = aFileName
                mResNr = getFindCounter(foundText)
                mResWord = foundText
                Return True
            Else
                Exit While
            End If
        End While
        Return False
    End Function

    ''' <summary>
    ''' Compares the exact found text, case-sensitively, and counts it since mWortListe was last
    ''' cleared: it increments an existing entry or adds a new one at 1.
    ''' </summary>
    Private Function getFindCounter(ByVal aWort As String) As Integer
        For Each eintrag As WortEintrag In mWortListe
            If aWort = eintrag.Wort Then
                eintrag.Anzahl += 1
                Return eintrag.Anzahl
            End If
        Next

        Dim neu As New WortEintrag()
        neu.Wort = aWort
        neu.Anzahl = 1
        mWortListe.Add(neu)
        Return neu.Anzahl
    End Function

    ''' <summary>
    ''' local means a text hit is stored in the mRes fields; abbreference means a documentation page
    ''' was opened.
    ''' </summary>
    Public Enum defresult
        local
        abbreference
        none
    End Enum
End Class
