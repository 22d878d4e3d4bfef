' Rebuilds a fold start line from one source row of a robot program. handleMovRow picks a handler
' by mMovType. Each handler first calls a parse method that reads the row into mSpsValues, then a
' create method that reads mSpsValues back by position and rewrites mSrcUnit.mStartLine, sometimes
' also replacing mSrcUnit.mSrcUnits. The parse step must run first, and the create step depends on
' the exact order in which the parse step added the values. The parsing helpers walk the row with
' a character index, skip spaces and throw an Exception on unexpected text, so a failing row
' leaves the start line untouched.
Partial Public Class MovUnitKrc
    ''' <summary>
    ''' Holds the parameters of one motion row, each field kept as text; createCdParaLines checks
    ''' the cont and arctyp values of mMovValues.
    ''' </summary>
    Public Structure tMovDat
        Public movType As String
        Public coord1 As String
        Public coord2 As String
        Public cont As String
        Public vel As String
        Public pdat As String
        Public arctyp As String
        Public prog As String
        Public weldset As String
        Public comment As String
        Public toolno As String
        Public toolname As String
        Public baseno As String
        Public basename As String
        Public exttcp As String
        Public cd As String
    End Structure
    ''' <summary>
    ''' handleMovRow dispatches on these values. LinA20Sw, CircA20Sw, LinA20Off and CircA20Off have
    ''' no case there, so they fall to Case Else and leave the row unchanged.
    ''' </summary>
    Public Enum movTypes
        Ptp
        Lin
        Circ
        Spline
        Spl
        Slin
        Scirc
        PtpA20
        LinA20
        CircA20
        LinA20Sw
        CircA20Sw
        LinA20Off
        CircA20Off
        Wait
        Waitfor
        Out
        Pulse
        Synout
        Synpulse
        Ibus
        Anout
        Anouton
        Torqmon
        Stamp
        Comment
        Noteditable
    End Enum

    ''' <summary>
    ''' Fills mSpsValues as follows: index 0 is "TORQMON", index 1 is "SetLimits" or "SetDefault",
    ''' and for SetLimits the values that parseAxis adds for axes 1 to 6. createTorqmonStartLine
    ''' reads these back as mSpsValues(2) to mSpsValues(7).
    ''' </summary>
    Public Function parseTorqmonValues(ByVal bRow As String) As Boolean
        'row schrubben
        Dim kStr As String
        mSpsValues.Clear()

        'Schlüsselwort TORQMON ist vorhanden?
        Dim x As Integer = 0
        ' Works on an upper-cased copy so that keyword and type matching ignore case.
        kStr = bRow.ToUpper
        x = kStr.IndexOf("TORQMON")
        ' The keyword must start within the first 20 characters. For example, "  torqmon
        ' SetDefault" is found at index 2 and accepted, while a keyword starting at index 25
        ' throws.
        If (x >= 0) And (x < 20) Then
            mSpsValues.Add("TORQMON")
        Else
            Throw New Exception("'TORQMON' expected")
        End If
        ' Moves past the 7 letters of TORQMON. The For loops below reuse x as their counter, so
        ' each scan continues where the last one stopped.
        x = x + 7

        'Torqmon Typ bestimmen
        Dim sText As String
        For x = x To kStr.Length - 1
            If kStr(x) <> " " Then Exit For
        Next
        sText = ""
        ' Collects the run of gZeichen characters as the type word, for example "SETLIMITS".
        For x = x To kStr.Length - 1
            If Not (gZeichen.Contains(kStr(x))) Then
                Exit For
            Else
                sText &= kStr(x)
            End If
        Next
        ' The type is stored in mixed case because createTorqmonStartLine compares against exactly
        ' "SetLimits" and "SetDefault".
        If sText = "SETLIMITS" Then
            mSpsValues.Add("SetLimits")
            ' Skips spaces so that parseAxis starts at the first axis value.
            For x = x To kStr.Length - 1
                If kStr(x) <> " " Then Exit For
            Next

            'aktuellen Bereich ermitteln
            For c = 1 To 6
                parseAxis(x, kStr, c)
            Next
        ElseIf sText = "SETDEFAULT" Then
            mSpsValues.Add("SetDefault")
        Else
            Throw New Exception("'SetLimits' or 'SetDefault' expected")
        End If
    End Function
    ''' <summary>
    ''' Needs mSpsValues as filled by parseTorqmonValues. Both ";%" and "VTQ_" must be present in
    ''' the old start line: a missing "VTQ_" throws here, and a missing ";%" gives st = -1, which
    ''' makes Substring throw.
    ''' </summary>
    Public Sub createTorqmonStartLine()

        Dim st As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim x As Integer = mSrcUnit.mStartLine.IndexOf("VTQ_")
        If x = -1 Then Throw New Exception("'VTQ_' expected")
        ' Keeps the old text from ";%" up to but not including "VTQ_". For example, with ";%" at
        ' index 30 and "VTQ_" at index 70, aStr is the 40 characters starting at index 30.
        Dim aStr As String = mSrcUnit.mStartLine.Substring(st, x - st)

        If mSpsValues(1) = "SetLimits" Then
            mSrcUnit.mStartLine = ";FOLD TORQMON SetLimits"
            Dim Str As String = ""
            For c = 1 To 6
                ' Builds the visible fold text, for example " Axis 1: 50 % Axis 2: 60 %" and so on
                ' up to axis 6, using mSpsValues(2) to mSpsValues(7).
                Str = Str & " Axis " & c & ": " & mSpsValues(c + 1) & " %"
            Next
            mSrcUnit.mStartLine &= Str & aStr
            mSrcUnit.mStartLine &= "VTQ_LIMITS,%P 2:TQ_LIMITS"
            For c = 1 To 6
                ' The parameter numbers follow c*3+1, so axis 1 gets 4, axis 2 gets 7, and axis 6
                ' gets 19, giving ", 4:v1, 7:v2, ... , 19:v6".
                mSrcUnit.mStartLine &= ", " & c * 3 + 1 & ":" & mSpsValues(c + 1)
            Next

            'Array mit SpsUnits aufbauen und für spätere Generierung bereitstellen
            mSrcUnit.mSrcUnits.Clear()
            ' Produces "SET_TQ_VALUES (v1,v2,v3,v4,v5,v6)"; the first flag keeps a comma from
            ' appearing before v1.
            Str = "SET_TQ_VALUES ("
            Dim first As Boolean = True
            For c = 1 To 6
                If Not first Then Str &= ","
                first = False
                Str &= mSpsValues(c + 1)
            Next
            Str &= ")"
            Dim mySrcUnit As New SrcUnitKrc(Str)
            mSrcUnit.mSrcUnits.Add(mySrcUnit)
        ElseIf mSpsValues(1) = "SetDefault" Then
            ' SetDefault carries no axis values, so both the fold text and the single generated
            ' call have no arguments.
            mSrcUnit.mStartLine = ";FOLD TORQMON SetDefault" & aStr & "VTQ_DEFAULT,%P 2:TQ_DEFAULT"

            'Array mit SpsUnits aufbauen und für spätere Generierung bereitstellen
            Dim mySrcUnit As New SrcUnitKrc("SET_TQ_VALUES ( )")
            mSrcUnit.mSrcUnits.Clear()
            mSrcUnit.mSrcUnits.Add(mySrcUnit)
        End If
    End Sub
    ''' <summary>
    ''' Expects the layout shown in the comment below. It fills mSpsValues with the date and time
    ''' text at index 0, the name at index 1 and the changes text at index 2. The row must begin
    ''' with ';' at index 0.
    ''' </summary>
    Public Function parseStampRow(ByVal aRow As String) As Boolean
        'NachKommaText
        ' ";ENDFOLD ; 26.06.07 11:32        NAME: <Name> CHANGES: L"

        Dim dchars As String = ".0123456789"
        Dim zChars As String = ":0123456789"

        mSpsValues.Clear()
        Dim bCount, indexl As Integer
        Dim aText As String
        bCount = 0
        If aRow(bCount) <> ";" Then Throw New Exception("';' expected")
        For bCount = 1 To aRow.Length - 1
            If aRow(bCount) <> " " Then Exit For
        Next
        aText = ""
        ' Collects the date from dots and digits.
        For bCount = bCount To aRow.Length - 1
            If Not dchars.Contains(aRow(bCount)) Then
                Exit For
            Else
                aText = aText & aRow(bCount)
            End If
        Next

        ' Adds a space so the date and the time form one parsable string.
        aText = aText & " "

        For bCount = bCount To aRow.Length - 1
            If aRow(bCount) <> " " Then Exit For
        Next

        ' Collects the time from colons and digits, which completes a text such as "date time".
        For bCount = bCount To aRow.Length - 1
            If Not zChars.Contains(aRow(bCount)) Then
                Exit For
            Else
                aText = aText & aRow(bCount)
            End If
        Next

        ' Only checks that the text is a valid date and time under the current culture and throws
        ' if it is not; the parsed value itself is not used.
        DateTime.Parse(aText)
        mSpsValues.Add(aText)

        ' sichern NAME
        aText = getNextPara(bCount, aRow)
        ' The next token must be "NAME:". The name is then taken as the trimmed text between the
        ' current position and "CHANGES:".
        If Not aText = "NAME:" Then Throw New Exception("'NAME:' expected")
        ' sichern Namen
        indexl = aRow.IndexOf("CHANGES:")
        ' The value is added before the check on the next line. A row without "CHANGES:" therefore
        ' throws with "NAME:" already stored as a second entry.
        If indexl > 0 Then aText = aRow.Substring(bCount, indexl - bCount).Trim
        mSpsValues.Add(aText)
        If indexl = -1 Then Throw New Exception("'CHANGES:' expected")

        ' 8 is the length of "CHANGES:"; after skipping spaces, the rest of the row is the changes
        ' text, for example "L".
        bCount = indexl + 8
        For bCount = bCount To aRow.Length - 1
            If aRow(bCount) <> " " Then Exit For
        Next
        aText = aRow.Substring(bCount)
        mSpsValues.Add(aText)

        Return True
    End Function
    ''' <summary>
    ''' Keeps the old segment from ";%" up to "1:;," and rebuilds everything around it. With values
    ''' d, n and c the result is ";FOLD ; d  NAME: n CHANGES: c" followed by the kept segment and
    ''' "1:;, 2:d, 3: NAME:, 4:n, 5:CHANGES:, 6:c".
    ''' </summary>
    Public Sub createStampStartLine()
        Dim st As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim x As Integer = mSrcUnit.mStartLine.IndexOf("1:;,")
        If x = -1 Then Throw New Exception("'1:;,' expected")
        Dim aStr As String = mSrcUnit.mStartLine.Substring(st, x - st)
        mSrcUnit.mStartLine = ";FOLD ; " & mSpsValues(0) & "  NAME: " & mSpsValues(1) & " CHANGES: " & mSpsValues(2) & aStr & _
                              "1:;, 2:" & mSpsValues(0) & ", 3: NAME:, 4:" & mSpsValues(1) & ", 5:CHANGES:, 6:" & mSpsValues(2)
    End Sub
    ''' <summary>
    ''' Splits at the first ';' and stores ";" at index 0 and the text after it at index 1, leading
    ''' spaces kept. For example, "  ; hello" stores " hello".
    ''' </summary>
    Public Function parseComment(ByVal aRow As String) As Boolean
        'Text von Kommentar ermitteln
        Dim bCount As Integer
        Dim aText As String
        bCount = aRow.IndexOf(";")
        If bCount = -1 Then Throw New Exception("';' expected")
        mSpsValues.Clear()
        mSpsValues.Add(";")
        aText = aRow.Substring(bCount + 1)
        mSpsValues.Add(aText)
        Return True
    End Function
    Public Sub createCommentStartLine()
        Dim st As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        ' Searches for "2:" only after ";%", so a "2:" that appears inside the visible comment
        ' text earlier in the line is not matched.
        Dim x As Integer = If(st = -1, -1, mSrcUnit.mStartLine.IndexOf("2:", st))
        ' Without "2:" after ";%" the row is a plain comment rather than a fold, so it is rewritten
        ' as ";" plus the text.
        If x = -1 Then
            mSrcUnit.mStartLine = ";" & mSpsValues(1)
            Return
        End If
        Dim aStr As String = mSrcUnit.mStartLine.Substring(st, x - st)
        ' For the text " hello" the result is ";FOLD ; hello" followed by the kept segment and "2:
        ' hello".
        mSrcUnit.mStartLine = ";FOLD ;" & mSpsValues(1) & aStr & "2:" & mSpsValues(1)
    End Sub
    ''' <summary>
    ''' Returns a new list of generated lines for torque monitor number tmNo: one FIFO read and
    ''' three TRIGGER statements, for example "TQM_FIFO_READ(TM3)" when tmNo is 3. It does not touch
    ''' mSrcUnit.mSrcUnits; the caller decides where the lines go.
    ''' </summary>
    Public Function createCdParaLines(ByVal tmNo As Integer) As ArrayList
        Dim aList As ArrayList
        aList = New ArrayList
        Dim mySrcUnit As SrcUnitKrc = New SrcUnitKrc("TQM_FIFO_READ(TM" & tmNo & ")")
        aList.Add(mySrcUnit)
        ' For a continuous or ARC_ON motion, the first two triggers are delayed by TQM_DLY();
        ' otherwise they use DELAY=0. The swap trigger at DISTANCE=1 is the same in both branches.
        If mMovValues.cont = "CONT" Or mMovValues.arctyp = "ARC_ON" Then
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=0 DELAY=TQM_DLY() DO iTQM_TRIGGERID=" & tmNo)
            aList.Add(mySrcUnit)
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=0 DELAY=TQM_DLY() DO TQM_START_MON(TM" & tmNo & ") PRIO = -1")
            aList.Add(mySrcUnit)
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=1 DELAY=0 DO TQM_SWAP_VALUES(TM" & tmNo & ") PRIO = -1")
            aList.Add(mySrcUnit)
        Else
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=0 DELAY=0 DO iTQM_TRIGGERID=" & tmNo)
            aList.Add(mySrcUnit)
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=0 DELAY=0 DO TQM_START_MON(TM" & tmNo & ") PRIO = -1")
            aList.Add(mySrcUnit)
            mySrcUnit = New SrcUnitKrc("TRIGGER WHEN DISTANCE=1 DELAY=0 DO TQM_SWAP_VALUES(TM" & tmNo & ") PRIO = -1")
            aList.Add(mySrcUnit)
        End If
        Return aList
    End Function
#Region "Movements"
    ''' <summary>
    ''' Each handle*Row method below runs its parse method and then its create method. A parse
    ''' exception propagates before the start line changes, so True is returned only when both steps
    ''' finish.
    ''' </summary>
    Public Function handlePtpRow(ByVal aRow As String) As Boolean
        'Parameter ermitteln
        parsePtpValues(aRow)
        createPtpStartLine()
        Return True
    End Function
    Public Function handleLinRow(ByVal aRow As String) As Boolean
        parseLinValues(aRow)
        createLinStartLine()
        Return True
    End Function
    Public Function handleCircRow(ByVal aRow As String) As Boolean
        parseCircValues(aRow)
        createCircStartLine()
        Return True
    End Function
    Public Function handleSplineRow(ByVal aRow As String) As Boolean
        parseSplineRow(aRow)
        createSplineStartLine()
        Return True
    End Function
    Public Function handleSplRow(ByVal aRow As String) As Boolean
        parseSplRow(aRow)
        createSplStartLine()
        Return True
    End Function
    Public Function handleSlinRow(ByVal aRow As String) As Boolean
        parseSlinRow(aRow)
        createSlinStartLine()
        Return True
    End Function
    Public Function handleScircRow(ByVal aRow As String) As Boolean
        parseScircRow(aRow)
        createScircStartLine()
        Return True
    End Function

    ''' <summary>
    ''' The A20 variants follow the same parse-then-create pattern as the plain motions above.
    ''' </summary>
    Public Function handlePtpA20Row(ByVal aRow As String) As Boolean
        'Parameter ermitteln
        parsePtpA20Values(aRow)
        createPtpA20StartLine()
        Return True
    End Function
    Public Function handleLinA20Row(ByVal aRow As String) As Boolean
        parseLinA20Values(aRow)
        createLinA20StartLine()
        Return True
    End Function
    Public Function handleCircA20Row(ByVal aRow As String) As Boolean
        parseCircA20Values(aRow)
        createCircA20StartLine()
        Return True
    End Function
#End Region

#Region "Editable"
    Public Function handleWaitRow(ByVal aRow As String) As Boolean
        parseWaitValues(aRow)
        createWaitStartLine()
        Return True
    End Function
    Public Function handleWaitforRow(ByVal aRow As String) As Boolean
        parseWaitForValues(aRow)
        createWaitForStartLine()
        Return True
    End Function
    Public Function handleOutRow(ByVal aRow As String) As Boolean
        parseOutValues(aRow)
        createOutStartLine()
        Return True
    End Function
    Public Function handlePulseRow(ByVal aRow As String) As Boolean
        parsePulseValues(aRow)
        createPulseStartLine()
        Return True
    End Function
    Public Function handleSynoutRow(ByVal aRow As String) As Boolean
        parseSynOutValues(aRow)
        createSynOutStartLine()
        Return True
    End Function
    Public Function handleSynpulseRow(ByVal aRow As String) As Boolean
        parseSynPulseValues(aRow)
        createSynPulseStartLine()
        Return True
    End Function
    Public Function handleIbusRow(ByVal aRow As String) As Boolean
        parseIbusValues(aRow)
        createIbusStartLine()
        Return True
    End Function
    Public Function handleAnoutRow(ByVal aRow As String) As Boolean
        parseAnoutValues(aRow)
        createAnoutStartLine()
        Return True
    End Function
    Public Function handleAnoutonRow(ByVal aRow As String) As Boolean
        parseAnoutOnValues(aRow)
        createAnoutOnStartLine()
        Return True
    End Function
    Public Function handleTorqmonRow(ByVal aRow As String) As Boolean
        parseTorqmonValues(aRow)
        createTorqmonStartLine()
        Return True
    End Function
    Public Function handleStampRow(ByVal aRow As String) As Boolean
        parseStampRow(aRow)
        createStampStartLine()
        Return True
    End Function
    Public Function handleCommentRow(ByVal aRow As String) As Boolean
        parseComment(aRow)
        createCommentStartLine()
        Return True
    End Function
    ''' <summary>
    ''' Rows that cannot be edited are stored as the start line exactly as given, with no parsing.
    ''' </summary>
    Public Function handleNoteditableRow(ByVal aRow As String) As Boolean
        mSrcUnit.mStartLine = aRow
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Chooses the handler from mMovType, which must be set before this call. Types without a case
    ''' return True and leave mStartLine as it was.
    ''' </summary>
    Public Function handleMovRow(ByVal aRow As String) As Boolean

        Select Case mMovType
            Case movTypes.Ptp
                handleMovRow = handlePtpRow(aRow)
            Case movTypes.Lin
                handleMovRow = handleLinRow(aRow)
            Case movTypes.Circ
                handleMovRow = handleCircRow(aRow)
            Case movTypes.Spline
                handleMovRow = handleSplineRow(aRow)
            Case movTypes.Spl
                handleMovRow = handleSplRow(aRow)
            Case movTypes.Slin
                handleMovRow = handleSlinRow(aRow)
            Case movTypes.Scirc
                handleMovRow = handleScircRow(aRow)
            Case movTypes.PtpA20
                handleMovRow = handlePtpA20Row(aRow)
            Case movTypes.LinA20
                handleMovRow = handleLinA20Row(aRow)
            Case movTypes.CircA20
                handleMovRow = handleCircA20Row(aRow)
            Case movTypes.Wait
                handleMovRow = handleWaitRow(aRow)
            Case movTypes.Waitfor
                handleMovRow = handleWaitforRow(aRow)
            Case movTypes.Out
                handleMovRow = handleOutRow(aRow)
            Case movTypes.Pulse
                handleMovRow = handlePulseRow(aRow)
            Case movTypes.Synout
                handleMovRow = handleSynoutRow(aRow)
            Case movTypes.Synpulse
                handleMovRow = handleSynpulseRow(aRow)
            Case movTypes.Ibus
                handleMovRow = handleIbusRow(aRow)
            Case movTypes.Anout
                handleMovRow = handleAnoutRow(aRow)
            Case movTypes.Anouton
                handleMovRow = handleAnoutonRow(aRow)
            Case movTypes.Torqmon
                handleMovRow = handleTorqmonRow(aRow)
            Case movTypes.Stamp
                handleMovRow = handleStampRow(aRow)
            Case movTypes.Comment
                handleMovRow = handleCommentRow(aRow)
            Case movTypes.Noteditable
                handleMovRow = handleNoteditableRow(aRow)
            Case Else
                handleMovRow = True
        End Select

    End Function
    ''' <summary>
    ''' The range check is inclusive at both ends. Integer.Parse throws on empty or non-numeric
    ''' text, and an out-of-range value throws, for example parseInteger("5", 1, 4) gives "Erlaubte
    ''' Werte: 1 - 4".
    ''' </summary>
    Public Function parseInteger(ByVal aText As String, ByVal ugr As Integer, ByVal ogr As Integer) As Boolean
        Dim werte As Integer
        werte = Integer.Parse(aText)
        Select Case werte
            Case ugr To ogr

                Return True
            Case Else
                Throw New Exception("Erlaubte Werte: " & ugr & " - " & ogr)
        End Select
    End Function
    ''' <summary>
    ''' Text containing a comma is rejected with a message box and returns False instead of
    ''' throwing. All other failures throw, so callers must handle both outcomes.
    ''' </summary>
    Public Function parseDouble(ByVal aText As String, ByVal ugr As Double, ByVal ogr As Double) As Boolean
        Dim myText As String = "1"
        Dim aVal As Double
        If aText.IndexOf(",") <> -1 Then
            MsgBox("'.' als Dezimal-Trennzeichen verwenden")
            parseDouble = False
            Exit Function
        End If
        Dim ds As Char = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator(0)

        ' Converts the text to the current culture's separator before parsing. For example, "1.5"
        ' under a ',' culture becomes "1,5" and parses as 1.5.
        If ds = "," Then
            myText = aText.Replace(".", ",")
        ElseIf ds = "." Then
            myText = aText.Replace(",", ".")
        End If

        aVal = Double.Parse(myText)
        Select Case aVal
            Case ugr To ogr
                Return True
            Case Else
                Throw New Exception("Erlaubte Werte: " & ugr & " - " & ogr)
        End Select

    End Function
    ''' <summary>
    ''' Parses one operand: an optional "(", an optional NOT, a type word, a number and an optional
    ''' quoted text. It appends to mSpsValues "NOT" or "", then the upper-cased type word, the
    ''' number text and, only when present, the quoted text, so each operand adds three or four
    ''' entries. i is passed ByRef and is left just after the parsed part.
    ''' </summary>
    Public Function getLogicPara(ByRef i As Integer, ByVal aRow As String) As Boolean
        'ermitteln Wort"Word" und Zeichenkette "Word(Nummer|Konstante)"
        Dim zChars As String = "0123456789"
        Dim aText, dummy As String

        If i > aRow.Length - 1 Then Throw New Exception("Row-length index to high")

        aText = ""
        dummy = ""
        ' Only one opening parenthesis is skipped here; getLogicParas leaves the "(" after NOT in
        ' place so that this line consumes it.
        If aRow(i) = "(" Then i = i + 1
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not (gZeichen.Contains(aRow(i))) Then
                Exit For
            Else
                aText &= aRow(i)
            End If
        Next

        'prüfen ob aText = "NOT" wenn ja dann zahl ermitteln
        If aText.ToUpper = "NOT" Then 'ja NOT ist vorhanden
            mSpsValues.Add("NOT")
            aText = ""
            For i = i To aRow.Length - 1
                If aRow(i) <> " " Then Exit For
            Next
            For i = i To aRow.Length - 1
                If Not (gZeichen.Contains(aRow(i))) Then
                    Exit For
                Else
                    aText &= aRow(i)
                End If
            Next
        Else
            mSpsValues.Add("")
        End If
        aText = aText.ToUpper
        mSpsValues.Add(aText)

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        dummy = ""
        For i = i To aRow.Length - 1
            If Not (zChars.Contains(aRow(i))) Then
                Exit For
            Else
                dummy &= aRow(i)
            End If
        Next
        ' LogicTypes and LogicLimits are read as parallel arrays. Entries 0 and 1 need no number.
        ' Any other type needs a number from 1 to its LogicLimits entry, so a number of 0 or an
        ' empty number throws. A word not in LogicTypes throws SUUnexpChar.
        Dim passed As Boolean = False
        For xx As Integer = 0 To LogicTypes.Length - 1
            If aText = LogicTypes(xx) Then
                If Not (aText = LogicTypes(0)) And Not (aText = LogicTypes(1)) Then
                    parseInteger(dummy, 1, LogicLimits(xx))
                    passed = True
                    Exit For
                Else
                    passed = True
                    Exit For
                End If

            End If
        Next
        If Not passed Then Throw New Exception(MyLocals.SUUnexpChar)

        mSpsValues.Add(dummy)

        'option parameter
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aText = ""

        If aRow(i) = "'" Then
            aText &= "'"
            i = i + 1
            ' Keeps both quotes. For example, 'abc' is stored as "'abc'". If there is no closing
            ' quote, the rest of the row is taken.
            For i = i To aRow.Length - 1
                If aRow(i) = "'" Then
                    aText &= "'"
                    i = i + 1
                    Exit For
                Else
                    aText &= aRow(i)
                End If
            Next
            mSpsValues.Add(aText)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Parses a chain of operands joined by AND, OR or EXOR, where an operand may be opened by "("
    ''' or "NOT (". Every token is appended to mSpsValues in order, and a trailing CONT is allowed
    ''' only at the end of the row. klamZaehler counts open parentheses, and the loop repeats as
    ''' long as an operator follows an operand.
    ''' </summary>
    Public Function getLogicParas(ByRef i As Integer, ByVal aRow As String) As Boolean
        'ermitteln Wort"Word" und Zeichenkette "Word(Nummer|Konstante)"
        Dim stmp As String
        ' These are the characters accepted in the prefix scan; the scan stops right after a "("
        ' so that a group opening is read on its own.
        Dim EW As String = "(NOT"
        Dim klamZaehler As Integer = 0
        Dim anding As Boolean = False

        Dim paraZaehler As Integer = 0

        Do
            anding = False
            stmp = ""
            'Einzelparameter ermitteln
            'führende spaces ignorieren
            For i = i To aRow.Length - 1
                If aRow(i) <> " " Then Exit For
            Next

            'relevante Zeichen ermitteln
            For i = i To aRow.Length - 1
                If Not (EW.Contains(aRow(i))) Then
                    Exit For
                Else
                    stmp &= aRow(i)
                    If aRow(i) = "(" Then
                        i = i + 1
                        Exit For
                    End If
                End If
            Next

            'prüfen ob aText = "NOT" wenn ja dann klamidx increment 
            If stmp = "NOT" Then 'ja NOT ist vorhanden
                mSpsValues.Add("NOT")
                stmp = ""
                For i = i To aRow.Length - 1
                    If aRow(i) <> " " Then Exit For
                Next
                ' After NOT, a "(" must follow; it is recorded here but not consumed, so
                ' getLogicPara skips it.
                If aRow(i) = "(" Then
                    mSpsValues.Add("(")
                    klamZaehler += 1
                Else
                    Throw New Exception("'(' expected")
                End If
            ElseIf stmp = "(" Then
                ' An empty entry fills the NOT slot, so each opened group always adds two entries:
                ' "NOT" or "", then "(".
                mSpsValues.Add("")
                mSpsValues.Add("(")
                klamZaehler += 1
            Else
                ' An operand without a prefix is allowed only inside an open group, as for B in
                ' "(A AND B)".
                If klamZaehler = 0 Then Throw New Exception("'(' or 'NOT' expected")
            End If

            'Para ermitteln
            '..................................................................................
            For i = i To aRow.Length - 1
                If aRow(i) <> " " Then Exit For
            Next

            getLogicPara(i, aRow)
            paraZaehler += 1

            'prüfen der Logikklammern
            '.................................................................................
            For i = i To aRow.Length - 1
                If aRow(i) <> " " Then Exit For
            Next

            ' At most one closing parenthesis is consumed after each operand.
            If aRow(i) = ")" Then
                klamZaehler -= 1
                mSpsValues.Add(")")
                i = i + 1
                For i = i To aRow.Length - 1
                    If aRow(i) <> " " Then Exit For
                Next
            End If

            'prüfen ob Logic-Operator(AND, OR) vorhanden
            '......................................................
            stmp = ""
            For i = i To aRow.Length - 1
                If Not (gZeichen.Contains(aRow(i))) Then
                    Exit For
                Else
                    stmp &= aRow(i)
                End If
            Next
            'Resulting Operator
            If (stmp = "AND") Or (stmp = "OR") Or (stmp = "EXOR") Then
                mSpsValues.Add(stmp)
                anding = True
            ElseIf i = aRow.Length Then
                If stmp = "CONT" Then
                    mSpsValues.Add(stmp)
                ElseIf stmp <> "" Then
                    Throw New Exception("'CONT' expected")
                End If
            ElseIf stmp <> "" Then
                Throw New Exception("'AND', 'OR', 'EXOR', 'CONT' expected")
            End If

        Loop While anding

        ' The count must return to zero. For example, "(A AND (B)" leaves 1 open and throws
        ' SUKlammer.
        If klamZaehler <> 0 Then

            Throw New Exception(MyLocals.SUKlammer)
        Else
            Return True
        End If
    End Function
End Class
