' Scans a folder tree of robot program files and, depending on the requested action, does one of
' these: collects IO, UP and macro references; exports taught points with their user parameters as
' tab-separated rows; gathers struct type names or global axis declarations; or builds a call tree
' of programs. doSomethingWithAll lists the folders, doSomethingWithPath hands each file to
' doSomethingWithFile, and that method stores the file's type in mFileType before getLinesOfProg
' and the line scanners read it. Reference hits collect in mIoRefList and getReflist turns them
' into text. Point exports append rows to mResult, and struct names and axis lines go into lists
' on the main form. getProgStruct, getProgStructF and getProgStructKrc build SortedList trees of
' StructItem by following call lines recursively, sharing the counter n, the depth field mSubcalls
' and the lists of UPs and macros not yet reached.
Imports System.Text
Imports System.Text.RegularExpressions


Public Class AllScanner
    ''' <summary>
    ''' Selects what doSomethingWithFile does with each file; each value has its own branch in that
    ''' method's Select Case.
    ''' </summary>
    Public Enum ActionTypes
        getIoRefList = 0
        getProcPoints = 1
        getMacroRefList = 2
        getUpRefList = 3
        getStructTypesKrl = 4
        getStructTypesAbb = 5
        getGlobalAxPos = 6
    End Enum

    ''' <summary>
    ''' The numeric values line up with the literal cases 0, 1 and 2 that getFileProcPoints and
    ''' getFileProcPointsF test on the PunktExportType setting.
    ''' </summary>
    Public Enum ExportTypes
        byComment = 0
        byMakro = 1
        byUser = 2
    End Enum

    ''' <summary>
    ''' One reference found in a line: typ is the run of type letters that starts it (such as "bin",
    ''' "E" or "DO") and n is the number after it.
    ''' </summary>
    Public Structure IoType
        Public typ As String
        Public n As Integer
    End Structure

    ''' <summary>
    ''' Values read after P1= to P6= on a parameter line; a key that is absent leaves its field
    ''' Nothing, which joins an export row as empty text.
    ''' </summary>
    Public Structure UserParas
        Public p1 As String
        Public p2 As String
        Public p3 As String
        Public p4 As String
        Public p5 As String
        Public p6 As String
    End Structure

    ''' <summary>
    ''' mName is the file as its folder spells it (see Globals.findFileName). subItems holds child
    ''' calls keyed by the shared counter n, which keeps them in call order.
    ''' </summary>
    Public Class StructItem
        Public mName As String
        Public nLines As Integer
        Public subItems As SortedList
        Public Sub New(ByVal aName As String)
            subItems = New SortedList
            mName = Globals.findFileName(aName)
        End Sub
    End Class

    ''' <summary>
    ''' One IoRef per distinct type string, in the order the types are first found;
    ''' addToGlobalLangtextList fills it and getReflist reads it.
    ''' </summary>
    Public mIoRefList As New List(Of IoRef)
    ''' <summary>
    ''' One reference number with the tab-separated names of the files that use it; the
    ''' constructor's String argument is converted by VB into the Integer field.
    ''' </summary>
    Public Class IoList
        Public mIoNo As Integer
        Public mIoFiles As String
        Public Sub New(ByVal aIoNo As String)
            mIoNo = aIoNo
        End Sub
    End Class

    ''' <summary>
    ''' All numbers found for one type string; mIos maps the Integer number to its IoList, so
    ''' getReflist lists them in ascending number order.
    ''' </summary>
    Public Class IoRef
        Public mIos As SortedList
        Public mType As String
        Public Sub New(ByVal aType As String)
            mIos = New SortedList
            mType = aType
        End Sub
    End Class

    ''' <summary>
    ''' Digits that may form a reference number; zeichen is the set of letters a reference type may
    ''' consist of, and the scanners read a type as the longest run of these letters.
    ''' </summary>
    Private ziffern As String = "0123456789"
    Private zeichen As String = "ADEFGIKPROMTSUabinpt"
    ''' <summary>
    ''' Column separator for every export row written to mResult.
    ''' </summary>
    Private trenz As String = ControlChars.Tab

    ''' <summary>
    ''' Reference patterns for files other than FProg. Several alternatives begin with a space, so
    ''' the match index can point at that space; the scanners then step forward to the first letter
    ''' from zeichen before reading the type.
    ''' </summary>
    Private mrxIo As New Regex(" i\d+| bin\d+| t\d+| ana\d+| anain\d+| binin\d+| p\d+| ana_vprop\d+| ana_offs\d+|E\d+|A\d+|M\d+|F\d+|T\d+|S\d+")
    ''' <summary>
    ''' Reference patterns for FProg files, where the number may follow a '[' as in DO[5; getNextIoF
    ''' steps over that bracket.
    ''' </summary>
    Private mrxIoF As New Regex("DO\[\d+|DI\[\d+|M\[\d+|F\[\d+|AI\[\d+|AO\[\d+|GO\[\d+|GI\[\d+|MAKRO\d+|UP\d+")
    Private mrxMakro As New Regex("SPSMAKRO\d+")
    Private mrxMakroF As New Regex("MAKRO\d+")
    Private mrxUp As New Regex("UP\d+")
    ''' <summary>
    ''' Call tokens in KRC lines; each lookbehind rejects a token that has "--" anywhere before it
    ''' on the same line.
    ''' </summary>
    Private rxCall As New Regex("((?<!--.*)SPSMAKRO\d+|(?<!--.*)UP\d+)")
    ''' <summary>
    ''' Call lines in FProg files; a CALL preceded on the line by ':' and then '!' is a comment and
    ''' does not match.
    ''' </summary>
    Private rxCallF As New Regex("(?<!\:\s*\!.*)CALL UP|(?<!\:\s*\!.*)CALL MAKRO")
    ''' <summary>
    ''' Case-sensitive; the whole declaration line is stored as it is, not a parsed value.
    ''' </summary>
    Private rxAxPos As New Regex("DECL GLOBAL (E6AXIS|E6POS)")
    ''' <summary>
    ''' Pattern that getNextIO and getNextIoF search with; every caller assigns it before scanning,
    ''' because the helpers only read it.
    ''' </summary>
    Private mrxFind As Regex
    ''' <summary>
    ''' Folgen, UPs and macros found on disk; the call-tree walks remove each entry they reach, and
    ''' the entries left over become top-level nodes of the tree.
    ''' </summary>
    Private malleFolgen As New List(Of String)
    Private malleUps As New List(Of String)
    Private malleMakros As New List(Of String)
    ''' <summary>
    ''' Struct items reached by getSubCalls, kept unique by case-insensitive name through
    ''' addReadyStructItem.
    ''' </summary>
    Private mReadyStructItems As New List(Of StructItem)
    ''' <summary>
    ''' Current nesting depth for getSubCalls, getSubCallsF and getSubCallsKrc; getProgStruct resets
    ''' it for each released Folge.
    ''' </summary>
    Private mSubcalls As Integer = 0
    ''' <summary>
    ''' Folder part placed between mUnzippedPath and a called .ls name; getProgStructF changes it to
    ''' "\english\" when that folder exists, so getSubCallsF builds correct paths only after that
    ''' call.
    ''' </summary>
    Private mEnglishfolder As String = "\"

    ''' <summary>
    ''' Type of the file being processed; doSomethingWithFile and the getSubCalls variants set it,
    ''' and getLinesOfProg, getIosOfLine, getUpsOfLine and getMakrosOfLine branch on it.
    ''' </summary>
    Private mFileType As FileTypes
    ''' <summary>
    ''' Loaded by LoadFolge and read by copyPointsByComment, copyPointsByMakro and copyPointsByUser,
    ''' together with mSrcUnit and mDatFile.
    ''' </summary>
    Private mFolgeUnit As FolgeUnit
    Private mSrcUnit As SrcUnit
    Private mDatFilename As String
    Private mDatFile As DatFile
    ''' <summary>
    ''' Export text built by the copyPoints methods, one tab-separated row per exported point, each
    ''' ended by a newline; nothing here clears it between files.
    ''' </summary>
    Public mResult As String
    Private mMainForm As MainFormExt
    ''' <summary>
    ''' FProg program loaded by getFileProcPointsF and read by copyPointsByCommentF,
    ''' copyPointsByMakroF and copyPointsByUserF.
    ''' </summary>
    Private mProgUnit As ProgUnit

    ''' <summary>
    ''' Without a main form getLangtext returns empty text, while the struct, axis and call-tree
    ''' methods read mMainForm and need the other constructor.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm
    End Sub

    ''' <summary>
    ''' The first item with a given name is kept and later items with the same name, in any letter
    ''' case, are dropped.
    ''' </summary>
    Private Sub addReadyStructItem(ByVal aSubItem As StructItem)
        For Each xSubitem As StructItem In mReadyStructItems
            If aSubItem.mName.ToUpper = xSubitem.mName.ToUpper Then
                Exit Sub
            End If
        Next

        mReadyStructItems.Add(aSubItem)
    End Sub

    ''' <summary>
    ''' Adds all direct subfolders of aPath first and then recurses into each, so siblings sit
    ''' together ahead of the deeper levels of the first child. An exception, for example on a
    ''' folder that cannot be read, ends only that branch and keeps what was already added.
    ''' </summary>
    Private Sub GetAllFolders(ByVal aPath As String, ByRef FolderArray As List(Of String))
        Try
            'Loop through the child directories and call this function again.
            Dim iDir As String() = System.IO.Directory.GetDirectories(aPath)
            'Loop through the number of directories
            For i = 0 To UBound(iDir)
                FolderArray.Add(iDir(i).ToString)
            Next
            For i = 0 To UBound(iDir)
                'Call this self-same function again.
                GetAllFolders(iDir(i), FolderArray)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ioString is the tab-separated list of file names for one reference. The duplicate test is a
    ''' substring test, so a name already contained in the list text is not added a second time.
    ''' </summary>
    Private Sub addFilenameToIo(ByRef ioString As String, ByVal aFilename As String)
        If ioString = "" Then
            ioString = aFilename
        Else
            If ioString.Contains(aFilename) = False Then
                ioString &= ControlChars.Tab & aFilename
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the IoRef whose type string equals aIo.typ exactly, case included, and then
    ''' looks for the number by linear search. A known number only gains the file name; a new number
    ''' gets its own IoList keyed by the number.
    ''' </summary>
    Private Sub addToGlobalLangtextList(ByVal aIo As IoType, ByVal aFilename As String)
        Dim xRefItem As IoRef = Nothing
        Dim xFound As Boolean = False
        For Each xItem In mIoRefList
            If xItem.mType = aIo.typ Then
                xRefItem = xItem
                xFound = True
                Exit For
            End If
        Next

        If xFound = False Then
            xRefItem = New IoRef(aIo.typ)
            mIoRefList.Add(xRefItem)
        End If

        Dim xIoItem As IoList
        Dim myDE As DictionaryEntry
        For Each myDE In xRefItem.mIos
            If DirectCast(myDE.Value, IoList).mIoNo = aIo.n Then
                addFilenameToIo(DirectCast(myDE.Value, IoList).mIoFiles, aFilename)
                Exit Sub
            End If
        Next

        xIoItem = New IoList(aIo.n)
        xIoItem.mIoFiles = aFilename
        xRefItem.mIos.Add(xIoItem.mIoNo, xIoItem)
    End Sub

    ''' <summary>
    ''' Reads the next MAKRO reference at or after pos, searching with mrxMakroF itself rather than
    ''' mrxFind. On a match pos ends on the first character after the digits; with no match pos is
    ''' unchanged and typ stays Nothing, which the callers' test against "" treats as empty.
    ''' </summary>
    Private Function getNextMakroF(ByVal aLine As String, ByRef pos As Integer) As IoType
        Dim xrx As Regex = mrxMakroF
        Dim xIoType As New IoType
        Dim tmpMatch As Match = xrx.Match(aLine, pos)
        If tmpMatch.Success Then
            pos = tmpMatch.Index
            ' The match may start on a character outside zeichen, so advance to the first type
            ' letter.
            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) Then
                    Exit For
                End If
            Next

            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                xIoType.typ &= aLine(pos)
            Next

            ' A '[' between type and number, as in DO[12, is stepped over.
            If aLine(pos) = "[" Then
                pos += 1
            End If

            For pos = pos To aLine.Length - 1
                If ziffern.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                ' Each digit is appended as text and converted back: with n = 1 and the next digit
                ' '2', "1" & "2" gives 12.
                xIoType.n = xIoType.n & aLine(pos)
            Next
        End If

        Return xIoType
    End Function

    ''' <summary>
    ''' Same parsing as getNextMakroF but with the pattern in mrxFind. Example: "DO[12]=ON" searched
    ''' from index 0 gives typ "DO", n 12, and pos on the ']'.
    ''' </summary>
    Private Function getNextIoF(ByVal aLine As String, ByRef pos As Integer) As IoType
        Dim xIoType As New IoType
        Dim tmpMatch As Match = mrxFind.Match(aLine, pos)
        If tmpMatch.Success Then
            pos = tmpMatch.Index
            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) Then
                    Exit For
                End If
            Next

            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                xIoType.typ &= aLine(pos)
            Next

            If aLine(pos) = "[" Then
                pos += 1
            End If

            For pos = pos To aLine.Length - 1
                If ziffern.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                xIoType.n = xIoType.n & aLine(pos)
            Next
        End If

        Return xIoType
    End Function

    ''' <summary>
    ''' Like getNextIoF but without the bracket step, for files other than FProg. Example: "WAIT
    ''' bin7" matches " bin7", the space is skipped, and the result is typ "bin", n 7.
    ''' </summary>
    Private Function getNextIO(ByVal aLine As String, ByRef pos As Integer) As IoType
        Dim xIoType As New IoType
        Dim tmpMatch As Match = mrxFind.Match(aLine, pos)
        If tmpMatch.Success Then
            pos = tmpMatch.Index
            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) Then
                    Exit For
                End If
            Next

            For pos = pos To aLine.Length - 1
                If zeichen.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                xIoType.typ &= aLine(pos)
            Next

            For pos = pos To aLine.Length - 1
                If ziffern.Contains(aLine(pos)) = False Then
                    Exit For
                End If
                xIoType.n = xIoType.n & aLine(pos)
            Next
        End If

        Return xIoType
    End Function

    ''' <summary>
    ''' pos is the For variable and the helpers move it just past each number found, so the loop's
    ''' own step resumes the search one character later. Without a match pos is unchanged and the
    ''' next pass searches again from pos + 1. Each hit with a non-empty type is recorded under
    ''' aFile.Name.
    ''' </summary>
    Public Sub getIosOfLine(ByVal aLine As String, ByVal aFile As IO.FileInfo)
        For pos = 0 To aLine.Length - 1
            Dim xIoType As IoType
            ' The pattern is chosen from mFileType, which the caller must already have set for
            ' this file.
            If mFileType = FileTypes.fileTypeFProg Then
                mrxFind = mrxIoF
                xIoType = getNextIoF(aLine, pos)
            Else
                mrxFind = mrxIo
                xIoType = getNextIO(aLine, pos)
            End If

            ' A failed search leaves typ Nothing, which equals "" in VB string comparison, so
            ' nothing is recorded.
            If xIoType.typ <> "" Then
                addToGlobalLangtextList(xIoType, aFile.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps only the lines strictly between a line starting "/MN" and the next line starting
    ''' "/POS". The /POS test runs before adding and the /MN test after, so neither marker line is
    ''' included. Several such sections are joined in file order.
    ''' </summary>
    Private Function getFProgLines(ByVal aFilename As String) As List(Of String)
        Dim xResult As New List(Of String)
        Dim xLine As String = ""
        Dim xFilestream As IO.FileStream
        Dim xStreamReader As IO.StreamReader
        Dim xAdd As Boolean = False

        ' FileShare.ReadWrite lets the file be read even while another process has it open for
        ' writing.
        xFilestream = New IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        xStreamReader = New IO.StreamReader(xFilestream)

        While xStreamReader.Peek <> -1
            xLine = xStreamReader.ReadLine
            If xLine.StartsWith("/POS") Then
                xAdd = False
            End If

            If xAdd Then
                xResult.Add(xLine)
            End If

            If xLine.StartsWith("/MN") Then
                xAdd = True
            End If
        End While

        xStreamReader.Close()
        xFilestream.Close()

        Return xResult
    End Function

    ''' <summary>
    ''' For each line holding "FOLD" with ";%" after it, keeps the text between the end of the first
    ''' "FOLD" and the first ";%". Example: ";FOLD PTP P1 ;%{PE}" gives " PTP P1 " with its spaces.
    ''' Lines without both markers in that order are dropped.
    ''' </summary>
    Private Function getShortFolgeLines(ByVal aFilename As String) As List(Of String)
        Dim xFilestream As IO.FileStream
        Dim xStreamReader As IO.StreamReader
        Dim xLine As String
        Dim xResult As New List(Of String)

        xFilestream = New IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        xStreamReader = New IO.StreamReader(xFilestream)
        While xStreamReader.Peek <> -1
            xLine = xStreamReader.ReadLine
            Dim start As Integer = xLine.IndexOf("FOLD")
            Dim ende As Integer = xLine.IndexOf(";%")
            If start <> -1 And ende > start Then
                Dim xExtract As String = xLine.Substring(start + 4, ende - start - 4)
                xResult.Add(xExtract)
            End If
        End While

        xStreamReader.Close()
        xFilestream.Close()

        Return xResult
    End Function

    ''' <summary>
    ''' Returns every line unchanged; KRC programs are scanned in full.
    ''' </summary>
    Private Function getShortKrlLines(ByVal aFilename As String) As List(Of String)
        Dim xFilestream As IO.FileStream
        Dim xStreamReader As IO.StreamReader
        Dim xResult As New List(Of String)
        Dim xLine As String = ""
        xFilestream = New IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        xStreamReader = New IO.StreamReader(xFilestream)
        While xStreamReader.Peek <> -1
            xLine = xStreamReader.ReadLine
            xResult.Add(xLine)
        End While

        xStreamReader.Close()
        xFilestream.Close()
        Return xResult
    End Function

    ''' <summary>
    ''' Parses the file into SrcUnitKrc units and makes one short line per unit. Units starting with
    ''' '&amp;' are skipped, units matching %MKUKATP become a motion row from
    ''' MovUnitKrc.getShortMovRow, and others give their text after ";FOLD" or their trimmed start
    ''' line. An exception ends parsing and returns the lines made so far.
    ''' </summary>
    Private Function getShortKrcLines(ByVal aFilename As String) As List(Of String)
        Dim xResult As New List(Of String)
        Dim xrxMKUKATP As New Regex("%MKUKATP")
        Dim xRowNr As Integer = 0

        Try
            Dim xSrcKrc As New SrcUnitKrc(aFilename, aFilename)
            For Each xSrcunit As SrcUnitKrc In xSrcKrc.mSrcUnits
                If xSrcunit.mStartLine.Trim.StartsWith("&") Then Continue For
                If xrxMKUKATP.IsMatch(xSrcunit.mStartLine) Then
                    Dim xMov As New MovUnitKrc(xSrcunit, Nothing)
                    xResult.Add(xMov.getShortMovRow(xRowNr))
                Else
                    If xSrcunit.mStartLine.Trim.StartsWith(";FOLD") Then
                        xResult.Add(xSrcunit.mStartLine.Trim.Substring(5).Trim)
                    Else
                        xResult.Add(xSrcunit.mStartLine.Trim)
                    End If

                    ' Only rows that are not motions advance xRowNr, so the number given to
                    ' getShortMovRow counts the rows before it that were not motions.
                    xRowNr += 1
                End If
            Next
        Catch ex As Exception

        End Try

        Return xResult
    End Function

    ''' <summary>
    ''' Picks the reader by mFileType. Common files and types that have no case here give an empty
    ''' list, and a read error also leaves the list empty.
    ''' </summary>
    Private Function getLinesOfProg(ByVal aFilename As String) As List(Of String)
        Dim xResult As New List(Of String)
        Try
            If mFileType <> FileTypes.fileTypeCommon Then
                Select Case mFileType
                    Case FileTypes.fileTypeFolge
                        xResult = getShortFolgeLines(aFilename)
                    Case FileTypes.fileTypeUp
                        xResult = getShortFolgeLines(aFilename)
                    Case FileTypes.fileTypeVkrcMakro
                        xResult = getShortFolgeLines(aFilename)
                    Case FileTypes.fileTypeFProg
                        xResult = getFProgLines(aFilename)
                    Case FileTypes.fileTypeKrc
                        xResult = getShortKrlLines(aFilename)
                    Case FileTypes.fileTypeFolgeKrc
                        xResult = getShortKrcLines(aFilename)
                End Select
            End If
        Catch ex As Exception

        End Try

        Return xResult
    End Function

    Private Sub addIosToRefList(ByVal aFile As IO.FileInfo)
        ' Comment lines are skipped: a line number, colon and '!' at the start, or "//" anywhere;
        ' lines with "--" are skipped too.
        Dim xrxSymbole As New Regex("^\s*\d*\s*:\s*!|//")
        Dim xList As List(Of String) = getLinesOfProg(aFile.FullName)

        For Each xLine As String In xList
            If xLine.Contains("--") = False And xrxSymbole.IsMatch(xLine) = False Then
                getIosOfLine(xLine, aFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both branches search with mrxUp, "UP" plus digits. FProg lines are skipped when they are
    ''' comment lines; other lines are skipped when they contain "--".
    ''' </summary>
    Private Sub getUpsOfLine(ByVal aLine As String, ByVal aFile As IO.FileInfo)
        Dim xrxSymbols As New Regex("^\s*\d*\s*:\s*!|//")
        mrxFind = mrxUp

        If mFileType = FileTypes.fileTypeFProg Then
            If xrxSymbols.IsMatch(aLine) = False Then
                For pos = 0 To aLine.Length - 1
                    Dim xIoType As New IoType
                    xIoType = getNextIoF(aLine, pos)
                    If xIoType.typ <> "" Then
                        addToGlobalLangtextList(xIoType, aFile.Name)
                    End If
                Next
            End If
        Else
            If aLine.Contains("--") = False Then
                For pos = 0 To aLine.Length - 1
                    Dim xIoType As New IoType
                    xIoType = getNextIO(aLine, pos)
                    If xIoType.typ <> "" Then
                        addToGlobalLangtextList(xIoType, aFile.Name)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' FProg files are searched for MAKRO plus digits, with bracket handling; other files are
    ''' searched for SPSMAKRO plus digits, recorded under the type "SPSMAKRO". The comment rules are
    ''' the same as in getUpsOfLine.
    ''' </summary>
    Private Sub getMakrosOfLine(ByVal aLine As String, ByVal aFile As IO.FileInfo)
        Dim xrxSymbole As New Regex("^\s*\d*\s*:\s*!|//")

        If mFileType = FileTypes.fileTypeFProg Then
            mrxFind = mrxMakroF
            If xrxSymbole.IsMatch(aLine) = False Then
                For pos = 0 To aLine.Length - 1
                    Dim xIoType As New IoType
                    xIoType = getNextIoF(aLine, pos)
                    If xIoType.typ <> "" Then
                        addToGlobalLangtextList(xIoType, aFile.Name)
                    End If
                Next
            End If
        Else
            If aLine.Contains("--") = False Then
                mrxFind = mrxMakro
                For pos = 0 To aLine.Length - 1
                    Dim xIoType As New IoType
                    xIoType = getNextIO(aLine, pos)
                    If xIoType.typ <> "" Then
                        addToGlobalLangtextList(xIoType, aFile.Name)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub addUpsToRefList(ByVal aFile As IO.FileInfo)
        Dim xList As List(Of String) = getLinesOfProg(aFile.FullName)
        For Each xLine As String In xList
            getUpsOfLine(xLine, aFile)
        Next
    End Sub

    Private Sub addMakrosToRefList(ByVal aFile As IO.FileInfo)
        Dim xList As List(Of String) = getLinesOfProg(aFile.FullName)
        For Each xLine As String In xList
            getMakrosOfLine(xLine, aFile)
        Next
    End Sub

    ''' <summary>
    ''' The .dat name replaces the ".src" extension at the end of the path, in any letter case.
    ''' </summary>
    Private Sub LoadFolge(ByVal aFilename As String)
        mDatFilename = Regex.Replace(aFilename, "\.src$", ".dat", RegexOptions.IgnoreCase)
        ' All four fields are replaced on every call, so the copyPoints methods always read the
        ' Folge loaded last.
        mSrcUnit = New SrcUnit(aFilename, aFilename)
        mFolgeUnit = New FolgeUnit(mSrcUnit, Nothing, mSrcUnit.mArchivType)
        mDatFile = New DatFile(mDatFilename)
    End Sub

    ''' <summary>
    ''' Returns the trimmed text between the first and the last "--". Example: "PTP P1 --open
    ''' gripper--" gives "open gripper"; with one or no "--" the result is empty.
    ''' </summary>
    Private Function getcommentText(ByVal aLine As String) As String
        Dim xResult As String = ""
        Dim xStart As Integer = aLine.IndexOf("--")
        If xStart <> -1 Then
            Dim xEnd As Integer = aLine.LastIndexOf("--")
            If xEnd > xStart Then
                xResult = aLine.Substring(xStart + 2, xEnd - xStart - 2)
            End If
        End If

        Return xResult.Trim
    End Function

    ''' <summary>
    ''' Reads the text between the first '(' and the next ')'; a '(' at index 0 or no '(' at all
    ''' gives an empty list. The text is split at commas and the items from index 2 to the
    ''' second-to-last are kept, so nine items give the six values the callers expect. An item with
    ''' '=' after its first character contributes only the digits right after '='; any other item is
    ''' kept whole.
    ''' </summary>
    Private Function getUserParasF(ByVal aLine As String) As List(Of String)
        Dim xList As New List(Of String)
        Dim xWert As String = ""
        Dim xBuilder As New System.Text.StringBuilder(50)
        Dim start As Integer = aLine.IndexOf("(")
        If start > 0 Then
            For start = start + 1 To aLine.Length - 1
                If aLine(start) = ")" Then Exit For
                xBuilder.Append(aLine(start))
            Next
        End If

        Dim xarr() As String = xBuilder.ToString.Split(","c)

        ' Example: "(a,b,P1=12.5,c)" splits into four items and keeps only index 2, which yields
        ' "12", because digit reading stops at the '.'.
        For i = 2 To xarr.Length - 2
            xWert = ""
            start = xarr(i).IndexOf("=")
            If start > 0 Then
                For start = start + 1 To xarr(i).Length - 1
                    If ziffern.Contains(xarr(i)(start)) = False Then Exit For
                    xWert &= xarr(i)(start)
                Next

                xList.Add(xWert)
            Else
                xList.Add(xarr(i))
            End If
        Next
        Return xList
    End Function

    ''' <summary>
    ''' Each of P1= to P6= is found case-insensitively through an upper-case copy, but the value is
    ''' read from the original line, so its case is kept. A key at index 0 is not found. The value
    ''' starts after any spaces and ends at the next space or the line end. Example: "x P2= 15 y"
    ''' gives p2 "15".
    ''' </summary>
    Private Function getUserParas(ByVal aLine As String) As UserParas
        Dim xResult As New UserParas
        Dim tmpLine As String = aLine.ToUpper
        Dim start As Integer = tmpLine.IndexOf("P1=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p1 += aLine(start)
            Next
        End If

        start = tmpLine.IndexOf("P2=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p2 &= aLine(start)
            Next
        End If

        start = tmpLine.IndexOf("P3=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p3 &= aLine(start)
            Next
        End If

        start = tmpLine.IndexOf("P4=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p4 &= aLine(start)
            Next
        End If

        start = tmpLine.IndexOf("P5=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p5 &= aLine(start)
            Next
        End If

        start = tmpLine.IndexOf("P6=")
        If start > 0 Then
            start += 3
            'Blank überspringen
            For start = start To aLine.Length - 1
                If aLine(start) <> " " Then Exit For
            Next
            For start = start To aLine.Length - 1
                If aLine(start) = " " Then Exit For
                xResult.p6 &= aLine(start)
            Next
        End If

        Return xResult
    End Function

    ''' <summary>
    ''' Returns the first run of digits after "PROGNR" (found in any case but not at index 0), or
    ''' empty text. Example: "x ProgNr = 42" gives "42".
    ''' </summary>
    Private Function getProgNr(ByVal aLine As String) As String
        Dim xResult As New StringBuilder(10)
        Dim tmpLine As String = aLine.ToUpper
        Dim start As Integer = tmpLine.IndexOf("PROGNR")
        If start > 0 Then
            start += 5
            'Bis zur ersten Ziffer überspringen
            For start = start To tmpLine.Length - 1
                If ziffern.Contains(tmpLine(start)) Then Exit For
            Next
            For start = start To tmpLine.Length - 1
                If ziffern.Contains(tmpLine(start)) = False Then Exit For
                xResult.Append(tmpLine(start))
            Next
        End If

        Return xResult.ToString
    End Function

    ''' <summary>
    ''' For each motion unit of the loaded Folge, counts it and looks for a child line containing
    ''' the ExportUser setting text. When one is found, writes a row with robot name, file name,
    ''' running point count, the latest comment text, P1 to P6 from that child, and the X, Y, Z
    ''' values of the point's coordinate record in the .dat file. Comment units in between update
    ''' the comment text.
    ''' </summary>
    Private Sub copyPointsByUser()
        Dim xLangtext As String = ""
        Dim xComment As String = ""
        ' Running count of motion units, used as the exported point number; every motion unit
        ' advances it, exported or not.
        Dim xPtNr As Integer = 0

        For Each xFolgeItem As SrcUnit In mSrcUnit.mSrcUnits
            Dim xUserFound As Boolean = False
            If mFolgeUnit.isMov(xFolgeItem.mStartLine) Then
                Dim xMovUnit As MovUnit = Globals.createMovUnit(xFolgeItem, mMainForm, mSrcUnit.mArchivType)
                ' The unit counts as a point only when the bitwise And of mMovType and mBewegungen
                ' is nonzero.
                If xMovUnit.mMovType And xMovUnit.mBewegungen Then
                    xPtNr += 1
                    For Each xSubitem As SrcUnit In xFolgeItem.mSrcUnits
                        If xSubitem.mStartLine.Contains(Globals.mMDIParent.mSettings.ExportUser) Then
                            xUserFound = True

                            Dim xUserPara As UserParas = getUserParas(xSubitem.mStartLine)
                            xComment = Globals.mMDIParent.mSettings.ExprotRobname
                            xComment &= trenz & IO.Path.GetFileName(mSrcUnit.mStartLine)
                            xComment &= trenz & xPtNr
                            xComment &= trenz & xLangtext
                            xComment &= trenz & xUserPara.p1 & trenz & xUserPara.p2 & trenz & xUserPara.p3 & trenz & xUserPara.p4 & trenz & xUserPara.p5 & trenz & xUserPara.p6
                            Exit For
                        End If
                    Next

                    If xUserFound Then

                        Dim xPtnNo As String = ""
                        Dim xDummy As String = ""
                        xPtnNo = xMovUnit.getPoints(xDummy)
                        ' getPoints returns text; comparing it with -1 converts it to a number,
                        ' and on -1 nothing is written for this unit.
                        If xPtnNo <> -1 Then
                            Dim xSrcUnit As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(xPtnNo)
                            Dim xCoord As New CoordUnit(xSrcUnit)
                            ' Each value pair whose name contains X, Y or Z in any case is
                            ' appended. X is written with a tab before and after, Y with a tab
                            ' after, so pairs named X, Y, Z end the row as tab X tab Y tab Z.
                            For Each xMyPair As CoordValuePair In xCoord.getDatValuePairsOfSrcUnit
                                If xMyPair.mName.ToUpper.Contains("X") Then
                                    xComment &= trenz & xMyPair.mValue & trenz
                                End If

                                If xMyPair.mName.ToUpper.Contains("Y") Then
                                    xComment &= xMyPair.mValue & trenz
                                End If

                                If xMyPair.mName.ToUpper.Contains("Z") Then
                                    xComment &= xMyPair.mValue
                                End If
                            Next
                            ' The replacement covers the whole row, so a dot in the robot name or
                            ' the file name also becomes a comma.
                            If Globals.mMDIParent.mSettings.ExportKomma Then
                                xComment = xComment.Replace(".", ",")
                            End If

                            mResult &= xComment & ControlChars.NewLine
                            xUserFound = False
                        End If
                    End If

                ElseIf xMovUnit.mMovType = MovUnit.movTypes.Comment Then
                    ' The comment text is kept until the next comment unit, so several exported
                    ' points in a row share it.
                    xLangtext = getComment(xMovUnit)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same export for FProg programs. A motion row emits one row for every child containing the
    ''' ExportUser text, with the point number from getPointNo, six parameters from getUserParasF or
    ''' six "--" placeholders, and XJ1, YJ2, ZJ3 from the point's PDat. The comment text is cleared
    ''' after each row, so one comment serves one row, and no decimal comma replacement is done
    ''' here.
    ''' </summary>
    Private Sub copyPointsByUserF()
        Dim xComment As String = ""
        For Each xSrcItem As SrcUnitF In mProgUnit.mMovSrcUnit.mSrcUnits
            If mProgUnit.rxMov.IsMatch(xSrcItem.mStartLine) Then
                For Each xChildItem As SrcUnitF In xSrcItem.mSrcUnits
                    If xChildItem.mStartLine.Contains(Globals.mMDIParent.mSettings.ExportUser) Then
                        Dim xComm As String = Globals.mMDIParent.mSettings.ExprotRobname
                        xComm &= trenz & IO.Path.GetFileName(mProgUnit.mFileName)

                        Dim xPtnNr As String = ""
                        Dim strout As String = ""
                        xPtnNr = mProgUnit.getPointNo(xSrcItem.mStartLine, strout)
                        xComm &= trenz & xPtnNr
                        xComm &= trenz & xComment

                        Dim xParas As List(Of String) = getUserParasF(xChildItem.mStartLine)
                        ' getUserParasF yields six values only for a parameter list of exactly
                        ' nine comma-separated items; any other count writes placeholders.
                        If xParas.Count = 6 Then
                            xComm &= trenz & xParas(0) & trenz & xParas(1) & trenz & xParas(2) & trenz & xParas(3) & trenz & xParas(4) & trenz & xParas(5)
                        Else
                            xComm &= trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--"
                        End If

                        Dim xPSrcUnit As SrcUnitF = mProgUnit.getPointUnit(xPtnNr)
                        Dim xPDat As PDat = mProgUnit.getPDat(xPSrcUnit)

                        xComm &= trenz & xPDat.XJ1 & trenz & xPDat.YJ2 & trenz & xPDat.ZJ3

                        mResult &= xComm & ControlChars.NewLine
                        xComment = ""
                    End If
                Next
            Else
                Select Case mProgUnit.getRowType(xSrcItem.mStartLine)
                    Case ProgUnit.RowTypes.CommentType
                        xComment = getCommentF(xSrcItem.mStartLine)
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' parseCommentValues must return exactly two values, and the second is the comment text; any
    ''' other count gives empty text.
    ''' </summary>
    Private Function getComment(ByVal aMovUnit As MovUnit) As String
        Dim tmpString As List(Of String) = aMovUnit.parseCommentValues(aMovUnit.mSrcUnit.mStartLine)
        If tmpString.Count = 2 Then
            Return tmpString(1)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Takes the text between the first '!' or '/' (not at index 0) and the first ';', trimmed.
    ''' Example: "4: ! open gripper ;" gives "open gripper". Without a ';' the result is empty.
    ''' </summary>
    Private Function getCommentF(ByVal aLine As String) As String
        Dim xResult As String = ""
        Dim start As Integer = aLine.IndexOfAny("!/")
        If start > 0 Then
            start += 1
            Dim ende As Integer = aLine.IndexOf(";")
            If ende > 0 Then
                xResult = aLine.Substring(start, ende - start)
            End If
        End If
        Return xResult.Trim
    End Function

    ''' <summary>
    ''' Exports a point for each motion unit that has a child line calling the configured macro
    ''' number; \b stops MAKRO1 from matching MAKRO12. The parameter row is the last child
    ''' containing P1 to P7 in that order, and without one P1 to P6 stay empty. The comment text is
    ''' not cleared after a row, so it carries into later rows until another comment unit appears.
    ''' </summary>
    Private Sub copyPointsByMakro()
        Dim xTrennZeichen As String = trenz
        Dim xLangtext As String = ""
        Dim xMakroName As String = "MAKRO" & Globals.mMDIParent.mSettings.ExportMakroNr
        Dim xrx1 As New Regex(xMakroName & "\b")
        Dim xrx2 As New Regex("(?<!--.*).*P1.*P2.*P3.*P4.*P5.*P6.*P7.*")
        Dim xPtNr As Integer = 0

        For Each xFolgeItem As SrcUnit In mSrcUnit.mSrcUnits
            Dim xMakroFound As Boolean = False
            If mFolgeUnit.isMov(xFolgeItem.mStartLine) Then
                Dim xMovUnit As MovUnit = Globals.createMovUnit(xFolgeItem, mMainForm, mSrcUnit.mArchivType)
                If xMovUnit.mMovType And xMovUnit.mBewegungen Then
                    xPtNr += 1
                    Dim xParaRow As String = ""
                    For Each xSubitem As SrcUnit In xFolgeItem.mSrcUnits
                        If xrx1.IsMatch(xSubitem.mStartLine) Then
                            xMakroFound = True
                        End If
                        ' A later matching child replaces an earlier one, so the last parameter
                        ' row of the unit is used.
                        If xrx2.IsMatch(xSubitem.mStartLine) Then
                            xParaRow = xSubitem.mStartLine
                        End If
                    Next

                    If xMakroFound Then
                        Dim xComment As String = Globals.mMDIParent.mSettings.ExprotRobname
                        xComment &= xTrennZeichen & IO.Path.GetFileName(mSrcUnit.mStartLine)
                        xComment &= xTrennZeichen & xPtNr
                        xComment &= xTrennZeichen & xLangtext
                        Dim xUserPara As UserParas = getUserParas(xParaRow)
                        xComment &= xTrennZeichen & xUserPara.p1 & xTrennZeichen & xUserPara.p2 & xTrennZeichen & xUserPara.p3 & xTrennZeichen & xUserPara.p4 & xTrennZeichen & xUserPara.p5 & xTrennZeichen & xUserPara.p6

                        Dim xPtnNo As String = ""
                        Dim xDummy As String = ""
                        xPtnNo = xMovUnit.getPoints(xDummy)
                        ' As in copyPointsByUser, a point number of -1 writes nothing, even though
                        ' the macro was found.
                        If xPtnNo <> -1 Then
                            Dim xSrcUnit As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(xPtnNo)
                            Dim xCoord As New CoordUnit(xSrcUnit)
                            For Each xMyPair As CoordValuePair In xCoord.getDatValuePairsOfSrcUnit
                                If xMyPair.mName.ToUpper.Contains("X") Then
                                    xComment &= xTrennZeichen & xMyPair.mValue & xTrennZeichen
                                End If

                                If xMyPair.mName.ToUpper.Contains("Y") Then
                                    xComment &= xMyPair.mValue & xTrennZeichen
                                End If

                                If xMyPair.mName.ToUpper.Contains("Z") Then
                                    xComment &= xMyPair.mValue
                                End If
                            Next
                            If Globals.mMDIParent.mSettings.ExportKomma Then
                                xComment = xComment.Replace(".", ",")
                            End If

                            mResult &= xComment & ControlChars.NewLine
                            xMakroFound = False
                        End If
                    End If
                ElseIf xMovUnit.mMovType = MovUnit.movTypes.Comment Then
                    xLangtext = getComment(xMovUnit)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' FProg form of the macro export. A motion row is exported when a child matches the macro
    ''' number, with parameters from the last child that calls VW_USER after a line number and
    ''' colon. The comment text is cleared after each exported row.
    ''' </summary>
    Private Sub copyPointsByMakroF()
        Dim xrxParam As New Regex("MAKRO" & Globals.mMDIParent.mSettings.ExportMakroNr & "\b")
        Dim xrxCall As New Regex("^\s*\d*\s*:\s*CALL\s*VW_USER")
        Dim xLangtext As String = ""

        For Each xSrcItem As SrcUnitF In mProgUnit.mMovSrcUnit.mSrcUnits
            If mProgUnit.rxMov.IsMatch(xSrcItem.mStartLine) Then
                Dim xMakroFound As Boolean = False
                Dim xUserParaRow As String = ""
                For Each xChildItem As SrcUnitF In xSrcItem.mSrcUnits
                    If xrxParam.IsMatch(xChildItem.mStartLine) Then
                        xMakroFound = True
                    End If

                    If xrxCall.IsMatch(xChildItem.mStartLine) Then
                        xUserParaRow = xChildItem.mStartLine
                    End If
                Next

                ' When no VW_USER child exists, getUserParasF receives empty text, returns no
                ' values, and the six "--" placeholders are written.
                If xMakroFound Then
                    Dim xComment As String = Globals.mMDIParent.mSettings.ExprotRobname
                    xComment &= trenz & IO.Path.GetFileName(mProgUnit.mFileName)

                    Dim xPtnNr As String = ""
                    Dim strout As String = ""
                    xPtnNr = mProgUnit.getPointNo(xSrcItem.mStartLine, strout)
                    xComment &= trenz & xPtnNr

                    xComment &= trenz & xLangtext

                    Dim xParas As List(Of String) = getUserParasF(xUserParaRow)
                    If xParas.Count = 6 Then
                        xComment &= trenz & xParas(0) & trenz & xParas(1) & trenz & xParas(2) & trenz & xParas(3) & trenz & xParas(4) & trenz & xParas(5)
                    Else
                        xComment &= trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--"
                    End If

                    Dim xPSrcUnit As SrcUnitF = mProgUnit.getPointUnit(xPtnNr)
                    Dim xPDat As PDat = mProgUnit.getPDat(xPSrcUnit)

                    xComment &= trenz & xPDat.XJ1 & trenz & xPDat.YJ2 & trenz & xPDat.ZJ3

                    mResult &= xComment & ControlChars.NewLine
                    xLangtext = ""
                End If

            Else
                Select Case mProgUnit.getRowType(xSrcItem.mStartLine)
                    Case ProgUnit.RowTypes.CommentType
                        xLangtext = getCommentF(xSrcItem.mStartLine)
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' A comment unit containing the ExportKommentarTeil text arms the export and starts the row
    ''' with robot name and file name. The next motion unit then adds its running count, the text
    ''' between the "--" markers, P1 to P6 from its first matching child, and X, Y, Z from the .dat
    ''' file.
    ''' </summary>
    Private Sub copyPointsByComment()
        Dim xSeparator As String = ControlChars.Tab
        Dim xCommentFound As Boolean = False
        Dim xComment As String = ""
        ' Matches any line containing P1 to P7 in that order; only the first such child of a
        ' motion unit is read.
        Dim xrxUserParas As New Regex("(?<!--.*).*P1.*P2.*P3.*P4.*P5.*P6.*P7.*")
        Dim xPtNr As Integer = 0
        Dim xKommentarText As String = ""

        For Each xFolgeItem As SrcUnit In mSrcUnit.mSrcUnits
            If mFolgeUnit.isMov(xFolgeItem.mStartLine) Then
                With xFolgeItem
                    Dim xMovUnit As MovUnit = Globals.createMovUnit(xFolgeItem, mMainForm, mSrcUnit.mArchivType)
                    If xMovUnit.mMovType = MovUnit.movTypes.Comment Then
                        If xFolgeItem.mStartLine.Contains(Globals.mMDIParent.mSettings.ExportKommentarTeil) Then
                            xCommentFound = True
                            xComment = Globals.mMDIParent.mSettings.ExprotRobname
                            xComment &= xSeparator & IO.Path.GetFileName(mSrcUnit.mStartLine)

                            xKommentarText = getcommentText(xFolgeItem.mStartLine)
                        End If
                    End If

                    ' Every motion unit advances xPtNr, so the exported number is the motion's
                    ' position among all motions in the Folge.
                    If xMovUnit.mMovType And xMovUnit.mBewegungen Then
                        xPtNr += 1

                        If xCommentFound Then
                            Dim xUserPara As New UserParas

                            For Each xSubitem As SrcUnit In xFolgeItem.mSrcUnits
                                If xrxUserParas.IsMatch(xSubitem.mStartLine) Then
                                    xUserPara = getUserParas(xSubitem.mStartLine)
                                    Exit For
                                End If
                            Next

                            xComment &= xSeparator & xPtNr
                            xComment &= xSeparator & xKommentarText
                            xComment &= xSeparator & xUserPara.p1 & xSeparator & xUserPara.p2 & xSeparator & xUserPara.p3 & xSeparator & xUserPara.p4 & xSeparator & xUserPara.p5 & xSeparator & xUserPara.p6

                            Dim xPtnNo As String = ""
                            Dim xDummy As String = ""
                            xPtnNo = xMovUnit.getPoints(xDummy)
                            ' Without a point number the row is restarted from robot name and file
                            ' name while the flag stays set, so the next motion unit takes the
                            ' export.
                            If xPtnNo <> -1 Then
                                Dim xSrcUnit As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(xPtnNo)
                                Dim xCoord As New CoordUnit(xSrcUnit)
                                For Each xMyPair As CoordValuePair In xCoord.getDatValuePairsOfSrcUnit
                                    If xMyPair.mName.ToUpper.Contains("X") Then
                                        xComment &= xSeparator & xMyPair.mValue & xSeparator
                                    End If

                                    If xMyPair.mName.ToUpper.Contains("Y") Then
                                        xComment &= xMyPair.mValue & xSeparator
                                    End If

                                    If xMyPair.mName.ToUpper.Contains("Z") Then
                                        xComment &= xMyPair.mValue
                                    End If
                                Next

                                If Globals.mMDIParent.mSettings.ExportKomma Then
                                    xComment = xComment.Replace(".", ",")
                                End If

                                mResult &= xComment & ControlChars.NewLine
                                ' Clearing the flag means one marked comment exports one point.
                                xCommentFound = False
                            Else
                                xComment = Globals.mMDIParent.mSettings.ExprotRobname
                                xComment &= xSeparator & IO.Path.GetFileName(mSrcUnit.mStartLine)
                            End If
                        End If
                    End If
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Here xPtNr is the loop's row index, not a point count. A row containing ExportKommentarTeil
    ''' exports the row directly after it only when that row is a motion, and the number written is
    ''' the program's own point number from getPointNo.
    ''' </summary>
    Private Sub copyPointsByCommentF()
        Dim xrxUserParas As New Regex("^\s*\d*\s*:\s*CALL\s*VW_USER")
        Dim xKommentarText As String = ""
        Dim xPtNr As Integer = 0

        For xPtNr = 0 To mProgUnit.mMovSrcUnit.mSrcUnits.Count - 1
            Dim xSrcFolgeRow As SrcUnitF = mProgUnit.mMovSrcUnit.mSrcUnits(xPtNr)
            If xSrcFolgeRow.mStartLine.Contains(Globals.mMDIParent.mSettings.ExportKommentarTeil) Then
                'Kommentar gefunden
                Dim xComment As String = Globals.mMDIParent.mSettings.ExprotRobname
                xComment &= trenz & IO.Path.GetFileName(mProgUnit.mFileName)

                xKommentarText = getCommentF(xSrcFolgeRow.mStartLine)

                ' Advancing the loop variable inside the loop makes the For step skip past the
                ' motion row as well, so that row is never examined as a comment candidate.
                xPtNr += 1
                If xPtNr < mProgUnit.mMovSrcUnit.mSrcUnits.Count Then
                    xSrcFolgeRow = mProgUnit.mMovSrcUnit.mSrcUnits(xPtNr)
                    If mProgUnit.rxMov.IsMatch(xSrcFolgeRow.mStartLine) Then
                        'Zeile mit Bewegung gefunden
                        Dim xParas As New List(Of String)
                        For Each xSubitem As SrcUnitF In xSrcFolgeRow.mSrcUnits
                            If xrxUserParas.IsMatch(xSubitem.mStartLine) Then
                                xParas = getUserParasF(xSubitem.mStartLine)
                                Exit For
                            End If
                        Next

                        Dim xPt As String = ""
                        Dim xdummy As String = ""
                        xPt = mProgUnit.getPointNo(xSrcFolgeRow.mStartLine, xdummy)
                        xComment &= trenz & xPt
                        xComment &= trenz & xKommentarText
                        If xParas.Count = 6 Then
                            xComment &= trenz & xParas(0) & trenz & xParas(1) & trenz & xParas(2) & trenz & xParas(3) & trenz & xParas(4) & trenz & xParas(5)
                        Else
                            xComment &= trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--" & trenz & "--"
                        End If

                        Dim xPSrcUnit As SrcUnitF = mProgUnit.getPointUnit(xPt)
                        Dim xPDat As PDat = mProgUnit.getPDat(xPSrcUnit)

                        xComment &= trenz & xPDat.XJ1 & trenz & xPDat.YJ2 & trenz & xPDat.ZJ3

                        mResult &= xComment & ControlChars.NewLine
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the Folge and its .dat file, then runs the export chosen by PunktExportType; any other
    ''' value exports nothing for this file.
    ''' </summary>
    Private Sub getFileProcPoints(ByVal aFilename As String)
        LoadFolge(aFilename)
        Select Case Globals.mMDIParent.mSettings.PunktExportType
            Case 0
                copyPointsByComment()
            Case 1
                copyPointsByMakro()
            Case 2
                copyPointsByUser()
        End Select

    End Sub

    ''' <summary>
    ''' Kinds that getFileType tells apart from the file name alone; only folge and up take part in
    ''' the FProg point export.
    ''' </summary>
    Public Enum fileTypeF
        folge = 0
        up = 1
        makro = 2
        common = 3
    End Enum

    ''' <summary>
    ''' The patterns are lower case and case-sensitive, so the caller passes a lowercased name. When
    ''' a name matches several patterns, folge wins over up and up over makro. Example: "up12.ls"
    ''' gives up.
    ''' </summary>
    Private Function getFileType(ByVal aFilename As String) As fileTypeF
        Dim rxFolge As New Regex("folge\d+")
        Dim rxUp As New Regex("up\d+")
        Dim rxMakro As New Regex("makro\d+")

        Dim xType As fileTypeF = fileTypeF.common

        If rxFolge.IsMatch(aFilename) Then
            xType = fileTypeF.folge
        ElseIf rxUp.IsMatch(aFilename) Then
            xType = fileTypeF.up
        ElseIf rxMakro.IsMatch(aFilename) Then
            xType = fileTypeF.makro
        Else
            xType = fileTypeF.common
        End If

        Return xType
    End Function

    ''' <summary>
    ''' Only folge and up programs are exported; makro files and other FProg files are skipped.
    ''' </summary>
    Private Sub getFileProcPointsF(ByVal aFilename As String)
        Dim xFtype As fileTypeF = getFileType(aFilename.ToLower)
        If xFtype = fileTypeF.folge Or xFtype = fileTypeF.up Then
            mProgUnit = New ProgUnit(aFilename, Nothing)
            Select Case Globals.mMDIParent.mSettings.PunktExportType
                Case 0
                    copyPointsByCommentF()
                Case 1
                    copyPointsByMakroF()
                Case 2
                    copyPointsByUserF()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only Folge, Up and FProg files take part in the point export; files of every other type are
    ''' ignored.
    ''' </summary>
    Private Sub getAllProcPoints(ByVal aFile As IO.FileInfo)
        Select Case mFileType
            Case FileTypes.fileTypeFolge
                getFileProcPoints(aFile.FullName)
            Case FileTypes.fileTypeUp
                getFileProcPoints(aFile.FullName)
            Case FileTypes.fileTypeFProg
                getFileProcPointsF(aFile.FullName)
        End Select
    End Sub

    ''' <summary>
    ''' Adds each raw line that declares a global E6AXIS or E6POS to the main form's list. A read
    ''' error is shown in a message box and the rest of that file is skipped.
    ''' </summary>
    Private Sub addGlobalPosAxis(ByVal aFile As IO.FileInfo)
        Try
            Dim xFilestream As New IO.FileStream(aFile.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim xStreamReader As New IO.StreamReader(xFilestream)
            Dim xLine As String = ""

            While xStreamReader.Peek <> -1
                xLine = xStreamReader.ReadLine
                If rxAxPos.IsMatch(xLine) Then
                    mMainForm.mGlobalAxPos.Add(xLine)
                End If
            End While

            xStreamReader.Close()
            xFilestream.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lines are lowercased and trimmed. A line containing "record " yields the word after the
    ''' first "record" as a struct type name; for example "record mydata" adds "mydata".
    ''' </summary>
    Private Sub addStructTypesAbb(ByVal aFile As IO.FileInfo)
        Dim xrxStruct As New Regex("record ")

        Try
            Dim xFilestream As New IO.FileStream(aFile.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim xStreamReader As New IO.StreamReader(xFilestream)
            Dim xLine As String = ""
            Dim myPos As Integer

            While xStreamReader.Peek <> -1
                xLine = xStreamReader.ReadLine
                xLine = xLine.ToLower.Trim
                If xrxStruct.IsMatch(xLine) Then
                    Dim xName As String = ""
                    myPos = xLine.IndexOf("record")
                    myPos += 6
                    'Blank überspringen
                    For myPos = myPos To xLine.Length - 1
                        If xLine(myPos) <> " " Then Exit For
                    Next
                    For myPos = myPos To xLine.Length - 1
                        If xLine(myPos) = " " Then Exit For
                        xName &= xLine(myPos)
                    Next
                    mMainForm.mStructTypes.Add(xName)
                End If
            End While

            xStreamReader.Close()
            xFilestream.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The "(global )*" group may match zero times, so any line containing "struc " counts. The
    ''' name is the word after the first "struc"; for example "global struc mytype int a" adds
    ''' "mytype".
    ''' </summary>
    Private Sub addStructTypesKrl(ByVal aFile As IO.FileInfo)
        Dim xrxStruct As New Regex("(global )*struc ")

        Try
            Dim xFilestream As New IO.FileStream(aFile.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim xStreamReader As New IO.StreamReader(xFilestream)
            Dim xLine As String = ""
            Dim myPos As Integer

            While xStreamReader.Peek <> -1
                xLine = xStreamReader.ReadLine
                xLine = xLine.ToLower.Trim
                If xrxStruct.IsMatch(xLine) Then
                    Dim xName As String = ""
                    myPos = xLine.IndexOf("struc")
                    myPos += 5
                    'Blank überspringen
                    For myPos = myPos To xLine.Length - 1
                        If xLine(myPos) <> " " Then Exit For
                    Next
                    For myPos = myPos To xLine.Length - 1
                        If xLine(myPos) = " " Then Exit For
                        xName &= xLine(myPos)
                    Next
                    mMainForm.mStructTypes.Add(xName)
                End If
            End While

            xStreamReader.Close()
            xFilestream.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Classifies the file once and stores the type in mFileType before any helper reads it; files
    ''' of type 0 are skipped. Reference scans accept only the listed program types, while the
    ''' struct and axis actions read every file with a nonzero type. Any exception skips the file
    ''' silently.
    ''' </summary>
    Private Sub doSomethingWithFile(ByVal aFile As IO.FileInfo, ByVal action As ActionTypes)
        Try
            mFileType = Globals.getFileType(aFile.FullName.ToLower)
            If mFileType = 0 Then Exit Sub

            Select Case action
                Case ActionTypes.getIoRefList
                    ' Schritt and Trigger files pass this test, but getLinesOfProg has no reader
                    ' for them and returns an empty list.
                    If mFileType = FileTypes.fileTypeFProg Or _
                        mFileType = FileTypes.fileTypeFolge Or _
                        mFileType = FileTypes.fileTypeUp Or _
                        mFileType = FileTypes.fileTypeVkrcMakro Or _
                        mFileType = FileTypes.fileTypeSchritt Or _
                        mFileType = FileTypes.fileTypeTrigger Then

                        addIosToRefList(aFile)
                    End If

                Case ActionTypes.getProcPoints
                    getAllProcPoints(aFile)

                Case ActionTypes.getMacroRefList
                    If mFileType = FileTypes.fileTypeFProg Or _
                        mFileType = FileTypes.fileTypeFolge Or _
                        mFileType = FileTypes.fileTypeUp Or _
                        mFileType = FileTypes.fileTypeVkrcMakro Or _
                        mFileType = FileTypes.fileTypeSchritt Or _
                        mFileType = FileTypes.fileTypeTrigger Then

                        addMakrosToRefList(aFile)
                    End If

                Case ActionTypes.getUpRefList
                    If mFileType = FileTypes.fileTypeFProg Or _
                        mFileType = FileTypes.fileTypeFolge Or _
                        mFileType = FileTypes.fileTypeUp Or _
                        mFileType = FileTypes.fileTypeVkrcMakro Or _
                        mFileType = FileTypes.fileTypeSchritt Or _
                        mFileType = FileTypes.fileTypeTrigger Then

                        addUpsToRefList(aFile)
                    End If

                Case ActionTypes.getStructTypesKrl
                    addStructTypesKrl(aFile)

                Case ActionTypes.getStructTypesAbb
                    addStructTypesAbb(aFile)

                Case ActionTypes.getGlobalAxPos
                    addGlobalPosAxis(aFile)
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lists the files of one folder only, since doSomethingWithAll supplies the subfolders. An
    ''' Attributes value of -1 or a failing GetFiles call skips the folder.
    ''' </summary>
    Private Sub doSomethingWithPath(ByVal aPath As String, ByVal action As ActionTypes)
        Dim di As New IO.DirectoryInfo(aPath)
        Dim aryFi As IO.FileInfo()
        Dim fi As IO.FileInfo
        Dim xAttr As IO.FileAttributes = -1
        If di.Attributes = xAttr Then Exit Sub
        Try
            aryFi = di.GetFiles()
        Catch ex As Exception
            Exit Sub
        End Try

        For Each fi In aryFi
            doSomethingWithFile(fi, action)
            ' Lets the form process pending messages between files, so a long scan does not freeze
            ' the UI.
            Application.DoEvents()
        Next fi
    End Sub

    ''' <summary>
    ''' The root is appended after its subfolders, so the files directly in it are processed last.
    ''' </summary>
    Public Sub doSomethingWithAll(ByVal root As String, ByVal action As ActionTypes)
        Dim xList As New List(Of String)
        GetAllFolders(root, xList)
        xList.Add(root)

        For Each xFolder As String In xList
            doSomethingWithPath(xFolder, action)
        Next
    End Sub

    ''' <summary>
    ''' Maps a type string from the scanners to IoTypes. Matching is case-sensitive, so "E" and "e"
    ''' differ, yet "t" and "T" both give anat. Unknown strings give none.
    ''' </summary>
    Public Shared Function getIoType(ByVal chars As String) As IoTypes
        Select Case chars
            Case "A"
                Return IoTypes.digitOut
            Case "E"
                Return IoTypes.digitIn
            Case "M"
                Return IoTypes.digitM
            Case "F"
                Return IoTypes.digitF
            Case "i"
                Return IoTypes.anai
            Case "t"
                Return IoTypes.anat
            Case "T"
                Return IoTypes.anat
            Case "anain"
                Return IoTypes.anain
            Case "ana"
                Return IoTypes.anaout
            Case "binin"
                Return IoTypes.binin
            Case "bin"
                Return IoTypes.binout
            Case "p"
                Return IoTypes.procp
            Case "SPSMAKRO"
                Return IoTypes.makro
            Case "MAKRO"
                Return IoTypes.makro
            Case "UP"
                Return IoTypes.up
            Case "DO"
                Return IoTypes.digitOut
            Case "DI"
                Return IoTypes.digitIn
            Case "AI"
                Return IoTypes.anain
            Case "AO"
                Return IoTypes.anaout
            Case "GO"
                Return IoTypes.binout
            Case "GI"
                Return IoTypes.binin
            Case "PR"
                Return IoTypes.posreg
            Case "R"
                Return IoTypes.numreg
            Case Else
                Return IoTypes.none
        End Select
    End Function

    ''' <summary>
    ''' Looks up the long text for a type and number in the main form's tree, passing -1 as the
    ''' third argument; without a main form the result is empty text.
    ''' </summary>
    Public Function getLangtext(ByVal aType As String, ByVal aIoNo As Integer) As String
        Dim xType As IoTypes = getIoType(aType)
        If mMainForm Is Nothing Then
            Return ""
        Else
            Return mMainForm.mLangTexteTree.getLangtext(xType, aIoNo, -1)
        End If
    End Function

    ''' <summary>
    ''' Writes one line per reference: type and number joined (such as "E12"), a tab, the long text,
    ''' a tab, and the tab-separated file names. Types appear in the order first found, and numbers
    ''' ascend within each type.
    ''' </summary>
    Public Function getReflist() As String
        Dim xresult As String = ""
        Dim myDE As DictionaryEntry
        Dim xLangtext As String = ""
        For Each xItem As IoRef In mIoRefList
            For Each myDE In xItem.mIos
                xLangtext = getLangtext(xItem.mType, DirectCast(myDE.Value, IoList).mIoNo)
                xresult &= xItem.mType & DirectCast(myDE.Value, IoList).mIoNo & ControlChars.Tab & xLangtext & ControlChars.Tab & DirectCast(myDE.Value, IoList).mIoFiles & ControlChars.NewLine
            Next
        Next

        Return xresult
    End Function

    ''' <summary>
    ''' Returns the first run of digits in the name, padded with leading zeros to three digits;
    ''' longer runs are kept as they are. Examples: "up7" gives "007", "folge12" gives "012",
    ''' "makro1234" gives "1234", and a name without digits gives empty text.
    ''' </summary>
    Private Function getKey(ByVal aFilename As String) As String
        Dim n As Integer = 0
        Dim temp As String = ""
        For n = 0 To aFilename.Length - 1
            If ziffern.Contains(aFilename(n)) Then
                Exit For
            End If
        Next

        For n = n To aFilename.Length - 1
            If ziffern.Contains(aFilename(n)) = False Then
                Exit For
            End If
            temp &= aFilename(n)
        Next

        If temp.Length = 2 Then
            Return "0" & temp
        ElseIf temp.Length = 1 Then
            Return "00" & temp
        Else
            Return temp
        End If
    End Function

    ''' <summary>
    ''' Walks the KRC program named by aStructItem and adds one child for each UP or SPSMAKRO call
    ''' line, keyed by the shared counter n. The depth guard allows at most eight nested levels and
    ''' returns True without scanning beyond them. Each UP or macro that is reached is removed from
    ''' malleUps or malleMakros, so it is not listed later as uncalled.
    ''' </summary>
    Private Function getSubCalls(ByRef aStructItem As StructItem, ByRef n As Integer) As Boolean
        mSubcalls += 1
        If mSubcalls > 8 Then
            mSubcalls -= 1
            Return True
        End If

        Dim erlaubteZeichen As String = "SMAKROUP0123456789"
        mFileType = Globals.getFileType(aStructItem.mName)
        Dim xList As List(Of String) = getLinesOfProg(aStructItem.mName)
        For Each xFolgeItem As String In xList
            Dim xMatch As Match = rxCall.Match(xFolgeItem)
            ' A failed Match also has Index 0, so this test skips lines without a call; a call at
            ' the very start of a line is skipped as well.
            If xMatch.Index > 0 Then
                Dim xBuilder As New StringBuilder(20)
                Dim xzahl As String = ""
                Dim xNewSub As StructItem = Nothing
                ' Reads the call name from the allowed upper-case letters and digits only,
                ' stopping at the first other character. Example: "SPSMAKRO5(" reads "SPSMAKRO5".
                For z As Integer = xMatch.Index To xFolgeItem.Length - 1
                    If erlaubteZeichen.Contains(xFolgeItem(z)) Then
                        xBuilder.Append(xFolgeItem(z))
                    Else
                        Exit For
                    End If
                Next
                xzahl = xBuilder.ToString.ToUpper

                If xzahl.Contains("UP") Then
                    'Suche ob die UP der Folge schon in abgearbeitet und gelöscht wurde
                    For Each xup As String In malleUps
                        ' Entries are matched by substring on the upper-cased path, and only the
                        ' first hit is removed; the loop exits right after Remove, so enumeration
                        ' never continues on the changed list.
                        If xup.ToUpper.Contains(xzahl & ".SRC") Then
                            'entfernen aus der Liste
                            malleUps.Remove(xup)
                            Exit For
                        End If
                    Next

                    ' The path is built from the folder layout of the unzipped archive; StructItem
                    ' then stores the name as the folder spells it.
                    Dim xFilename As String = mMainForm.mUnzippedPath & "\KRC\R1\UPs\" & xzahl & ".SRC"
                    xNewSub = New StructItem(xFilename)
                    ' The child is walked before it is added, so its own calls take lower n values
                    ' than it does; under one parent the keys still rise in call order.
                    getSubCalls(xNewSub, n)
                    addReadyStructItem(xNewSub)
                    Try
                        aStructItem.subItems.Add(n, xNewSub)
                        n += 1
                    Catch ex As Exception

                    End Try
                ElseIf xzahl.Contains("SPSMAKRO") Then
                    'Suche ob die Makro schon in bearbeitet und gelöscht wurde
                    For Each xMakro As String In malleMakros
                        ' Substring(3) drops "SPS", so SPSMAKRO5 is looked up as MAKRO5.SRC in the
                        ' Makros folder.
                        If IO.Path.GetFileName(xMakro).ToUpper = xzahl.Substring(3) & ".SRC" Then
                            'macro.src entfernen aus der Liste
                            malleMakros.Remove(xMakro)
                            Exit For
                        End If
                    Next
                    Dim xFilename As String = mMainForm.mUnzippedPath & "\KRC\R1\Makros\" & xzahl.Substring(3) & ".SRC"
                    xNewSub = New StructItem(xFilename)
                    getSubCalls(xNewSub, n)

                    addReadyStructItem(xNewSub)
                    Try
                        aStructItem.subItems.Add(n, xNewSub)
                        n += 1
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next

        mSubcalls -= 1
        Return True
    End Function

    ''' <summary>
    ''' FProg form of getSubCalls. It finds CALL UP or CALL MAKRO lines and reads the name starting
    ''' five characters after the match, past "CALL ". The child is added before it is walked, so
    ''' its key is lower than the keys of its own calls. Example: "  3:  CALL UP7 ;" reads "UP7" and
    ''' adds UP7.ls under mEnglishfolder.
    ''' </summary>
    Private Function getSubCallsF(ByRef aStructItem As StructItem, ByRef n As Integer) As Boolean
        mSubcalls += 1
        If mSubcalls > 8 Then
            mSubcalls -= 1
            Return True
        End If

        Dim erlaubteZeichen As String = "MAKROUP0123456789"
        mFileType = Globals.getFileType(aStructItem.mName)
        Dim xList As List(Of String) = getLinesOfProg(aStructItem.mName)
        For Each xFolgeItem As String In xList
            Dim xMatch As Match = rxCallF.Match(xFolgeItem)
            If xMatch.Index > 0 Then
                Dim xBuilder As New StringBuilder(20)
                Dim xzahl As String = ""
                Dim xNewSub As StructItem = Nothing
                For z As Integer = xMatch.Index + 5 To xFolgeItem.Length - 1
                    If erlaubteZeichen.Contains(xFolgeItem(z)) = False Then Exit For
                    xBuilder.Append(xFolgeItem(z))
                Next
                xzahl = xBuilder.ToString.ToUpper

                If xzahl.Contains("UP") Then
                    'Suche ob die UP der Folge schon in abgearbeitet und gelöscht wurde
                    For Each xup As String In malleUps
                        ' Matched on the name without its extension, so UP7 removes UP7.ls but not
                        ' UP70.ls.
                        If IO.Path.GetFileNameWithoutExtension(xup).ToUpper = xzahl Then
                            'entfernen aus der Liste
                            malleUps.Remove(xup)
                            Exit For
                        End If
                    Next

                    Dim xFilename As String = mMainForm.mUnzippedPath & mEnglishfolder & xzahl & ".ls"

                    xNewSub = New StructItem(xFilename)
                    Try
                        aStructItem.subItems.Add(n, xNewSub)
                        n += 1
                    Catch ex As Exception

                    End Try
                    getSubCallsF(xNewSub, n)
                ElseIf xzahl.Contains("MAKRO") Then
                    'Suche ob die Makro schon in bearbeitet und gelöscht wurde
                    For Each xMakro As String In malleMakros
                        If IO.Path.GetFileNameWithoutExtension(xMakro).ToUpper = xzahl Then
                            'macro.src entfernen aus der Liste
                            malleMakros.Remove(xMakro)
                            Exit For
                        End If
                    Next
                    Dim xFilename As String = mMainForm.mUnzippedPath & mEnglishfolder & xzahl & ".ls"

                    xNewSub = New StructItem(xFilename)
                    Try
                        aStructItem.subItems.Add(n, xNewSub)
                        n += 1
                    Catch ex As Exception

                    End Try
                    getSubCallsF(xNewSub, n)
                End If
            End If
        Next
        mSubcalls -= 1
        Return True
    End Function

    ''' <summary>
    ''' Drops every character between pairs of single quotes, the quotes included; an unpaired quote
    ''' drops the rest of the line. Example: "A 'x' B" gives "A  B".
    ''' </summary>
    Private Function ignoreComment(ByVal aLine As String) As String
        Dim xResult As String = ""
        Dim comment As Boolean = False

        For i = 0 To aLine.Length - 1
            If aLine(i) = "'" Then
                comment = Not comment
            Else
                If comment = False Then
                    xResult &= aLine(i)
                End If
            End If
        Next

        Return xResult
    End Function

    ''' <summary>
    ''' Walks a KRL program and adds a child for each line that looks like a call with parentheses,
    ''' taking the word before the first '(' as a program name under \KRC\R1\Program. Parentheses
    ''' preceded on the line by WAIT FOR do not count. Each child is added before it is walked, with
    ''' the same eight-level depth limit as getSubCalls.
    ''' </summary>
    Private Function getSubCallsKrc(ByRef aStructItem As StructItem, ByRef n As Integer) As Boolean
        mSubcalls += 1
        If mSubcalls > 8 Then
            mSubcalls -= 1
            Return True
        End If

        mFileType = Globals.getFileType(aStructItem.mName)
        Dim xrxCall As New Regex("(?<!WAIT FOR.*)\(\s*[a-zA-Z0-9_]*\s*\)")
        Dim xList As List(Of String) = getLinesOfProg(aStructItem.mName)
        For Each xLine As String In xList
            'Kommentar entfernen
            Dim start As Integer = xLine.IndexOf(";")
            ' Only a ';' after the first character cuts the line; a line that starts with ';' is
            ' kept whole.
            If start > 0 Then
                xLine = xLine.Substring(0, start)
            End If
            xLine = ignoreComment(xLine)

            ' DEF lines declare the program itself and are not calls; the test runs on the
            ' untrimmed line.
            If xLine.StartsWith("DEF") Then Continue For
            Dim xNewSub As StructItem = Nothing
            If xrxCall.IsMatch(xLine) Then
                start = xLine.IndexOf("(")
                Dim pos As Integer = start - 1
                ' Walks back over spaces before '(', then back over the name to the space before
                ' it (or the line start), then forward over spaces, and collects up to a space or
                ' '('. Example: "  ToolCheck()" gives "ToolCheck". pos must be at least 1, so a
                ' '(' at index 0 or 1 is ignored.
                If pos > 0 Then
                    Try
                        Dim xSub As String = ""
                        For pos = pos To 0 Step -1
                            If xLine(pos) <> " " Then
                                Exit For
                            End If
                        Next
                        For pos = pos To 0 Step -1
                            If xLine(pos) = " " Then Exit For
                        Next
                        ' When the name reaches the line start, the backward loop ends at -1, and
                        ' this clamps it to the first character.
                        If pos < 0 Then pos = 0
                        For pos = pos To xLine.Length - 1
                            If xLine(pos) <> " " Then Exit For
                        Next
                        For pos = pos To xLine.Length - 1
                            If " (".Contains(xLine(pos)) Then Exit For
                            xSub &= xLine(pos)
                        Next

                        Dim xFilename As String = mMainForm.mUnzippedPath & "\KRC\R1\Program\" & xSub & ".src"
                        xNewSub = New StructItem(xFilename)

                        aStructItem.subItems.Add(n, xNewSub)
                        n += 1

                    Catch ex As Exception
                    End Try
                    getSubCallsKrc(xNewSub, n)
                End If
            End If

        Next
        mSubcalls -= 1
    End Function

    ''' <summary>
    ''' Builds a KRC tree with cell.src at key 1 and each non-empty released Folge from
    ''' MadaAllgPropertyClass as a child file under \KRC\R1\Program, each walked by getSubCallsKrc.
    ''' n is passed by value, so the caller's counter does not change. A duplicate key is shown in a
    ''' message box, and that Folge is still walked.
    ''' </summary>
    Public Function getProgStructKrc(ByVal n As Integer) As SortedList
        Dim xResult As New SortedList
        Dim xCellStr As New StructItem(mMainForm.mUnzippedPath & "\KRC\R1\cell.src")
        xResult.Add(1, xCellStr)

        Dim xMadaDialog As New MadaAllgPropertyClass(mMainForm)
        For Each xFolge As String In xMadaDialog.mFreigegebeneFolgen
            If xFolge <> "" Then
                Dim xNewSub As StructItem = Nothing
                Dim xFilenameKrc As String = mMainForm.mUnzippedPath & "\KRC\R1\Program\" & xFolge & ".src"

                xNewSub = New StructItem(xFilenameKrc)
                Try
                    xCellStr.subItems.Add(n, xNewSub)
                    n += 1
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                getSubCallsKrc(xNewSub, n)
            End If
        Next

        Return xResult

    End Function

    ''' <summary>
    ''' Builds the tree for FProg programs. Every folge file in the program folder becomes a
    ''' top-level node keyed 1, 2 and so on, while up and makro files are collected; each Folge is
    ''' then walked with getSubCallsF. UPs and macros that no walk reached are added afterwards as
    ''' top-level nodes. Any exception, a duplicate key included, shows a message box and returns
    ''' the tree built so far.
    ''' </summary>
    Public Function getProgStructF(ByRef n As Integer) As SortedList
        Dim rxMakro As New Regex("makro\d+")
        Dim rxUp As New Regex("up\d+")
        Dim rxFolge As New Regex("folge\d+")
        n = 0
        Dim xEnglishPath As String = mMainForm.mUnzippedPath & "\english"
        Dim xResult As New SortedList
        Try
            If System.IO.Directory.Exists(xEnglishPath) Then
                ' Sets the shared folder part that getSubCallsF uses to build .ls paths; without
                ' the folder the default "\" stays.
                mEnglishfolder = "\english\"
            Else
                xEnglishPath = mMainForm.mUnzippedPath
            End If

            Dim di As New IO.DirectoryInfo(xEnglishPath)
            Dim fi As IO.FileInfo
            Dim xCommonStr As StructItem
            For Each fi In di.GetFiles
                Try
                    ' Folge is tested first, so a name matching several patterns counts as a
                    ' Folge.
                    If rxFolge.IsMatch(fi.Name.ToLower) Then
                        n += 1
                        xCommonStr = New StructItem(fi.FullName)
                        xResult.Add(n, xCommonStr)
                    ElseIf rxUp.IsMatch(fi.Name.ToLower) Then
                        malleUps.Add(fi.FullName)
                    ElseIf rxMakro.IsMatch(fi.Name.ToLower) Then
                        malleMakros.Add(fi.FullName)
                    End If
                Catch ex As Exception

                End Try
            Next

            ' n keeps counting through the walks, so child keys continue after the top-level
            ' numbers.
            For Each xEntry As DictionaryEntry In xResult
                Dim xF As StructItem = xEntry.Value
                getSubCallsF(xF, n)
            Next

            Dim k As Integer = 0
            Dim xMyString As String = ""
            For Each xup As String In malleUps
                ' Key 4000 plus the file's number (up12 gives 4012), or 5000 plus n when the name
                ' has no digits; two files with the same number give the same key, and the Add
                ' then throws.
                xMyString = getKey(IO.Path.GetFileNameWithoutExtension(xup))
                If xMyString = "" Then
                    k = 5000 + n
                Else
                    k = 4000 + Integer.Parse(xMyString)
                End If
                xResult.Add(k, New StructItem(xup))
                n += 1
            Next

            ' Uncalled macros follow the same scheme with 8000 plus the number, or 9000 plus n
            ' when the name has no digits.
            For Each xmak As String In malleMakros
                xMyString = getKey(IO.Path.GetFileNameWithoutExtension(xmak))
                If xMyString = "" Then
                    k = 9000 + n
                Else
                    k = 8000 + Integer.Parse(xMyString)
                End If
                xResult.Add(k, New StructItem(xmak))
                n += 1
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


        Return xResult
    End Function
    ''' <summary>
    ''' Builds the KRC tree: cell.src at key 1 holds each released Folge in order, each walked by
    ''' getSubCalls. Folgen, UPs and macros on disk that no walk reached are then added at top level
    ''' in fixed key ranges, so they sort by kind and number. Any exception outside the per-Folge
    ''' block returns Nothing, so callers must handle that result.
    ''' </summary>
    Public Function getProgStruct(ByRef n As Integer) As SortedList
        Dim xKey As String = ""
        n = 0
        Dim rxMakro As New Regex("makro\d+")
        Dim rxMakroSps As New Regex("makrosps\d+")
        Dim rxMakroStep As New Regex("makrostep\d+")
        Dim rxMakroSubmit As New Regex("makrosubmit\d+")
        Dim xResult As New SortedList
        Try
            'Alle Folgen, Ups und Makros sammeln
            Dim di As New IO.DirectoryInfo(mMainForm.mUnzippedPath & "\KRC\R1\Folgen")
            Dim fi As IO.FileInfo
            For Each fi In di.GetFiles
                If fi.FullName.ToLower.EndsWith(".src") Then
                    Try
                        If fi.Name.ToLower.Contains("cell.src") = False Then
                            malleFolgen.Add(fi.FullName)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next

            Dim di2 As New IO.DirectoryInfo(mMainForm.mUnzippedPath & "\KRC\R1\UPs")
            Dim fi2 As IO.FileInfo
            For Each fi2 In di2.GetFiles
                If fi2.FullName.ToLower.EndsWith(".src") Then
                    malleUps.Add(fi2.FullName)
                End If
            Next

            Dim di3 As New IO.DirectoryInfo(mMainForm.mUnzippedPath & "\KRC\R1\Makros")
            Dim fi3 As IO.FileInfo
            For Each fi3 In di3.GetFiles
                If fi3.FullName.ToLower.EndsWith(".src") Then
                    malleMakros.Add(fi3.FullName)
                End If
            Next

            Dim xMadaDialog As New MadaAllgPropertyClass(mMainForm)

            Dim xCellStr As New StructItem(mMainForm.mUnzippedPath & "\KRC\R1\Folgen\cell.src")
            xResult.Add(1, xCellStr)

            For Each xFolge As String In xMadaDialog.mFreigegebeneFolgen
                If xFolge.Trim <> "" Then
                    mSubcalls = 0 'Sicherheit bei Endlosschleife Max. 8 Unterebenen
                    Try
                        Dim xFilename As String = mMainForm.mUnzippedPath & "\KRC\R1\Folgen\Folge" & xFolge.Trim & ".src"
                        Dim xFolgeStr As StructItem
                        ' Released Folgen are removed from malleFolgen, so only unreleased ones
                        ' are listed later.
                        For Each xSearchfolge In malleFolgen
                            If xSearchfolge.ToLower.Contains("folge" & xFolge.Trim & ".src") Then
                                malleFolgen.Remove(xSearchfolge)
                                Exit For
                            End If
                        Next

                        xFolgeStr = New StructItem(xFilename)
                        ' n starts at 0 here, so the first released Folge gets key 0 under
                        ' cell.src.
                        xCellStr.subItems.Add(n, xFolgeStr)
                        n += 1
                        ' Lets the form stay responsive between the walks of large Folgen.
                        Application.DoEvents()
                        getSubCalls(xFolgeStr, n)
                    Catch ex As Exception
                    End Try
                End If
            Next

            Dim k As Integer = 0
            ' Unreleased Folgen use 4000 plus their number (Folge23 gives 4023), or 5000 plus n
            ' without digits; UPs below use 6000 and 7000 and macros 9000 upward, so the kinds
            ' stay apart in the sorted list.
            For Each xfol In malleFolgen
                xKey = getKey(IO.Path.GetFileNameWithoutExtension(xfol))
                If xKey = "" Then
                    k = 5000 + n
                Else
                    k = 4000 + Integer.Parse(xKey)
                End If
                xResult.Add(k, New StructItem(xfol))
                n += 1
            Next

            For Each xup In malleUps
                xKey = getKey(IO.Path.GetFileNameWithoutExtension(xup))
                If xKey = "" Then
                    k = 7000 + n
                Else
                    k = 6000 + Integer.Parse(xKey)
                End If
                xResult.Add(k, New StructItem(xup))
                n += 1
            Next

            For Each xmakro In malleMakros
                Dim xFilename As String = IO.Path.GetFileNameWithoutExtension(xmakro)
                xKey = getKey(xFilename)
                If rxMakro.IsMatch(xFilename.ToLower) Then
                    ' xKey is text and is converted for the addition: makro7 gives "007" and key
                    ' 9007, and makrosps5 gives 10005. Names matching none of the four patterns
                    ' get 13000 plus n.
                    k = 9000 + xKey
                ElseIf rxMakroSps.IsMatch(xFilename.ToLower) Then
                    k = 10000 + xKey
                ElseIf rxMakroStep.IsMatch(xFilename.ToLower) Then
                    k = 11000 + xKey
                ElseIf rxMakroSubmit.IsMatch(xFilename.ToLower) Then
                    k = 12000 + xKey
                Else
                    k = 13000 + n
                End If

                xResult.Add(k, New StructItem(xmakro))
                n += 1
            Next
        Catch ex As Exception
            ' A missing Folgen, UPs or Makros folder throws in GetFiles, and the caller then
            ' receives Nothing instead of a partial tree.
            Return Nothing
        End Try

        Return xResult
    End Function

End Class
