Imports System.IO

''' <summary>
''' Reads the tool table of a `$config.dat` file into one `ToolData` per tool. It then shows the
''' fields of whichever tool `ToolNo` selects through properties. The attributes group those
''' properties into categories and mark every one except `ToolNo` as read-only for a property grid.
''' </summary>
Public Class MadaToolPropertyClass


    ''' <summary>
    ''' Tool count parsed from the first `INT MAX_TOOL` line. It decides how many `ToolData` entries
    ''' exist, so every later tool index must lie between 1 and this value.
    ''' </summary>
    Public mToolsCount As Integer
    ''' <summary>
    ''' Full path to the config file. It is built once in the constructor and read only by
    ''' `loadToolData`.
    ''' </summary>
    Private mToolFileName As String
    ''' <summary>
    ''' All tools in number order: the tool with number n sits at index n - 1. Every parsing pass
    ''' and the `ToolNo` setter depend on that mapping.
    ''' </summary>
    Public mToolDatas As List(Of ToolData) = New List(Of ToolData)
    ''' <summary>
    ''' The selected tool that every property getter reads. It stays Nothing until `ToolNo` is set
    ''' to a valid number, and a getter called before that throws `NullReferenceException`.
    ''' </summary>
    Private mToolData As ToolData

    ''' <summary>
    ''' Raw text values for one tool, kept as strings exactly as cut from the file. Fields with no
    ''' matching line stay Nothing, and a second matching line for the same tool appends its text to
    ''' the first.
    ''' </summary>
    Public Class ToolData
        Public mToolName As String
        ''' <summary>
        ''' The six TCP values, filled by position from the first through sixth numbers after the
        ''' index on a `TOOL_DATA` line.
        ''' </summary>
        Public mTCPX As String
        Public mTCPY As String
        Public mTCPZ As String
        Public mTCPA As String
        Public mTCPB As String
        Public mTCPC As String
        ''' <summary>
        ''' The six load values, filled from the second through seventh numbers after the index on a
        ''' `LOAD_DATA` line.
        ''' </summary>
        Public mLoadX As String
        Public mLoadY As String
        Public mLoadZ As String
        Public mLoadA As String
        Public mLoadB As String
        Public mLoadC As String
        ''' <summary>
        ''' First number after the index on a `LOAD_DATA` line; `mLastX` to `mLastZ` take the eighth
        ''' to tenth.
        ''' </summary>
        Public mLast As String
        Public mLastX As String
        Public mLastY As String
        Public mLastZ As String
        ''' <summary>
        ''' Assigned once when the list is built (index + 1), so it always matches the tool's
        ''' position in `mToolDatas`.
        ''' </summary>
        Public mToolNo As Integer
        ''' <summary>
        ''' Everything after the `=` on a `TOOL_TYPE` line, taken verbatim.
        ''' </summary>
        Public mType As String
    End Class

    ''' <summary>
    ''' Loads the whole table first, then selects tool 1 so the property getters have a tool to
    ''' read. The Boolean returned by `loadToolData` is not checked here.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)

        ' The path is joined by plain concatenation, so `unzippedFolder` is expected without a
        ' trailing backslash.
        mToolFileName = unzippedFolder & "\KRC\R1\System\$config.dat"

        loadToolData()

        ' If the file had no `MAX_TOOL` line or could not be read, the list is empty and selecting
        ' tool 1 throws `ArgumentOutOfRangeException`. The handler shows it and leaves `mToolData`
        ' as Nothing.
        Try
            ToolNo = 1
        Catch ex As Exception
            MsgBox("Fehler in Mada-Tools" & vbCrLf & ex.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns a new list holding only tools that differ from the default pattern; `mToolDatas`
    ''' itself is not changed. Example: tool 3 named `T3`, with every coordinate `0.0` and `mLast`
    ''' `-1.0`, is left out. Renaming it or setting any single value keeps it.
    ''' </summary>
    Public Function skipEmptyTools() As List(Of ToolData)
        Dim result As List(Of ToolData) = New List(Of ToolData)

        ' `add` is reset for each tool, and any one differing field is enough to keep that tool.
        Dim add As Boolean = False
        Dim count As Integer = 0
        For Each tool In mToolDatas
            add = False
            count += 1

            ' The expected default name comes from the tool's position in the list, which equals
            ' `mToolNo` because the list is built in order.
            Dim varStr As String = "T" & count.ToString

            ' These are exact string comparisons, so text like `0` or `0.00` counts as different
            ' from `0.0`. A field that was never filled is Nothing, which VB compares as an empty
            ' string, so that tool is also kept.
            If (Not tool.mToolName = varStr) Then add = True

            If (Not tool.mLastX = "0.0") Then add = True
            If (Not tool.mLastY = "0.0") Then add = True
            If (Not tool.mLastZ = "0.0") Then add = True

            If (Not tool.mLoadA = "0.0") Then add = True
            If (Not tool.mLoadB = "0.0") Then add = True
            If (Not tool.mLoadC = "0.0") Then add = True
            If (Not tool.mLoadX = "0.0") Then add = True
            If (Not tool.mLoadY = "0.0") Then add = True
            If (Not tool.mLoadZ = "0.0") Then add = True

            If (Not tool.mTCPA = "0.0") Then add = True
            If (Not tool.mTCPB = "0.0") Then add = True
            If (Not tool.mTCPC = "0.0") Then add = True
            If (Not tool.mTCPX = "0.0") Then add = True
            If (Not tool.mTCPY = "0.0") Then add = True
            If (Not tool.mTCPZ = "0.0") Then add = True

            ' The default for `mLast` is `-1.0`, not `0.0`.
            If (Not tool.mLast = "-1.0") Then add = True

            If (add = True) Then result.Add(tool)

        Next
        Return result
    End Function

    ''' <summary>
    ''' Parses the file in separate passes over all lines, one pass per key: `MAX_TOOL`,
    ''' `TOOL_NAME`, `TOOL_DATA`, `LOAD_DATA` and `TOOL_TYPE`. The first pass has to build the list
    ''' before the others index into it; the order of lines inside the file does not matter. Any
    ''' exception stops all remaining parsing, shows a message box and returns False, and tools
    ''' already filled keep their values.
    ''' </summary>
    Private Function loadToolData() As Boolean

        ' The characters treated as part of a number. Every scan below alternates between skipping
        ' to the first of these and collecting a run of them, so the labels, brackets and commas
        ' between values are ignored. The order of the values is all that assigns them to fields.
        Dim helpString As String = "-.0123456789#"
        Dim i As Integer = 0

        ' Clearing first means a repeated call starts from fresh, empty `ToolData` objects instead
        ' of appending to old text.
        mToolDatas.Clear()

        Dim lines As New List(Of String)

        Try
            ' The file is read fully into memory because the parsing below walks the lines several
            ' times.
            Dim aStream As New FileStream(mToolFileName, FileMode.Open, FileAccess.Read)
            Dim aReader As New StreamReader(aStream)
            Do While aReader.Peek <> -1
                lines.Add(aReader.ReadLine())
            Loop
            aReader.Close()
            aStream.close()

            Dim toolname As String = "TOOL_NAME"
            Dim toolData As String = "TOOL_DATA"
            Dim loadData As String = "LOAD_DATA"
            Dim toolType As String = "TOOL_TYPE"

            ' Only the first `INT MAX_TOOL` line counts; the `Exit For` after building the list
            ' ends this pass.
            For Each line As String In lines
                If (line.StartsWith("INT MAX_TOOL")) Then
                    ' The number search starts at the `=`. Example: `INT MAX_TOOL=16` collects
                    ' `16`, so 16 tools are created with numbers 1 to 16. A line without `=` is
                    ' skipped, and the pass moves on to look for another `MAX_TOOL` line.
                    i = line.IndexOf("=")
                    If (i > 0) Then
                        For i = i To line.Length - 1
                            If (helpString.Contains(line(i))) Then Exit For
                        Next

                        Dim zahl As String = ""

                        For i = i To line.Length - 1
                            if (Not helpString.Contains(line(i))) then
                                Exit For
                            end if

                            zahl &= line(i)
                        Next
                        ' `Integer.Parse` throws if no number characters followed the `=`, and the
                        ' handler below catches it.
                        mToolsCount = Integer.Parse(zahl)

                        For i = 0 To mToolsCount - 1
                            Dim varToolData As New ToolData
                            varToolData.mToolNo = i + 1
                            mToolDatas.Add(varToolData)
                        Next
                        Exit For
                    End If
                End If
            Next

            ' Example: for a line like `TOOL_NAME[3,]="Grip"`, the first number run is `3`. It
            ' selects index 2, and the text between the first pair of double quotes after `=` is
            ' appended to that tool's name.
            For Each line As String In lines
                If line.StartsWith(toolname) Then

                    Dim count As String = ""
                    Dim varToolData As ToolData

                    ' The key itself holds no number characters, so the first run found in the
                    ' line is the tool index.
                    For i = 0 To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        count &= line(i)
                    Next

                    ' `count` is a string. Subtracting 1 converts it implicitly, so `"3"` becomes
                    ' index 2. An empty or out-of-range index throws and ends parsing through the
                    ' outer handler.
                    varToolData = mToolDatas(CInt(count - 1))

                    i = line.IndexOf("=")

                    If (i > 0) Then
                        ' Moves `i` onto the opening quote. The increment below steps past it so
                        ' the collected name excludes both quotes.
                        For i = i To line.Length - 1
                            If (line(i) = """") Then Exit For

                        Next

                        i += 1

                        For i = i To line.Length - 1
                            If (line(i) = """") Then Exit For
                            varToolData.mToolName &= line(i)
                        Next
                    End If
                End If
            Next

            For Each line As String In lines
                ' After the index, six number runs are read in turn into TCP X, Y, Z, A, B and C.
                ' Any letters such as axis labels between them are skipped, so only their order
                ' matters.
                If line.StartsWith(toolData) Then

                    Dim count As String = ""
                    Dim varToolData As ToolData

                    For i = 0 To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        count &= line(i)
                    Next

                    ' After the index run, `i` sits on the first character that is not a number
                    ' character. The increment moves one past it before the next skip begins.
                    varToolData = mToolDatas(CInt(count - 1))

                    i += 1

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPX &= line(i)
                    Next

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPY &= line(i)
                    Next

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPZ &= line(i)
                    Next

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPA &= line(i)
                    Next

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPB &= line(i)
                    Next

                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mTCPC &= line(i)
                    Next
                End If
            Next

            ' After the index, ten number runs are read in this order: `mLast`, then load X, Y, Z,
            ' A, B, C, then `mLastX`, `mLastY`, `mLastZ`.
            For Each line As String In lines
                If line.StartsWith(loadData) Then
                    ' The scan starts at index 8, the last character of the key. No number
                    ' characters precede it, so the first run found is still the tool index.
                    i = loadData.Length - 1

                    Dim count As String = ""

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        count &= line(i)
                    Next

                    ' The same string-minus-one index conversion as in the other passes; a bad
                    ' index ends parsing through the handler.
                    Dim varToolData = mToolDatas(CInt(count - 1))

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLast &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadX &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadY &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadZ &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadA &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadB &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLoadC &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLastX &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLastY &= line(i)
                    Next

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        varToolData.mLastZ &= line(i)
                    Next
                End If

            Next
            ' The type is everything after the first `=` on the line, taken character by character
            ' with no number filtering.
            For Each line As String In lines
                If line.StartsWith(toolType) Then
                    ' The starting offset comes from the length of `LOAD_DATA`. That key is as
                    ' long as `TOOL_TYPE`, so the scan starts on the last character of this line's
                    ' key as well.
                    i = loadData.Length - 1

                    Dim count As String = ""

                    'soweit aufzählen, bis eine Zahl kommt
                    For i = i To line.Length - 1
                        If (helpString.Contains(line(i))) Then Exit For
                    Next

                    'Alle Zahlen in Countcollector sammeln bis es eine Keine Zahle mehr ist
                    For i = i To line.Length - 1
                        If (Not helpString.Contains(line(i))) Then Exit For
                        count &= line(i)
                    Next


                    ' Selects the tool whose type is filled; the index rules are the same as in
                    ' the other passes.
                    Dim varToolData = mToolDatas(CInt(count - 1))

                    'SOWEIT AUFZÄHLEN, BIS EIN = KOMMT
                    i = line.IndexOf("=")

                    'Das = hier wegaufzählen, es muss ja nicht vorhanden sein
                    i += 1

                    ' When the line has no `=`, `IndexOf` returns -1 and the increment makes `i`
                    ' 0. The test then fails and the type stays Nothing.
                    If (i > 0) Then
                        'Alle BUCHSTABEN BIS ZUM ENDE SAMMELN
                        For i = i To line.Length - 1
                            ' Spaces and any trailing text after the `=` are copied too, and a
                            ' repeated line for the same tool appends to the earlier value.
                            varToolData.mType &= line(i)
                        Next
                    End If

                End If
            Next

        Catch ex As Exception
            ' Reports file-open errors as well as parse errors; lines processed before the failure
            ' keep their effect on the list.
            MsgBox(ex.Message)
            Return False
        End Try

        ' Reached only when every pass finished without an exception.
        Return True

    End Function

    ''' <summary>
    ''' Every property from here on reads one field of the tool chosen through `ToolNo`. Each setter
    ''' discards its value, and the `ReadOnly(True)` attribute has a property grid show the value as
    ''' not editable.
    ''' </summary>
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Toolname")> _
    Public Property ToolName() As String
        Get
            Return mToolData.mToolName
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_X() As String
        Get
            Return mToolData.mTCPX
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_Y() As String
        Get
            Return mToolData.mTCPY
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_Z() As String
        Get
            Return mToolData.mTCPZ

        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_A() As String
        Get
            Return mToolData.mTCPA
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_B() As String
        Get
            Return mToolData.mTCPB
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("TCP")> _
    Public Property TCP_C() As String
        Get
            Return mToolData.mTCPC

        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_X() As String
        Get
            Return mToolData.mLoadX
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_Y() As String
        Get
            Return mToolData.mLoadY
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_Z() As String
        Get
            Return mToolData.mLoadZ
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_A() As String
        Get
            Return mToolData.mLoadA
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_B() As String
        Get
            Return mToolData.mLoadB
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Load_C() As String
        Get
            Return mToolData.mLoadC
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Returns the first value parsed from the tool's `LOAD_DATA` line.
    ''' </summary>
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Last() As String
        Get
            Return mToolData.mLast
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Last_X() As String
        Get
            Return mToolData.mLastX
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Last_Y() As String
        Get
            Return mToolData.mLastY
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Load")> _
    Public Property Last_Z() As String
        Get
            Return mToolData.mLastZ

        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    ''' <summary>
    ''' Returns the raw text after `=` from the tool's `TOOL_TYPE` line, or Nothing if there was no
    ''' such line.
    ''' </summary>
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Type")> _
    Public Property Type() As String
        Get
            Return mToolData.mType
        End Get

        Set(ByVal Value As String)
        End Set
    End Property
    ''' <summary>
    ''' The only property marked editable, so a property grid can switch the displayed tool.
    ''' Changing it changes what every other getter returns.
    ''' </summary>
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Category("Toolnummer")> _
    Public Property ToolNo() As Integer
        Get
            Return mToolData.mToolNo
        End Get

        Set(ByVal value As Integer)
            ' Tool numbers count from 1, so `ToolNo = 3` selects index 2. Values of 0 or below are
            ' ignored and keep the current tool, while a value above the tool count throws
            ' `ArgumentOutOfRangeException`.
            If (value > 0) Then mToolData = mToolDatas(value - 1)
        End Set
    End Property

End Class
