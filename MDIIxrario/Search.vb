' Searches for where a name is declared, first in the text box being edited and then in every file
' below a root folder, stopping at the first hit. The constructor builds one regex from a fixed
' declaration prefix plus the search text, runs the search and leaves the result in the public
' fields. Lines are matched in lower case, but the reported word is cut from the original line so
' it keeps its casing.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Public Class WortEintrag
    Public Wort As String
    Public Anzahl As Integer
End Class
Public Class SearchClass
    ''' <summary>
    ''' From the line start: a run of words whose last word is not a keyword such as if, while or
    ''' lin (negative lookbehind), whitespace, then any comma-terminated names with optional [n]
    ''' indices. In "decl int a, b[3], myvar" the search text is then matched at myvar.
    ''' </summary>
    Private Const mKrlRegexString As String = "(^(\w+\s+)*(\w+\s+)*\w+(?<!ext|until|else|and|or|case|switch|if|not|then|default|while|for|when|do|return|ptp|lin))\s+(\w*(\[\d*\])*,\s*)*"
    Private mTextBox As BaseTextBox
    Private mSearchRegex As Regex
    Private mSearchRegexString As String = ""
    Private mWortListe As New List(Of WortEintrag)
    Private mRoot As String

    Public mResPath As String
    ''' <summary>
    ''' mResNr and mLineNo stay -1 until a hit sets them.
    ''' </summary>
    Public mResNr As Integer = -1
    Public mLineNo As Integer = -1
    Public mResWord As String
    Public mSuccess As Boolean = False
    Public mSearchText As String = ""

    ''' <summary>
    ''' A hit in the text box sets mLineNo, and then mResNr is reset to -1, so mResNr keeps its
    ''' count only for hits found in files.
    ''' </summary>
    Public Sub New(ByVal aTextBox As BaseTextBox, ByVal aRoot As String, ByVal aSearchText As String)
        mTextBox = aTextBox
        mSearchRegexString = mKrlRegexString
        mRoot = aRoot
        mSearchText = aSearchText
        createRegex(aSearchText.ToLower)
        mSuccess = SearchAll()
        If mLineNo <> -1 Then
            mResNr = -1
        End If
    End Sub
    ''' <summary>
    ''' Prefixes each character listed in Globals.mSatzzeichen with a backslash. The appended (\W|$)
    ''' requires a non-word character or the line end after the name, so "foo" does not match "decl
    ''' int foobar".
    ''' </summary>
    Private Function createRegex(ByVal aSearchText As String) As String
        For Zeichen As Integer = 0 To aSearchText.Length - 1
            If Globals.mSatzzeichen.Contains(aSearchText(Zeichen)) Then
                mSearchRegexString += "\"
            End If
            mSearchRegexString += aSearchText(Zeichen)
        Next
        mSearchRegexString += "(\W|$)"
        mSearchRegex = New Regex(mSearchRegexString)
        Return mSearchRegexString
    End Function
    Private Function searchHere() As Boolean
        mWortListe.Clear()
        Dim ThisFilename As String = mTextBox.mFilename
        Dim lines As String() = mTextBox.Lines
        ' Scans from the caret line up to the first line, so the nearest declaration above the
        ' caret wins.
        For i As Integer = mTextBox.getCurLineNo To 0 Step -1
            If inTextSuchen(ThisFilename, lines(i)) Then
                mLineNo = i
                Return True
            End If
        Next
        ' Fallback: the first line anywhere in the text with def, whitespace and the search text.
        ' No boundary follows the name, so def foobar also matches a search for foo.
        Dim defparams As Regex
        defparams = New Regex("def\s+" + Regex.Escape(mSearchText.ToLower))
        For i As Integer = 0 To lines.Length - 1
            Dim actLine As String = lines(i).ToLower
            Dim match As Match = defparams.Match(actLine, 0)
            If match.Success Then
                ' IndexOf from match.Index finds the match at that same index, and the text is
                ' then cut from the original-case line.
                Dim ind As Integer = actLine.IndexOf(match.Value, match.Index)
                Dim j As String = lines(i).Substring(ind, match.Length)
                mResPath = ThisFilename
                mResNr = getFindCounter(j)
                mResWord = j
                mLineNo = i
                Return True
            End If
        Next
        Return False
    End Function
    Private Function SearchAll() As Boolean
        If searchHere() Then
            Return True
        End If
        ' Subfolders are listed before the root is appended, so files directly in the root are
        ' searched last.
        Dim SearchPaths As New List(Of String)
        GetAllFolders(mRoot, SearchPaths)
        SearchPaths.Add(mRoot)
        For i As Integer = 0 To SearchPaths.Count - 1
            If inPfadSuchen(SearchPaths(i)) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds a folder's direct children before recursing into each one. Any exception, such as a
    ''' folder that can't be listed, silently ends the scan of that branch.
    ''' </summary>
    Private Sub GetAllFolders(ByVal aPath As String, ByRef FolderArray As List(Of String))
        Try
            Dim LocalFolder As String()
            Dim i As Integer
            LocalFolder = Directory.GetDirectories(aPath)
            For i = 0 To UBound(LocalFolder)
                FolderArray.Add(LocalFolder(i).ToString)
            Next
            For i = 0 To UBound(LocalFolder)
                GetAllFolders(LocalFolder(i), FolderArray)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Function inPfadSuchen(ByVal aPath As String) As Boolean
        Dim mDirectory As DirectoryInfo
        Dim mFiles As FileInfo()
        mDirectory = New DirectoryInfo(aPath)
        ' A folder whose attributes read as -1 is skipped; if listing its files fails, the
        ' function returns False.
        If mDirectory.Attributes <> -1 Then
            Try
                mFiles = mDirectory.GetFiles
            Catch ex As Exception
                Exit Function
            End Try

            For Each mFile As FileInfo In mFiles
                ' The word list restarts for each file, so counters apply per file.
                mWortListe.Clear()
                If selectSearchMethod(mFile.FullName) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    Private Function selectSearchMethod(ByVal aFilename As String) As Boolean
        ' Every file, whatever its extension, is searched as text.
        Return inKrlSuchen(aFilename)
    End Function
    ''' <summary>
    ''' Reads with the system default encoding and returns at the first matching line after closing
    ''' both streams. Any failure while opening or reading shows a message box and counts as no
    ''' match.
    ''' </summary>
    Public Function inKrlSuchen(ByVal aFilename As String) As Boolean
        Dim StreamReader As StreamReader
        Dim FileStream As FileStream
        Dim lineNo As Integer = 0
        Try
            Dim CurLine As String
            FileStream = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            StreamReader = New StreamReader(FileStream, Encoding.Default)
            Do While StreamReader.Peek <> -1
                CurLine = StreamReader.ReadLine
                If inTextSuchen(aFilename, CurLine) Then
                    StreamReader.Close()
                    FileStream.Close()
                    Return True
                End If
            Loop
            StreamReader.Close()
            FileStream.Close()
        Catch ex As Exception
            MsgBox("Ungültiger Dateipfad")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only the first match in the trimmed, lowercased line is tested. Without one, iline jumps to
    ''' the end and the loop ends after one pass. The hit is cut at the same index from the trimmed
    ''' original line.
    ''' </summary>
    Public Function inTextSuchen(ByVal aFileName As String, ByVal aLine As String) As Boolean
        Dim iline As Integer = 0
        Dim lineuP As String = aLine.Trim
        Dim line As String = aLine.Trim.ToLower
        Do While iline <= line.Length - 1
            Dim match As Match = mSearchRegex.Match(line, iline)
            If match.Success Then
                iline = match.Index + match.Length
                Dim ind As Integer = line.IndexOf(match.Value, match.Index)
                Dim j As String = lineuP.Substring(ind, match.Length)
                mResPath = aFileName
                mResNr = getFindCounter(j)
                mResWord = j
                Return True
            End If
            iline = line.Length
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Returns how often this exact text has been reported since the list was last cleared,
    ''' starting at 1; the comparison is case-sensitive.
    ''' </summary>
    Private Function getFindCounter(ByVal aWort As String) As Integer
        For Each a As WortEintrag In mWortListe
            If aWort = a.Wort Then
                a.Anzahl += 1
                Return a.Anzahl
            End If
        Next
        Dim neu As New WortEintrag
        neu.Wort = aWort
        neu.Anzahl = 1
        mWortListe.Add(neu)
        Return neu.Anzahl
    End Function
End Class
