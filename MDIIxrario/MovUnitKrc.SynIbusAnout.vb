' Parses one-line fold headers for SYN OUT, SYN PULSE, IBUS, ANOUT and ANOUT ON into the shared
' list mSpsValues, then rebuilds from that list both the fold start line of mSrcUnit and its child
' source lines. Each command has a parse method and a create method. The parse method appends the
' keyword at index 0 and then its fields in a fixed order. The create method reads those fixed
' indices, so it expects its parse method to have filled the list from empty. Each create method
' keeps the text of the old start line from ";%" up to "2:" and places it between the readable
' header and the numbered parameter list. getTmNo reads a trigger id back from the child lines,
' and parseAxis reads one "AXIS n: value %" entry and moves the caller's index along.
Option Strict On
Option Explicit On

Partial Public Class MovUnitKrc

#Region "SYN OUT"
    ''' <summary>
    ''' Fills mSpsValues in this order: 0 keyword, 1 output number, 2 quoted text, 3 TRUE or FALSE,
    ''' 4 START, END or PATH, 5 path distance, 6 delay. createSynOutStartLine reads exactly these
    ''' slots. Format errors raise exceptions; the function never returns False.
    ''' </summary>
    Public Function parseSynOutValues(ByVal aRow As String) As Boolean
        Dim position As Integer = 0
        Dim aString As String

        'parse "SYN OUT"
        position = aRow.IndexOf("SYN OUT")
        ' The keyword must begin at index 0 to 19 of the row; if it is found later or not at all,
        ' the row is rejected.
        If position >= 0 And position < 20 Then
            mSpsValues.Add("SYN OUT")
        Else
            Throw New Exception("'SYN OUT' expected")
        End If
        ' Skips the seven letters of "SYN OUT" plus the character after them.
        position += 8

        'parse digital output
        aString = ""
        aString = getNumPara(position, aRow)
        If parseInteger(aString, 1, 1024) Then
            mSpsValues.Add(aString)
        End If

        'parse language texte
        aString = ""
        ' Skips blanks before the quoted text. A quote must come next, and everything up to the
        ' closing quote or the end of the row becomes the text, which may be empty.
        For position = position To aRow.Length - 1
            If aRow(position) <> " " Then Exit For
        Next
        If aRow(position) <> "'" Then Throw New Exception("' expected")
        position += 1
        For position = position To aRow.Length - 1
            If aRow(position) = "'" Then Exit For
            aString &= aRow(position)
        Next
        mSpsValues.Add(aString)
        'parse state
        position = aRow.IndexOf("State=")
        If position = -1 Then Throw New Exception("'State=' expected")
        ' State= is searched from the start of the row, so it does not depend on where the text
        ' scan stopped. The value is upper-cased before the check, so "true" is accepted and
        ' stored as "TRUE".
        position += 6
        aString = getNextPara(position, aRow)
        aString = aString.ToUpper
        If aString <> "TRUE" And aString <> "FALSE" Then Throw New Exception("'TRUE' or 'FALSE' expected")
        mSpsValues.Add(aString)

        'parse start/end/position along path
        aString = ""
        ' After the state, the next word ends at a blank or "=". So "at START" yields "at", while
        ' "PATH=150" yields "PATH" and leaves position on the "=".
        For position = position To aRow.Length - 1
            If aRow(position) <> " " Then Exit For
        Next
        For position = position To aRow.Length - 1
            If "= ".Contains(aRow(position)) Then Exit For
            aString &= aRow(position)
        Next
        If aString <> "at" And aString <> "PATH" Then Throw New Exception("'at' or 'PATH' expected")
        If aString = "at" Then
            aString = getNextPara(position, aRow)
            If aString <> "START" And aString <> "END" Then Throw New Exception("'START' or 'END' expected")
            mSpsValues.Add(aString)
            ' START and END have no distance, so "-2000" fills slot 5 and keeps the delay at slot
            ' 6 for both forms.
            mSpsValues.Add("-2000")
        Else
            mSpsValues.Add(aString)
            'PATH= Integer
            position += 1
            aString = getNumPara(position, aRow)
            parseInteger(aString, -2000, 2000)
            mSpsValues.Add(aString)
            aString = getNextPara(position, aRow)
            If aString <> "mm" Then Throw New Exception("'mm' expected")
        End If

        'parse delay
        position = aRow.IndexOf("Delay=")
        ' Delay= is also searched from the start of the row. Its value is an integer from -1000 to
        ' 1000 and must be followed by "ms".
        If position = -1 Then Throw New Exception("'Delay=' expected")
        position += 6
        aString = getNumPara(position, aRow)
        parseInteger(aString, -1000, 1000)
        mSpsValues.Add(aString)
        aString = getNextPara(position, aRow)
        If aString <> "ms" Then Throw New Exception("'ms' expected")

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the fold start line and its single child line from the slots filled by
    ''' parseSynOutValues. The old start line must still contain "2:".
    ''' </summary>
    Public Sub createSynOutStartLine()
        Dim position As Integer, nextPosition As Integer
        Dim comment As String = ""
        Dim aString As String

        ' The segment from ";%" up to but not including "2:" is carried over unchanged. It goes
        ' between the readable part and the numbered list.
        position = mSrcUnit.mStartLine.IndexOf(";%")
        nextPosition = mSrcUnit.mStartLine.IndexOf("2:")
        If nextPosition = -1 Then Throw New Exception("'2:' expected")
        comment = mSrcUnit.mStartLine.Substring(position, nextPosition - position)

        mSrcUnit.mStartLine = ";FOLD SYN OUT "
        ' The readable text comes from the language-text tree lookup for digital output
        ' mSpsValues(1). Numbered entry 3 still uses the parsed text from slot 2.
        aString = mTextBox.mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitOut, mSpsValues(1))
        mSrcUnit.mStartLine &= mSpsValues(1) & " '" & aString & "'" & " State=" & mSpsValues(3)
        If mSpsValues(4) = "PATH" Then
            mSrcUnit.mStartLine &= " PATH=" & mSpsValues(5) & " mm"
        Else
            mSrcUnit.mStartLine &= " at " & mSpsValues(4)
        End If
        mSrcUnit.mStartLine &= " Delay=" & mSpsValues(6) & " ms"
        mSrcUnit.mStartLine &= comment
        ' Numbered list: 2 output, 3 text, 5 state, 7 trigger code, 9 distance, 12 delay.
        mSrcUnit.mStartLine &= "2:" & mSpsValues(1) & ", 3:" & mSpsValues(2) & ", 5: " & mSpsValues(3) & ", 7:"
        ' START, END and PATH map to codes 0, 1 and 2; any other value throws.
        Select Case mSpsValues(4)
            Case "START"
                mSrcUnit.mStartLine &= "0"
            Case "END"
                mSrcUnit.mStartLine &= "1"
            Case "PATH"
                mSrcUnit.mStartLine &= "2"
            Case Else
                Throw New Exception("Unexpected Para at SYN OUT")
        End Select
        ' For START or END, entry 9 carries the "-2000" filler set by the parser.
        mSrcUnit.mStartLine &= ", 9:" & mSpsValues(5) & ", 12:" & mSpsValues(6)

        'create SrcUnit
        mSrcUnit.mSrcUnits.Clear()
        ' Example: output 5, state TRUE, PATH 100 and delay 20 give "TRIGGER WHEN PATH=100
        ' DELAY=20 DO $OUT[5]=TRUE". START gives "DISTANCE=0" in place of "PATH=100", and END
        ' gives "DISTANCE=1".
        aString = "TRIGGER WHEN "
        If mSpsValues(4) = "PATH" Then
            aString &= "PATH=" & mSpsValues(5)
        Else
            If mSpsValues(4) = "START" Then
                aString &= "DISTANCE=0"
            Else
                aString &= "DISTANCE=1"
            End If
        End If
        aString &= " DELAY=" & mSpsValues(6) & " DO $OUT[" & mSpsValues(1) & "]=" & mSpsValues(3)

        ' The old children were cleared just before, so the fold ends up with this one child line.
        Dim newSrcUnit As New SrcUnitKrc(aString)
        mSrcUnit.mSrcUnits.Add(newSrcUnit)

    End Sub


#End Region

#Region "SYN PULSE"
    ''' <summary>
    ''' Fills slots in this order: 0 keyword, 1 output, 2 text, 3 state, 4 time in seconds, 5 START,
    ''' END or PATH, 6 delay.
    ''' </summary>
    Public Function parseSynPulseValues(ByVal aRow As String) As Boolean
        Dim position As Integer = 0
        Dim aString As String

        'parse "SYN PULSE"
        position = aRow.IndexOf("SYN PULSE")
        If position >= 0 And position < 20 Then
            mSpsValues.Add("SYN PULSE")
        Else
            Throw New Exception("'SYN PULSE' expected")
        End If
        ' Skips the nine letters of "SYN PULSE" plus the character after them.
        position += 10

        'parse digital output
        aString = ""
        aString = getNumPara(position, aRow)
        If parseInteger(aString, 1, 1024) Then
            mSpsValues.Add(aString)
        End If

        'parse language texte
        aString = ""
        For position = position To aRow.Length - 1
            If aRow(position) <> " " Then Exit For
        Next
        If aRow(position) <> "'" Then Throw New Exception("' expected")
        position += 1
        For position = position To aRow.Length - 1
            If aRow(position) = "'" Then Exit For
            aString &= aRow(position)
        Next
        mSpsValues.Add(aString)

        'parse state
        position = aRow.IndexOf("State=")
        If position = -1 Then Throw New Exception("'State=' expected")
        position += 6
        aString = getNextPara(position, aRow)
        aString = aString.ToUpper
        If aString <> "TRUE" And aString <> "FALSE" Then Throw New Exception("'TRUE' or 'FALSE' expected")
        mSpsValues.Add(aString)

        'parse time
        position = aRow.IndexOf("Time=")
        If position = -1 Then Throw New Exception("'Time=' expected")
        ' Time is a decimal from 0.1 to 3 followed by "sec". The words "at" and the trigger point
        ' are then read in sequence from where the unit ended, unlike State= and Delay=, which are
        ' searched from the start of the row.
        position += 5
        aString = getNumPara(position, aRow)
        parseDouble(aString, 0.1, 3)
        mSpsValues.Add(aString)
        aString = getNextPara(position, aRow)
        If aString <> "sec" Then Throw New Exception("'sec' expected")

        'parse "at START/END/PATH"
        aString = getNextPara(position, aRow)
        If aString <> "at" Then Throw New Exception("'at' expected")
        aString = getNextPara(position, aRow)
        If aString <> "START" And aString <> "END" And aString <> "PATH" Then Throw New Exception("'START=' or 'END=' or 'PATH=' expected")
        mSpsValues.Add(aString)

        'parse delay
        position = aRow.IndexOf("Delay=")
        If position = -1 Then Throw New Exception("'Delay=' expected")
        position += 6
        aString = getNumPara(position, aRow)
        parseInteger(aString, -1000, 1000)
        mSpsValues.Add(aString)
        aString = getNextPara(position, aRow)
        If aString <> "ms" Then Throw New Exception("'ms' expected")

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the fold start line and its single PULSE child line from the slots filled by
    ''' parseSynPulseValues. Like the other create methods, it needs "2:" in the current start line.
    ''' </summary>
    Public Sub createSynPulseStartLine()
        Dim position As Integer, nextPosition As Integer
        Dim comment As String = ""
        Dim aString As String

        position = mSrcUnit.mStartLine.IndexOf(";%")
        nextPosition = mSrcUnit.mStartLine.IndexOf("2:")
        If nextPosition = -1 Then Throw New Exception("'2:' expected")
        comment = mSrcUnit.mStartLine.Substring(position, nextPosition - position)

        mSrcUnit.mStartLine = ";FOLD SYN PULSE "
        ' Unlike SYN OUT, the readable text here is the parsed text from slot 2, not a tree
        ' lookup.
        mSrcUnit.mStartLine &= mSpsValues(1) & " '" & mSpsValues(2) & "'" & " State=" & mSpsValues(3) & " Time=" & mSpsValues(4) & " sec at "
        mSrcUnit.mStartLine &= mSpsValues(5) & " Delay=" & mSpsValues(6) & " ms"
        mSrcUnit.mStartLine &= comment
        ' Numbered list: 2 output, 3 text, 5 state, 7 time, 10 trigger code, a fixed 12:0, and 15
        ' delay.
        mSrcUnit.mStartLine &= "2:" & mSpsValues(1) & ", 3:" & mSpsValues(2) & ", 5:" & mSpsValues(3) & ", 7:" & mSpsValues(4) & ", 10:"
        Select Case mSpsValues(5)
            Case "START"
                mSrcUnit.mStartLine &= "0"
            Case "END"
                mSrcUnit.mStartLine &= "1"
            Case "PATH"
                mSrcUnit.mStartLine &= "2"
            Case Else
                Throw New Exception("Unexpected Para at SYN OUT")
        End Select
        mSrcUnit.mStartLine &= ", 12:0, 15:" & mSpsValues(6)

        'create SrcUnit
        mSrcUnit.mSrcUnits.Clear()
        ' Only START yields DISTANCE=0; END and PATH both yield DISTANCE=1. Example: output 3,
        ' TRUE, 0.5 s, START and delay 0 give "TRIGGER WHEN DISTANCE=0 DELAY=0 DO
        ' PULSE($OUT[3],TRUE,0.5)".
        aString = "TRIGGER WHEN DISTANCE=" & If(mSpsValues(5) = "START", "0", "1") & " DELAY=" & mSpsValues(6) & " DO PULSE($OUT[" & mSpsValues(1) & "]," & _
                mSpsValues(3) & "," & mSpsValues(4) & ")"

        Dim newSrcUnit As New SrcUnitKrc(aString)
        mSrcUnit.mSrcUnits.Add(newSrcUnit)

    End Sub


#End Region

#Region "IBUS"
    ''' <summary>
    ''' Fills slots in this order: 0 keyword, 1 ON or OFF, and 2 segment number, which is present
    ''' only when the state is ON.
    ''' </summary>
    Public Function parseIbusValues(ByVal aRow As String) As Boolean
        Dim alloweChars As String = "0123456789"
        Dim position As Integer = 0
        Dim aString As String

        'parse "IBUS"
        position = aRow.IndexOf("IBUS")
        If position >= 0 And position < 20 Then
            mSpsValues.Add("IBUS")
        Else
            Throw New Exception("'IBUS' expected")
        End If
        ' Only the four letters are skipped; the next parameter read takes the state word.
        position += 4

        'parse Ibus state (ON/OFF) and segment No, if state=ON
        aString = ""
        aString = getNextPara(position, aRow)
        If aString <> "OFF" And aString <> "ON" Then
            Throw New Exception("'ON' or 'OFF' expected")
        Else
            mSpsValues.Add(aString)
        End If

        ' The word after the state is the optional segment; an empty result means the row had
        ' none.
        aString = getNextPara(position, aRow)

        If mSpsValues(1) = "ON" Then
            If aString = "" Then
                ' If there is no segment word and mIbusNames holds exactly one entry, that entry
                ' is used. If it holds none or several, a segment must be given.
                If mTextBox.mMainForm.mIbusNames.Count = 1 Then   'only one ibus defined -> assume #no.: 1
                    mSpsValues.Add(mTextBox.mMainForm.mIbusNames.Item(0))
                Else
                    Throw New Exception("Missing Ibus segment number")
                End If
            Else
                ' Only digits are kept, so "#3" and "SEGMENT_3" both give "3", which must then
                ' match an entry of mIbusNames exactly. The loop reuses position as an index into
                ' the word, which does no harm because the row is not read afterwards.
                Dim sSegNo As String = ""
                For position = 0 To aString.Length - 1
                    If alloweChars.Contains(aString(position)) Then
                        sSegNo &= aString(position)
                    End If
                Next
                If mTextBox.mMainForm.mIbusNames.Contains(sSegNo) = False Then
                    Throw New Exception("Ibus segment not defined")
                Else
                    mSpsValues.Add(sSegNo)
                End If
            End If
        Else    'ibus is set of OFF -> no additinal numbers allowed
            If aString <> "" Then Throw New Exception("Unexpected characters")
        End If

        Return True
    End Function
    Public Sub createIbusStartLine()
        Dim position As Integer, nextPosition As Integer
        Dim comment As String = ""
        Dim aSrcUnit As SrcUnitKrc
        position = mSrcUnit.mStartLine.IndexOf(";%")
        nextPosition = mSrcUnit.mStartLine.IndexOf("2:")
        If nextPosition = -1 Then Throw New Exception("'2:' expected")
        comment = mSrcUnit.mStartLine.Substring(position, nextPosition - position)

        ' OFF exits early because slot 2 does not exist in that case.
        If mSpsValues.Item(1) = "OFF" Then
            mSrcUnit.mSrcUnits.Clear()
            mSrcUnit.mStartLine = ";FOLD IBUS OFF" & comment & "2:#OFF, 3:1"
            ' The order matters: $IBUS_OFF first takes the segment currently in $IBUS_ON, and only
            ' then is $IBUS_ON set to 0. If the two lines were swapped, $IBUS_OFF would receive 0.
            aSrcUnit = New SrcUnitKrc("$IBUS_OFF=$IBUS_ON")
            mSrcUnit.mSrcUnits.Add(aSrcUnit)
            aSrcUnit = New SrcUnitKrc("$IBUS_ON=0")
            mSrcUnit.mSrcUnits.Add(aSrcUnit)
            Exit Sub
        End If

        'create Startline
        mSrcUnit.mStartLine = ";FOLD IBUS ON SEGMENT_" & mSpsValues.Item(2) & comment & "2:#ON, 3:" & mSpsValues.Item(2)

        'create SrcUnit
        mSrcUnit.mSrcUnits.Clear()
        ' Example: segment 2 gives the start line ";FOLD IBUS ON SEGMENT_2", then the kept
        ' comment, then "2:#ON, 3:2". The children are "$IBUS_ON=IBUS_SEGMENT[2]" followed by
        ' "$IBUS_OFF=0".
        aSrcUnit = New SrcUnitKrc("$IBUS_ON=IBUS_SEGMENT[" & mSpsValues.Item(2) & "]")
        mSrcUnit.mSrcUnits.Add(aSrcUnit)
        aSrcUnit = New SrcUnitKrc("$IBUS_OFF=0")
        mSrcUnit.mSrcUnits.Add(aSrcUnit)

    End Sub


#End Region

#Region "ANOUT"
    ''' <summary>
    ''' Returns the string produced by CStr(True), not a Boolean. Fills slots in this order: 0
    ''' keyword, 1 channel from 1 to 32, 2 value from 0 to 1.
    ''' </summary>
    Public Function parseAnoutValues(ByVal aRow As String) As String

        Dim position As Integer = 0
        Dim aString As String

        'parse "ANOUT"
        position = aRow.IndexOf("ANOUT")
        If position >= 0 And position < 20 Then
            mSpsValues.Add("ANOUT")
        Else
            Throw New Exception("'ANOUT' expected")
        End If

        'parse analog output
        position = aRow.IndexOf("CHANNEL_")
        If position = -1 Then Throw New Exception("'CHANNEL_' expected")
        ' CHANNEL_ is searched from the start of the row, and the channel number starts right
        ' after its eight characters.
        position += 8
        aString = ""
        aString = getNumPara(position, aRow)
        parseInteger(aString, 1, 32)
        mSpsValues.Add(aString)

        'parse "="
        For position = position To aRow.Length - 1
            ' Blanks between the channel number and "=" are skipped, and the "=" must come next.
            If aRow(position) <> " " Then Exit For
        Next
        If aRow(position) <> "=" Then Throw New Exception("'=' expected")
        position += 1

        'parse value 
        aString = getNumPara(position, aRow)
        parseDouble(aString, 0, 1)
        mSpsValues.Add(aString)

        Return CStr(True)
    End Function
    Public Sub createAnoutStartLine()
        Dim position As Integer, nextPosition As Integer
        Dim comment As String = ""
        Dim aString As String

        position = mSrcUnit.mStartLine.IndexOf(";%")
        nextPosition = mSrcUnit.mStartLine.IndexOf("2:")
        If nextPosition = -1 Then Throw New Exception("'2:' expected")
        comment = mSrcUnit.mStartLine.Substring(position, nextPosition - position)

        ' Example: channel 2 and value 0.5 give the start line ";FOLD ANOUT CHANNEL_2=0.5 ", then
        ' the comment, then "2:CHANNEL_2, 4:0.5". The child line is "$ANOUT[2]=0.5".
        mSrcUnit.mStartLine = ";FOLD ANOUT CHANNEL_" & mSpsValues(1) & "=" & mSpsValues(2) & " "
        mSrcUnit.mStartLine &= comment
        mSrcUnit.mStartLine &= "2:CHANNEL_" & mSpsValues(1) & ", 4:" & mSpsValues(2)

        'create SrcUnit
        mSrcUnit.mSrcUnits.Clear()
        aString = "$ANOUT[" & mSpsValues(1) & "]=" & mSpsValues(2)

        Dim newSrcUnit As New SrcUnitKrc(aString)
        mSrcUnit.mSrcUnits.Add(newSrcUnit)

    End Sub


#End Region

#Region "ANOUT ON"
    ''' <summary>
    ''' Fills slots in this order: 0 keyword, 1 channel, 2 factor from 0 to 10, 3 logic type, 4
    ''' offset from -1 to 1, 5 delay from -0.2 to 0.5 seconds.
    ''' </summary>
    Public Function parseAnoutOnValues(ByVal aRow As String) As Boolean
        ' logicType lists the accepted source names. The name is stored without the "$" prefix
        ' that createAnoutOnStartLine adds.
        Dim logicType() As String = {"VEL_ACT", "TECHVAL[1]", "TECHVAL[2]", "TECHVAL[3]", _
                                  "TECHVAL[4]", "TECHVAL[5]", "TECHVAL[6]"}
        Dim position As Integer = 0
        Dim aString As String
        'parse "ANOUT ON"
        position = aRow.IndexOf("ANOUT ON")
        If position >= 0 And position < 20 Then
            mSpsValues.Add("ANOUT ON")
        Else
            Throw New Exception("'ANOUT ON' expected")
        End If
        position = aRow.IndexOf("CHANNEL_")
        If position = -1 Then Throw New Exception("'CHANNEL_' expected")
        position += 8
        aString = ""
        aString = getNumPara(position, aRow)
        parseInteger(aString, 1, 32)
        mSpsValues.Add(aString)

        'parse "="
        For position = position To aRow.Length - 1
            If aRow(position) <> " " Then Exit For
        Next
        If aRow(position) <> "=" Then Throw New Exception("'=' expected")
        position += 1

        'parse Value * LogigType
        aString = getNumPara(position, aRow)
        parseDouble(aString, 0, 10)
        mSpsValues.Add(aString)
        ' The factor must be followed by a separate "*" word and then the logic type name.
        aString = getNextPara(position, aRow)
        If aString <> "*" Then Throw New Exception("'*' expected")
        aString = getNextPara(position, aRow)
        Dim logicTypeOk As Boolean = False
        ' The name is accepted when it exactly matches a compared entry of logicType, including
        ' case.
        For ii As Integer = 0 To LogicTypes.Length - 1
            If aString = logicType(ii) Then logicTypeOk = True
        Next
        If logicTypeOk = False Then Throw New Exception("'VEL_ACT' or 'TECHVAL[1-6]' expected")
        mSpsValues.Add(aString)

        'parse "Offset LogigType"
        position = aRow.IndexOf("Offset=")
        ' Offset= and Delay= are each searched from the start of the row, so their order in the
        ' row does not matter. The delay must end with the word "[sec]", brackets included.
        If position = -1 Then Throw New Exception("'Offset=' expected")
        position += 7
        aString = getNumPara(position, aRow)
        parseDouble(aString, -1, 1)
        mSpsValues.Add(aString)

        'parse "Delay LogigType"
        position = aRow.IndexOf("Delay=")
        If position = -1 Then Throw New Exception("'Delay=' expected")
        position += 6
        aString = getNumPara(position, aRow)
        parseDouble(aString, -0.2, 0.5)
        mSpsValues.Add(aString)
        aString = getNextPara(position, aRow)
        If aString <> "[sec]" Then Throw New Exception("'[sec] expected")

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the fold start line and the single ANOUT ON child line from the slots filled by
    ''' parseAnoutOnValues.
    ''' </summary>
    Public Sub createAnoutOnStartLine()
        Dim position As Integer, nextPosition As Integer
        Dim comment As String = ""
        Dim aString As String

        position = mSrcUnit.mStartLine.IndexOf(";%")
        nextPosition = mSrcUnit.mStartLine.IndexOf("2:")
        If nextPosition = -1 Then Throw New Exception("'2:' expected")
        comment = mSrcUnit.mStartLine.Substring(position, nextPosition - position)

        mSrcUnit.mStartLine = ";FOLD ANOUT ON CHANNEL_" & mSpsValues(1) & "="
        mSrcUnit.mStartLine &= mSpsValues(2) & " * " & mSpsValues(3) & " Offset=" & mSpsValues(4)
        mSrcUnit.mStartLine &= " Delay=" & mSpsValues(5) & " [sec]" & comment
        ' Numbered list: a fixed 2:ON, then 3 channel, 5 factor, 7 logic type, 9 offset, 12 delay.
        mSrcUnit.mStartLine &= "2:ON, 3:CHANNEL_" & mSpsValues(1) & ", 5:" & mSpsValues(2)
        mSrcUnit.mStartLine &= ", 7:" & mSpsValues(3) & ", 9:" & mSpsValues(4) & ", 12:" & mSpsValues(5)

        'create SrcUnit
        mSrcUnit.mSrcUnits.Clear()
        ' If the factor, offset or delay has no decimal point, ".0" is appended and written back
        ' into mSpsValues, so those slots change. The start line above was built first and keeps
        ' the original text.
        If Not mSpsValues(2).Contains(".") Then mSpsValues(2) &= ".0"
        ' Example: channel 1, factor 2, VEL_ACT, offset 0 and delay 0.1 give "ANOUT ON
        ' CHANNEL_1=2.0*$VEL_ACT+0.0 DELAY=0.1". A negative offset such as -0.5 is appended after
        ' the "+" as "+-0.5".
        aString = "ANOUT ON CHANNEL_" & mSpsValues(1) & "=" & mSpsValues(2) & "*$" & mSpsValues(3)
        aString &= "+"
        If Not mSpsValues(4).Contains(".") Then mSpsValues(4) &= ".0"
        aString &= mSpsValues(4)
        If Not mSpsValues(5).Contains(".") Then mSpsValues(5) &= ".0"
        aString &= " DELAY=" & mSpsValues(5)
        Dim newSrcUnit As New SrcUnitKrc(aString)
        mSrcUnit.mSrcUnits.Add(newSrcUnit)

    End Sub


#End Region

    ''' <summary>
    ''' Scans every child line of mSrcUnit for "TQM_TRIGGERID=". If several children contain it, the
    ''' last one wins, and -1 is returned when none does. A match at index 0 is not counted because
    ''' the test requires a position above zero.
    ''' </summary>
    Public Function getTmNo() As Integer
        Dim allowedChar As String = "0123456789"
        Dim tmNo As Integer = -1

        Dim tmNoStr As String = ""
        For Each aSysval As SrcUnitKrc In mSrcUnit.mSrcUnits
            Dim position As Integer
            position = aSysval.mStartLine.IndexOf("TQM_TRIGGERID=")
            If position > 0 Then
                position += 14
                tmNoStr = ""
                ' Every digit from after the 14-character key to the end of the line is collected,
                ' and CInt converts them. For example, "TQM_TRIGGERID=7" gives 7.
                For position = position To aSysval.mStartLine.Length - 1
                    If allowedChar.Contains(aSysval.mStartLine(position)) Then
                        tmNoStr &= aSysval.mStartLine(position)
                    End If
                Next
                tmNo = CInt(tmNoStr)
            End If
        Next
        Return tmNo
    End Function

    ''' <summary>
    ''' Reads "AXIS", the axis number, ":", an integer from 1 to 200 and "%" in that order, starting
    ''' at i. Because i is ByRef, the caller's index ends past the "%". Only the integer is appended
    ''' to mSpsValues.
    ''' </summary>
    Public Function parseAxis(ByRef i As Integer, ByVal aRow As String, ByVal axNo As Integer) As Boolean
        Dim allowedChar As String = "0123456789"
        Dim aString As String

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aString = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aString &= aRow(i)
        Next
        ' The word must be exactly "AXIS" in upper case and must end at a blank.
        If aString <> "AXIS" Then
            Throw New System.Exception("'Axis' expected")
        End If
        'Achsnummer
        aString = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            If allowedChar.Contains(aRow(i)) = False Then Exit For
            aString &= aRow(i)
        Next
        ' The axis digits must equal axNo; CDbl throws if no digits were read.
        If CDbl(aString) <> axNo Then
            Throw New System.Exception(CStr(axNo) & ": expected")
        End If
        ' This word is read without first skipping blanks, so the colon must directly follow the
        ' axis digits. "AXIS 1: 50 %" passes, while "AXIS 1 : 50 %" stops at the blank with an
        ' empty word and throws.
        aString = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aString &= aRow(i)
        Next
        If aString <> ":" Then Throw New System.Exception("':' expected")
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aString = ""
        For i = i To aRow.Length - 1
            If allowedChar.Contains(aRow(i)) = False Then Exit For
            aString &= aRow(i)
        Next
        If parseInteger(aString, 1, 200) Then
            mSpsValues.Add(aString)
        End If
        ' The "%" may follow the value directly or after blanks, so both "50%" and "50 %" are
        ' accepted.
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aString = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aString &= aRow(i)
        Next
        If aString <> "%" Then Throw New System.Exception("'%' expected")
        '------------------------------------------------------------------------
        Return True
    End Function

End Class
