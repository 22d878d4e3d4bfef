Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.OleDb

''' <summary>
''' Holds the long texts of the robot's IOs, macros and UPs, indexed by number, and shows them as a
''' tree. ABB signals are kept by name. Sources: kuka_con.mdb, text lists (RefListe.txt, saved
''' lists, IO_SET.DT), EIO.cfg, NUMREG.VA/POSREG.VA and the comments of the UP and macro programs.
''' </summary>
Public Class LangTexteTree
    Inherits TreeView

    ''' <summary>
    ''' Each array below is declared with upper bound mMaxIo, so it has 4097 slots and numbers 0 to
    ''' 4096 are valid; setText and getLangtext check against the same bound.
    ''' </summary>
    Private Const mMaxIo As Integer = 4096
    ''' <summary>
    ''' The public arrays are also read directly; the flag export, for one, walks mLTDigitFlags by
    ''' its Length.
    ''' </summary>
    Public mLTDigitAusgaenge(mMaxIo) As String
    Public mLTDigitEingaenge(mMaxIo) As String
    Public mLTDigitMerker(mMaxIo) As String
    Public mLTDigitFlags(mMaxIo) As String
    Public mLTAnalogEingaenge(mMaxIo) As String
    Public mLTAnalogAusgaenge(mMaxIo) As String
    Public mLTBinAusgaenge(mMaxIo) As String
    Public mLTAnalogTimer(mMaxIo) As String
    Public mLTMakros(mMaxIo) As String
    Public mLTUps(mMaxIo) As String
    Public mLTBinEingaenge(mMaxIo) As String
    ''' <summary>
    ''' These four are reached only through getArray.
    ''' </summary>
    Private mLTZaehler(mMaxIo), mLTProzessPara(mMaxIo), mLTNumreg(mMaxIo), mLTPosreg(mMaxIo) As String
    ''' <summary>
    ''' ABB signal texts per type, keyed by signal name regardless of case; only loadLangtexte
    ''' clears them, and the numbered arrays never hold them.
    ''' </summary>
    Private mAbbTexte As New Dictionary(Of IoTypes, SortedDictionary(Of String, String))
    Private mMainForm As MainFormExt

    ' Tree and file order; the German names are the VKRC spelling, the English ones Fanuc's and ABB's.
    Private Shared ReadOnly mTypen As IoTypes() = {IoTypes.digitOut, IoTypes.digitIn, IoTypes.digitM, IoTypes.digitF,
        IoTypes.anai, IoTypes.anat, IoTypes.anain, IoTypes.anaout, IoTypes.procp, IoTypes.binin, IoTypes.binout,
        IoTypes.makro, IoTypes.up, IoTypes.numreg, IoTypes.posreg}
    ''' <summary>
    ''' Both name lists run parallel to mTypen, and ioName(i) takes the entry at the same position,
    ''' so all three must keep the same length and order.
    ''' </summary>
    Private Shared ReadOnly mGerNamen As String() = {"A", "E", "M", "F", "i", "t", "anain", "ana", "p", "binin", "bin", "MAKRO", "UP", "R", "PR"}
    Private Shared ReadOnly mEngNamen As String() = {"DO", "DI", "M", "F", "i", "t", "AI", "AO", "p", "GI", "GO", "MAKRO", "UP", "R", "PR"}
    ' "A12 [Text]", "DO[12] = 'Text'", "$OUT[12]", "E 5<Tab>Text": type, number, rest of the line.
    Private Shared ReadOnly mRxEintrag As New Regex("^\s*\$?([A-Za-z]+)[\s\[_;,]*(\d+)\s*\]?(.*)$")

    ''' <summary>
    ''' The menu items only call back into the main form or this control; nothing is loaded here, so
    ''' the arrays stay empty until a loader runs.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm
        Dim aMenu As New ContextMenuStrip
        aMenu.Items.Add(LTTChangeSource, Nothing, Sub() mMainForm.selectLangTextQuelle())
        aMenu.Items.Add(LTTReload, Nothing, Sub() reload())
        aMenu.Items.Add(LTTAddIOs, Nothing, Sub() mMainForm.addLangtexte())
        aMenu.Items.Add(LTTSaveIOs, Nothing, Sub() saveLangtexte())
        aMenu.Items.Add(LTTSearch, Nothing, Sub() searchSelected())
        aMenu.Items.Add(LTTOpenSource, Nothing, Sub() mMainForm.openLangtextFile())
        aMenu.Items.Add(LTTOpenSourceWith, Nothing, Sub() openExternWith())
        Me.ContextMenuStrip = aMenu
    End Sub

    ''' <summary>
    ''' Types outside this list give Nothing, which makes setText do nothing and getLangtext return
    ''' an empty text; every entry of mTypen is mapped, so the loops over mTypen always get an
    ''' array.
    ''' </summary>
    Private Function getArray(ByVal aType As IoTypes) As String()
        Select Case aType
            Case IoTypes.digitOut : Return mLTDigitAusgaenge
            Case IoTypes.digitIn : Return mLTDigitEingaenge
            Case IoTypes.digitM : Return mLTDigitMerker
            Case IoTypes.digitF : Return mLTDigitFlags
            Case IoTypes.anai : Return mLTZaehler
            Case IoTypes.anat : Return mLTAnalogTimer
            Case IoTypes.anain : Return mLTAnalogEingaenge
            Case IoTypes.anaout : Return mLTAnalogAusgaenge
            Case IoTypes.procp : Return mLTProzessPara
            Case IoTypes.binin : Return mLTBinEingaenge
            Case IoTypes.binout : Return mLTBinAusgaenge
            Case IoTypes.makro : Return mLTMakros
            Case IoTypes.up : Return mLTUps
            Case IoTypes.numreg : Return mLTNumreg
            Case IoTypes.posreg : Return mLTPosreg
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' i is a position in mTypen, not an IoTypes value; Fanuc and ABB archives get the English
    ''' prefixes, every other archive type gets the German ones.
    ''' </summary>
    Private Function ioName(ByVal i As Integer) As String
        If mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Or mMainForm.mArchivType = Globals.ArchivTypes.Abb Then Return mEngNamen(i)
        Return mGerNamen(i)
    End Function

    ''' <summary>
    ''' The program's own IO names, plus the KRC system names of kuka_con.mdb ($IN, $OUT, ...).
    ''' </summary>
    Private Shared Function ioTypeOf(ByVal aName As String) As IoTypes
        ' The program's own lookup wins, and the KRC system names are tried only when it gives
        ' none, so "CYCFLAG" ends up as digitF if getIoType does not know it.
        Dim aType As IoTypes = AllScanner.getIoType(aName)
        If aType <> IoTypes.none Then Return aType
        Select Case aName.ToUpper
            Case "OUT" : Return IoTypes.digitOut
            Case "IN" : Return IoTypes.digitIn
            Case "FLAG" : Return IoTypes.digitM
            Case "CYCFLAG" : Return IoTypes.digitF
            Case "TIMER" : Return IoTypes.anat
            Case "ANIN" : Return IoTypes.anain
            Case "ANOUT" : Return IoTypes.anaout
        End Select
        Return IoTypes.none
    End Function

    ''' <summary>
    ''' A number above 4096 or one that does not parse as Integer, an empty text, or a type without
    ''' an array changes nothing; otherwise the text replaces what the slot held, so later sources
    ''' win, and "007" goes to slot 7.
    ''' </summary>
    Private Sub setText(ByVal aType As IoTypes, ByVal aNumber As String, ByVal aText As String)
        Dim anArray As String() = getArray(aType)
        Dim n As Integer
        If anArray IsNot Nothing AndAlso Integer.TryParse(aNumber, n) AndAlso n <= mMaxIo AndAlso aText <> "" Then anArray(n) = aText
    End Sub

    ''' <summary>
    ''' aIndex2 is the second index of a Fanuc PR[n,i]; the text belongs to the register n.
    ''' </summary>
    Public Function getLangtext(ByVal aType As IoTypes, ByVal aNumber As Integer, ByVal aIndex2 As Integer) As String
        Dim anArray As String() = getArray(aType)
        ' An unmapped type, a number outside 0 to 4096 or a slot never set all give an empty
        ' string, never Nothing.
        If anArray Is Nothing OrElse aNumber < 0 OrElse aNumber > mMaxIo Then Return ""
        Return If(anArray(aNumber), "")
    End Function

    ''' <summary>
    ''' By name for ABB signals ("doGripper"), by number for the KRC folds ("12").
    ''' </summary>
    Public Function getLangtextAbb(ByVal aType As IoTypes, ByVal aName As String) As String
        Dim n As Integer
        ' A numeric name such as " 12 " goes to the numbered arrays; a signal name is looked up
        ' trimmed and, through the comparer the dictionaries are built with, regardless of case.
        If Integer.TryParse(aName.Trim, n) Then Return getLangtext(aType, n, -1)
        Dim aList As SortedDictionary(Of String, String) = Nothing
        Dim aText As String = ""
        If mAbbTexte.TryGetValue(aType, aList) AndAlso aList.TryGetValue(aName.Trim, aText) Then Return aText
        Return ""
    End Function

    Public Sub RefreshTree()
        ' The tree is rebuilt from scratch, and BeginUpdate and EndUpdate keep it from redrawing
        ' once per node.
        BeginUpdate()
        Nodes.Clear()
        Dim aRoot As TreeNode = Nodes.Add(LTTTree)
        For i As Integer = 0 To mTypen.Length - 1
            Dim aTypeNode As New TreeNode()
            Dim anArray As String() = getArray(mTypen(i))
            For n As Integer = 0 To mMaxIo
                ' The node key is the bare IO name, e.g. "A12", which searchSelected uses as
                ' search text; the shown text adds two spaces and the long text, and numbers come
                ' out in ascending order.
                If anArray(n) <> "" Then aTypeNode.Nodes.Add(ioName(i) & n, ioName(i) & n & "  " & anArray(n))
            Next
            Dim aList As SortedDictionary(Of String, String) = Nothing
            ' ABB signals follow the numbered entries of the same type, sorted by name.
            If mAbbTexte.TryGetValue(mTypen(i), aList) Then
                For Each anEntry As KeyValuePair(Of String, String) In aList
                    aTypeNode.Nodes.Add(anEntry.Key, anEntry.Key & "  " & anEntry.Value)
                Next
            End If
            aTypeNode.Text = ioName(i) & " (" & aTypeNode.Nodes.Count & ")"
            ' The count in the type node's text covers both kinds of entry, and types with no
            ' entries are left out.
            If aTypeNode.Nodes.Count > 0 Then aRoot.Nodes.Add(aTypeNode)
        Next
        aRoot.Expand()
        EndUpdate()
    End Sub

    ''' <summary>
    ''' Fanuc programs write "DO[12:text]", so "DO12" is searched as "DO[12". Macro and UP names and
    ''' anything else stay as they are.
    ''' </summary>
    Public Function createSearchText(ByVal aText As String) As String
        ' Only a letters-then-digits name is rewritten; "DO007" becomes "DO[7" because the digits
        ' go through Integer.Parse.
        Dim m As Match = Regex.Match(aText.Trim, "^([A-Za-z]+)(\d+)$")
        If Not m.Success Then Return aText
        Dim aType As IoTypes = ioTypeOf(m.Groups(1).Value)
        If aType = IoTypes.none Or aType = IoTypes.makro Or aType = IoTypes.up Then Return aText
        Return m.Groups(1).Value & "[" & Integer.Parse(m.Groups(2).Value)
    End Function

    Private Sub searchSelected()
        ' Only leaves act: the root and the type nodes have children or an empty Name, because
        ' they were added by text alone.
        If SelectedNode Is Nothing OrElse SelectedNode.Nodes.Count > 0 OrElse SelectedNode.Name = "" Then Exit Sub
        If mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then
            Globals.mMDIParent.mSettings.Suchtext = createSearchText(SelectedNode.Name)
        Else
            Globals.mMDIParent.mSettings.Suchtext = SelectedNode.Name
        End If
        mMainForm.ContextSearch()
    End Sub

    ''' <summary>
    ''' Reads mMainForm.mLangTextQuelle afresh. The IO texts are cleared first; macro, UP and
    ''' register texts come from their own loaders and stay. False if the source is missing or
    ''' unreadable.
    ''' </summary>
    Public Function loadLangtexte() As Boolean
        ' The IO arrays are cleared before the source is checked, so a missing source leaves them
        ' empty instead of holding the previous texts.
        For Each aType As IoTypes In mTypen
            If aType <> IoTypes.makro And aType <> IoTypes.up And aType <> IoTypes.numreg And aType <> IoTypes.posreg Then
                Array.Clear(getArray(aType), 0, mMaxIo + 1)
            End If
        Next
        mAbbTexte.Clear()
        If mMainForm.mLangTextQuelle = "" OrElse Not File.Exists(mMainForm.mLangTextQuelle) Then Return False
        Return addLangtexte(mMainForm.mLangTextQuelle)
    End Function

    ''' <summary>
    ''' Adds the texts of a further source; entries it holds replace the ones loaded before.
    ''' </summary>
    Public Function addLangtexte(ByVal aFilename As String) As Boolean
        Try
            ' The extension picks the parser: .mdb goes to readMdb, .cfg to the EIO.cfg reader,
            ' and anything else is read as a text list line by line; errors from readMdb,
            ' including the missing provider, end here with a message and False.
            Select Case Path.GetExtension(aFilename).ToLower
                Case ".mdb" : readMdb(aFilename)
                Case ".cfg" : Return loadLangTexteFromEioCfg(aFilename)
                Case Else
                    For Each aLine As String In File.ReadAllLines(aFilename, System.Text.Encoding.Default)
                        Dim m As Match = mRxEintrag.Match(aLine)
                        ' A line that does not match, or whose prefix ioTypeOf does not know,
                        ' reaches setText with a type that has no array and is dropped.
                        If m.Success Then setText(ioTypeOf(m.Groups(1).Value), m.Groups(2).Value, textOf(m.Groups(3).Value))
                    Next
            End Select
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & aFilename)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "[Greifer zu] Folge 3" and "= 'Greifer zu'" give the bracketed or quoted part, "&lt;Tab&gt;Greifer
    ''' zu;x" the part up to the next tab, semicolon or "]".
    ''' </summary>
    Private Shared Function textOf(ByVal aRest As String) As String
        ' Leading separators go first, so "= 'Greifer zu'" becomes "'Greifer zu'" and ";Text"
        ' becomes "Text".
        aRest = aRest.TrimStart(" "c, vbTab(0), ":"c, "="c, ";"c, ","c)
        If aRest = "" Then Return ""
        If "['""".Contains(aRest(0)) Then
            ' The closing mark is searched from index 1: in "[Greifer zu] Folge 3" it is at 11,
            ' giving Substring(1, 10) = "Greifer zu"; without a closing mark the rest after the
            ' opener is used.
            Dim ende As Integer = aRest.IndexOf(If(aRest(0) = "[", "]"c, aRest(0)), 1)
            Return If(ende < 0, aRest.Substring(1), aRest.Substring(1, ende - 1)).Trim
        End If
        Return aRest.Split(vbTab(0), ";"c, "]"c)(0).Trim
    End Function

    ''' <summary>
    ''' kuka_con.mdb: every table is read; a row whose field holds only an IO name ("$OUT[12]",
    ''' "OUT_12", "A12") gives that IO the last other non-empty text field of the row.
    ''' </summary>
    Private Sub readMdb(ByVal aFilename As String)
        ' Without the provider (64-bit process, Mono) OleDbConnection may throw from its finalizer.
        If Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Microsoft.Jet.OLEDB.4.0") Is Nothing Then
            Throw New Exception("Microsoft.Jet.OLEDB.4.0: nicht installiert / not installed")
        End If
        Using aCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & aFilename)
            aCon.Open()
            ' The "TABLE" restriction limits the walk to user tables, leaving out system tables
            ' and views.
            Dim aTables As DataTable = aCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            For Each aTable As DataRow In aTables.Rows
                ' The brackets keep table names that contain spaces valid in the SELECT.
                Using aCmd As New OleDbCommand("SELECT * FROM [" & CStr(aTable("TABLE_NAME")) & "]", aCon)
                    Using aReader As OleDbDataReader = aCmd.ExecuteReader()
                        While aReader.Read()
                            Dim aKey As Match = Nothing
                            Dim aText As String = ""
                            For i As Integer = 0 To aReader.FieldCount - 1
                                ' TryCast gives Nothing for numbers, dates and DBNull, so only
                                ' string fields count.
                                Dim aValue As String = TryCast(aReader(i), String)
                                If aValue Is Nothing OrElse aValue.Trim = "" Then Continue For
                                Dim m As Match = mRxEintrag.Match(aValue.Trim)
                                ' Only the first field that is nothing but a known IO name becomes
                                ' the key; every other non-empty field overwrites aText, so for
                                ' the row {"$OUT[12]", "Greifer", "Kommentar"} the text is
                                ' "Kommentar".
                                If aKey Is Nothing AndAlso m.Success AndAlso m.Groups(3).Value = "" AndAlso ioTypeOf(m.Groups(1).Value) <> IoTypes.none Then
                                    aKey = m
                                Else
                                    aText = aValue.Trim
                                End If
                            Next
                            ' Rows without such a key are ignored, and an empty aText leaves any
                            ' existing text in place.
                            If aKey IsNot Nothing Then setText(ioTypeOf(aKey.Groups(1).Value), aKey.Groups(2).Value, aText)
                        End While
                    End Using
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' ABB: the EIO_SIGNAL entries of EIO.cfg (lines continued by a trailing "\"), -Name and
    ''' -SignalType give the signal, -SignalLabel or -Label its text.
    ''' </summary>
    Public Function loadLangTexteFromEioCfg(ByVal aFilename As String) As Boolean
        Try
            ' A backslash, optional blanks and a line break become one space, so each signal's
            ' attributes end up on one line before the split.
            Dim aContent As String = Regex.Replace(File.ReadAllText(aFilename, System.Text.Encoding.Default), "\\[ \t]*\r?\n", " ")
            Dim rxName As New Regex("-Name\s+""([^""]*)""")
            Dim rxType As New Regex("-SignalType\s+""(\w+)""")
            Dim rxLabel As New Regex("-(?:SignalLabel|Label)\s+""([^""]*)""")
            ' Splitting on LF alone leaves a CR at each line end, which the regexes below do not
            ' depend on.
            For Each aLine As String In aContent.Split(ControlChars.Lf)
                Dim mName As Match = rxName.Match(aLine)
                Dim mType As Match = rxType.Match(aLine)
                ' A signal needs both -Name and -SignalType, and a type that getIoType does not
                ' know is skipped.
                If Not (mName.Success And mType.Success) Then Continue For
                Dim aType As IoTypes = AllScanner.getIoType(mType.Groups(1).Value.ToUpper)
                If aType = IoTypes.none Then Continue For
                If Not mAbbTexte.ContainsKey(aType) Then mAbbTexte(aType) = New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                ' Without a label the empty group value is stored, so the signal still shows in
                ' the tree with no text; a repeated name replaces the earlier entry.
                mAbbTexte(aType)(mName.Groups(1).Value) = rxLabel.Match(aLine).Groups(1).Value
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & aFilename)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fanuc NUMREG.VA / POSREG.VA: "[n] = value  'comment'" and "[group,n] = 'comment'"; only
    ''' group 1 is kept.
    ''' </summary>
    Private Sub loadVa(ByVal aFilename As String, ByVal aType As IoTypes)
        ' The register texts are cleared even when the file is missing, so each load shows only
        ' that file's comments.
        Array.Clear(getArray(aType), 0, mMaxIo + 1)
        If Not File.Exists(aFilename) Then Exit Sub
        ' "[1,5] = 0  'Teile'" gives group 1, register 5 and "Teile"; "[2,5] = ..." is skipped,
        ' and lines without a quoted comment do not match.
        Dim rxEntry As New Regex("^\s*\[(?:(\d+),)?(\d+)\]\s*=[^']*'([^']*)'")
        Try
            For Each aLine As String In File.ReadAllLines(aFilename, System.Text.Encoding.Default)
                Dim m As Match = rxEntry.Match(aLine)
                If m.Success AndAlso (Not m.Groups(1).Success OrElse m.Groups(1).Value = "1") Then
                    setText(aType, m.Groups(2).Value, m.Groups(3).Value.Trim)
                End If
            Next
        Catch ex As Exception
            ' A read error keeps what was set before it and only shows a message.
            MsgBox(ex.Message & vbCrLf & aFilename)
        End Try
    End Sub

    Public Sub loadLangTextsNumreg(ByVal aFilename As String)
        loadVa(aFilename, IoTypes.numreg)
    End Sub

    Public Sub loadLangTextsPosreg(ByVal aFilename As String)
        loadVa(aFilename, IoTypes.posreg)
    End Sub

    ''' <summary>
    ''' The comment of every program "&lt;aPrefix&gt;&lt;n&gt;&lt;aExt&gt;" in the folders, read by the project tree.
    ''' </summary>
    Private Sub loadProgTexte(ByVal aType As IoTypes, ByVal aPrefix As String, ByVal aExt As String, ByVal ParamArray someFolders As String())
        Array.Clear(getArray(aType), 0, mMaxIo + 1)
        ' For "up" and ".src" the pattern is ^up(\d+)\.src$, ignoring case: "UP12.SRC" gives 12,
        ' and "up12_alt.src" gives nothing.
        Dim rxName As New Regex("^" & aPrefix & "(\d+)\" & aExt & "$", RegexOptions.IgnoreCase)
        For Each aFolder As String In someFolders
            ' Missing folders are skipped; when two folders hold the same number, the later
            ' folder's non-empty comment wins.
            If Not Directory.Exists(aFolder) Then Continue For
            For Each aFile As String In Directory.GetFiles(aFolder)
                Dim m As Match = rxName.Match(Path.GetFileName(aFile))
                If m.Success Then setText(aType, m.Groups(1).Value, mMainForm.mProjectTree.getComment(aFile).Trim)
            Next
        Next
    End Sub

    Public Sub loadUpTexte()
        ' KRC archives read .src files from fixed subfolders of the unpacked archive, while the
        ' two Fanuc loaders below read .ls files from its root and its ENGLISH folder.
        loadProgTexte(IoTypes.up, "up", ".src", Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\UPs"))
    End Sub

    Public Sub loadMakroTexte5()
        loadProgTexte(IoTypes.makro, "makro", ".src", Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Makros"))
    End Sub

    Public Sub loadUpTexteF()
        loadProgTexte(IoTypes.up, "up", ".ls", mMainForm.mUnzippedPath, Path.Combine(mMainForm.mUnzippedPath, "ENGLISH"))
    End Sub

    Public Sub loadMakroTexteF()
        loadProgTexte(IoTypes.makro, "makro", ".ls", mMainForm.mUnzippedPath, Path.Combine(mMainForm.mUnzippedPath, "ENGLISH"))
    End Sub

    ''' <summary>
    ''' Writes every text as "&lt;IO&gt;&lt;n&gt;&lt;Tab&gt;text" (ABB: "&lt;signal&gt;&lt;Tab&gt;text"), the form
    ''' addLangtexte reads back.
    ''' </summary>
    Public Sub saveLangtexte()
        Dim aDlg As New SaveFileDialog
        aDlg.Title = LTTSaveIOs
        aDlg.Filter = "Langtexte (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        If aDlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim aText As New System.Text.StringBuilder
        For i As Integer = 0 To mTypen.Length - 1
            Dim anArray As String() = getArray(mTypen(i))
            For n As Integer = 0 To mMaxIo
                ' One line per text, e.g. "A12<Tab>Greifer zu", in the order of mTypen and by
                ' ascending number, with the prefix that ioName gives for the current archive
                ' type.
                If anArray(n) <> "" Then aText.Append(ioName(i) & n & vbTab & anArray(n) & vbCrLf)
            Next
            Dim aList As SortedDictionary(Of String, String) = Nothing
            If mAbbTexte.TryGetValue(mTypen(i), aList) Then
                For Each anEntry As KeyValuePair(Of String, String) In aList
                    aText.Append(anEntry.Key & vbTab & anEntry.Value & vbCrLf)
                Next
            End If
        Next
        Try
            ' The file is written with the default encoding, the same one the text readers use.
            File.WriteAllText(aDlg.FileName, aText.ToString, System.Text.Encoding.Default)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & aDlg.FileName)
        End Try
    End Sub

    Public Sub openExternWith()
        Dim laStartInfo As New ProcessStartInfo
        laStartInfo.FileName = "RUNDLL32.EXE"
        ' Opens the Windows "Open with" dialog for the current source through rundll32, so the
        ' user can choose the program.
        laStartInfo.Arguments = "shell32.dll,OpenAs_RunDLL " + mMainForm.mLangTextQuelle
        Try
            Process.Start(laStartInfo)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub reload()
        ' The order matters: the tree is built from the freshly loaded arrays, and the main form
        ' is told only after both steps are done.
        loadLangtexte()
        RefreshTree()
        mMainForm.OnLangtexteChanged()
    End Sub
End Class
