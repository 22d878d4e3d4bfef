' Rewrites single program lines into a normalized text form, checking syntax on the way. It
' handles linear max speed, lock/unlock, weave, skip condition, payload, offset condition, user
' frame and tool, and run statements. Each handle* function passes its builder and the two ByRef
' counters to initSb, then appends a fixed keyword spelling. It then moves an index i through the
' line, handing it ByRef to shared parsers (parseGpMask, parseRightAna, parsePrP, parseIndOptions
' and others), so each parser resumes where the previous one stopped. Every handler finishes with
' checkEnd at the final index, and any syntax error surfaces as a thrown Exception carrying one of
' the PU* message texts.
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public Class ProgUnit

    ''' <summary>
    ''' Builds "  LINEAR_MAX_SPEED", then an optional bracketed group mask, then "=", then the
    ''' right-hand expression. The keyword is searched in an upper-cased copy, so its case in the
    ''' source does not matter, and i is advanced by 16, the keyword's length.
    ''' </summary>
    Private Function handleLinearMaxSpeed(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer
        initSb(actSb, iMain, iSub)
        actSb.Append("  ")

        i = aLine.ToUpper.IndexOf("LINEAR_MAX_SPEED")
        actSb.Append("LINEAR_MAX_SPEED")
        i = i + 16

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        ' A '[' directly after the spaces is taken as a group mask; parseGpMask continues from the
        ' index just past it and is expected to stop on the closing bracket.
        If aLine(i) = "[" Then
            actSb.Append("[")
            i = i + 1
            actSb.Append(parseGpMask(i, aLine))
            actSb.Append("]")
        End If
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        ' If the next character is '[', no '=' is required and that bracket is left for
        ' parseRightAna. Any other character throws PUglExp.
        If aLine(i) = "=" Then
            actSb.Append("=")
            i += 1
        ElseIf aLine(i) <> "[" Then
            Throw New Exception(PUglExp)
        End If

        actSb.Append(parseRightAna(i, aLine))
        actSb.Append(checkEnd(i, aLine))
        handleLinearMaxSpeed = actSb.ToString
    End Function

    ''' <summary>
    ''' UNLOCK is searched first because LOCK is a substring of it: searching LOCK first would find
    ''' it two characters inside an UNLOCK line and report the wrong keyword. Both searches are
    ''' case-sensitive, and i is advanced by the matched keyword's length before checkEnd.
    ''' </summary>
    Private Function handleLockRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer
        initSb(actSb, iMain, iSub)

        i = aLine.IndexOf("UNLOCK")
        If i = -1 Then
            i = aLine.IndexOf("LOCK")
            actSb.Append("  LOCK")
            i = i + 4
        Else
            actSb.Append("  UNLOCK")
            i = i + 6
        End If
        actSb.Append(checkEnd(i, aLine))

        Return actSb.ToString
    End Function

    ''' <summary>
    ''' Parses four number/unit pairs from a list such as "2 Hz,5 mm, 0.00 s, 0.10 s" and returns
    ''' them without spaces, e.g. "2Hz,5mm,0.00s,0.10s". On return, i rests on the first non-space
    ''' character after the final "s", which parseWeaveOpts then expects to be ']'.
    ''' </summary>
    Private Function parseWeaveValue(ByRef i As Integer, ByVal aRow As String) As String
        'WEAVE SINE [2 Hz,5 mm, 0.00 s, 0.10 s]
        Dim aSb As New Text.StringBuilder(20)
        Dim numberSb As New Text.StringBuilder(10)

        ' Each number is read as the longest run of characters found in dZiffern, after leading
        ' spaces are skipped.
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not (dZiffern.Contains(aRow(i))) Then
                Exit For
            Else
                numberSb.Append(aRow(i))
            End If
        Next
        ' The first two values are passed to checkDouble with the bounds 0 and 3276.7; the two
        ' time values later use 0 and 32.767.
        checkDouble(numberSb.ToString, 0, 3276.7)
        aSb.Append(numberSb.ToString)

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        numberSb = New Text.StringBuilder(10)
        ' A unit token runs until a comma or a space and must match the expected unit exactly, so
        ' "HZ" or "Hz5" throws.
        For i = i To aRow.Length - 1
            If ", ".Contains(aRow(i)) Then Exit For
            numberSb.Append(aRow(i))
        Next
        If numberSb.ToString <> "Hz" Then Throw New Exception("'Hz'" & PUExpected)
        aSb.Append("Hz")

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        ' The separating comma is copied into the output and stepped over; a missing comma throws
        ' PUKommaExp.
        If aRow(i) = "," Then
            aSb.Append(",")
            i = i + 1
        Else
            Throw New Exception(PUKommaExp)
        End If

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If Not (dZiffern.Contains(aRow(i))) Then
                Exit For
            Else
                numberSb.Append(aRow(i))
            End If
        Next
        checkDouble(numberSb.ToString, 0, 3276.7)
        aSb.Append(numberSb.ToString)

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If ", ".Contains(aRow(i)) Then Exit For
            numberSb.Append(aRow(i))
        Next
        If numberSb.ToString <> "mm" Then Throw New Exception("'mm'" & PUExpected)
        aSb.Append("mm")

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        If aRow(i) = "," Then
            aSb.Append(",")
            i = i + 1
        Else
            Throw New Exception(PUKommaExp)
        End If

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If Not (dZiffern.Contains(aRow(i))) Then
                Exit For
            Else
                numberSb.Append(aRow(i))
            End If
        Next
        checkDouble(numberSb.ToString, 0, 32.767)
        aSb.Append(numberSb.ToString)

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If ", ".Contains(aRow(i)) Then Exit For
            numberSb.Append(aRow(i))
        Next
        If numberSb.ToString <> "s" Then Throw New Exception("'s'" & PUExpected)
        aSb.Append("s")

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next

        If aRow(i) = "," Then
            aSb.Append(",")
            i = i + 1
        Else
            Throw New Exception(PUKommaExp)
        End If

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If Not (dZiffern.Contains(aRow(i))) Then
                Exit For
            Else
                numberSb.Append(aRow(i))
            End If
        Next
        checkDouble(numberSb.ToString, 0, 32.767)
        aSb.Append(numberSb.ToString)

        numberSb = New Text.StringBuilder(10)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next

        ' The last unit is checked as a single character rather than a token, because it is
        ' followed by ']' and not by a comma or space.
        If aRow(i) <> "s" Then Throw New Exception("'s'" & PUExpected)
        aSb.Append("s")
        i = i + 1

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next

        parseWeaveValue = aSb.ToString
    End Function

    ''' <summary>
    ''' The incoming i is ignored: the options start at the first '[' anywhere in the row, and that
    ''' bracket must not be at position 0. Any comma in the row selects the explicit four-value
    ''' form; without one, the bracket content goes to parseInd1Options with the limit 32766.
    ''' </summary>
    Private Function parseWeaveOpts(ByRef i As Integer, ByVal aRow As String) As String
        'WEAVE SINE [2 Hz,5 mm, 0.00 s, 0.10 s]
        Dim aSb As New Text.StringBuilder(20)

        i = aRow.IndexOf("[")
        If i > 0 Then
            aSb.Append("[")
            i = i + 1
        Else
            Throw New Exception(PUklExp)
        End If

        If aRow.Contains(",") Then
            aSb.Append(parseWeaveValue(i, aRow))
        Else
            aSb.Append(parseInd1Options(i, aRow, 32766))
        End If

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next

        ' After the options, only spaces may come before the closing ']'; i is moved past it so
        ' checkEnd sees what follows.
        If aRow(i) <> "]" Then
            Throw New Exception(PUkl2Exp)
        End If
        aSb.Append("]")
        i = i + 1
        parseWeaveOpts = aSb.ToString
    End Function

    ''' <summary>
    ''' The patterns are tested in a fixed order and match anywhere in the row, case-sensitively.
    ''' "WEAVE SINE 2" must be tested before "WEAVE SINE", because the plain sine pattern also
    ''' matches the "2" variant and would otherwise claim it.
    ''' </summary>
    Private Function parseWeaveRow(ByRef i As Integer, ByVal aRow As String) As String
        'WEAVE SINE 
        'WEAVE SINE 2
        'WEAVE FIGURE 8
        'WEAVE CIRCLE 
        Dim weSi1Rx As New Regex("WEAVE\s*SINE"),
            weSi2Rx As New Regex("WEAVE\s*SINE\s*2"),
            weFi8Rx As New Regex("WEAVE\s*FIGURE\s*8"),
            weCiRx As New Regex("WEAVE\s*CIRCLE\s*"),
            weLRx As New Regex("WEAVE\s*L"),
            weEnd As New Regex("WEAVE END")
        Dim actSb As New Text.StringBuilder(20)

        If weSi2Rx.IsMatch(aRow) Then
            actSb.Append("Weave Sine 2")
            actSb.Append(parseWeaveOpts(i, aRow))
        ElseIf weSi1Rx.IsMatch(aRow) Then
            actSb.Append("Weave Sine")
            actSb.Append(parseWeaveOpts(i, aRow))
        ElseIf weEnd.IsMatch(aRow) Then
            actSb.Append("Weave End")
            i = aRow.IndexOf("[")
            If i > 0 Then
                actSb.Append("[")
                i = i + 1
                actSb.Append(parseInd1Options(i, aRow, 32766))
                For i = i To aRow.Length - 1
                    If aRow(i) <> " " Then Exit For
                Next
                If aRow(i) = "]" Then
                    actSb.Append("]")
                    i = i + 1
                Else
                    Throw New Exception(PUklExp)
                End If
            Else
                ' Without a bracket, i is set just past "END", found in an upper-cased copy, so
                ' checkEnd examines the remainder of the line.
                i = aRow.ToUpper.IndexOf("END")
                i = i + 3
            End If

        ElseIf weFi8Rx.IsMatch(aRow) Then
            actSb.Append("Weave Figure 8")
            actSb.Append(parseWeaveOpts(i, aRow))
        ElseIf weCiRx.IsMatch(aRow) Then
            actSb.Append("Weave Circle")
            actSb.Append(parseWeaveOpts(i, aRow))
        ElseIf weLRx.IsMatch(aRow) Then
            actSb.Append("Weave L")
            actSb.Append(parseWeaveOpts(i, aRow))
        Else
            Throw New Exception(PUunbekWave)
        End If


        parseWeaveRow = actSb.ToString
    End Function

    ''' <summary>
    ''' Starts at index 0 because parseWeaveRow identifies the statement with regexes over the whole
    ''' line rather than from a position. The index it leaves behind is handed to checkEnd.
    ''' </summary>
    Private Function handleWeaveRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer
        initSb(actSb, iMain, iSub)
        actSb.Append("  ")

        i = 0

        actSb.Append(parseWeaveRow(i, aLine))
        actSb.Append(checkEnd(i, aLine))
        handleWeaveRow = actSb.ToString
    End Function

    ''' <summary>
    ''' Accepts "SKIP CONDITION" followed by one or more comparisons joined by AND or OR, with the
    ''' chain closed by ";". The word after SKIP is read up to the next space and must be exactly
    ''' "CONDITION".
    ''' </summary>
    Private Function handleSkipRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer, aSb As Text.StringBuilder, komplett As Boolean
        initSb(actSb, iMain, iSub)

        actSb.Append("  SKIP")
        i = aLine.ToUpper.IndexOf("SKIP")
        i = i + 4
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        aSb = New Text.StringBuilder(20)
        For i = i To aLine.Length - 1
            If aLine(i) = " " Then
                Exit For
            Else
                aSb.Append(aLine(i))
            End If
        Next
        If aSb.ToString <> "CONDITION" Then Throw New Exception("'CONDITION'" & PUExpected)
        actSb.Append(" CONDITION ")
        komplett = False
        Do
            komplett = False
            Dim EndDueToEnd = False
            ' getLeftWaitSkipPara sets EndDueToEnd, and that flag decides which operator set is
            ' allowed. With the flag set, the operator must match rxLev3Op and the right side is
            ' read by getRightSkipLogPara. Otherwise it must match rxCompOp and the right side is
            ' read by parseRightAna.
            actSb.Append(getLeftWaitSkipPara(i, aLine, EndDueToEnd))
            Dim komp = getCmpOp(i, aLine)
            If EndDueToEnd Then
                If rxLev3Op.IsMatch(komp) Then
                    actSb.Append(komp)
                    actSb.Append(getRightSkipLogPara(i, aLine))
                Else
                    Throw New Exception(PUuglExp)
                End If
            Else
                If rxCompOp.IsMatch(komp) Then
                    actSb.Append(komp)
                    actSb.Append(parseRightAna(i, aLine))
                Else
                    Throw New Exception(PUOps)
                End If
            End If
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then
                    Exit For
                End If
            Next
            ' ii remembers where the connector token starts, so the index can be rewound when that
            ' token is ";".
            Dim ii = i
            aSb = New Text.StringBuilder(10)
            For i = i To aLine.Length - 1
                If aLine(i) = " " Then
                    Exit For
                Else
                    aSb.Append(aLine(i))
                End If
            Next
            ' Rewinding to ii leaves the ";" in place for checkEnd. AND or OR appends the
            ' connector and loops for the next comparison. Each connector is checked on its own,
            ' and any other token, including nothing at the end of the line, throws.
            If aSb.ToString = ";" Then
                i = ii
            ElseIf aSb.ToString = "AND" Then
                komplett = True
                actSb.Append(" AND ")
            ElseIf aSb.ToString = "OR" Then
                komplett = True
                actSb.Append(" OR ")
            Else
                Throw New Exception("'AND', 'OR', or ';' expected")
            End If
        Loop While komplett
        actSb.Append(checkEnd(i, aLine))

        handleSkipRow = actSb.ToString
    End Function

    ''' <summary>
    ''' Locates PAYLOAD in an upper-cased copy, then lets parseIndOptions (called with True) read
    ''' whatever follows the keyword before checkEnd.
    ''' </summary>
    Private Function handlePayloadRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer

        initSb(actSb, iMain, iSub)

        i = aLine.ToUpper.IndexOf("PAYLOAD")
        actSb.Append("  PAYLOAD")
        i = i + 7
        actSb.Append(parseIndOptions(i, aLine, True))
        actSb.Append(checkEnd(i, aLine))
        Return actSb.ToString
    End Function

    ''' <summary>
    ''' The search for "OFFSET CONDITION" is case-sensitive and needs exactly one space between the
    ''' words; i is then advanced by 16, that text's length.
    ''' </summary>
    Private Function handleOffsetCondRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), aSb As New Text.StringBuilder(10), i As Integer
        initSb(actSb, iMain, iSub)

        i = aLine.IndexOf("OFFSET CONDITION")
        actSb.Append("  OFFSET CONDITION")
        i = i + 16

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        ' Collects a run of 'P' and 'R' characters, which must be exactly "PR", so "RP" or "PPR"
        ' is rejected before parsePrP reads the register part.
        For i = i To aLine.Length - 1
            If "PR".Contains(aLine(i)) Then
                aSb.Append(aLine(i))
            Else
                Exit For
            End If
        Next

        If aSb.ToString <> "PR" Then Throw New Exception("'PR'" & PUExpected)
        actSb.Append(" PR")
        actSb.Append(parsePrP(i, aLine, True))
        actSb.Append(checkEnd(i, aLine))

        Return actSb.ToString
    End Function

    ''' <summary>
    ''' Finds "UFRAME" but advances i by 10, the length of "UFRAME_NUM", so parsing resumes just
    ''' after the full keyword. A group mask is recognised only if '[' follows immediately with no
    ''' space. The value is a digit string that checkInteger validates against 0 and 100.
    ''' </summary>
    Private Function handleUframeNumRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer, ziffern As String
        initSb(actSb, iMain, iSub)
        actSb.Append("  ")
        i = aLine.IndexOf("UFRAME")
        actSb.Append("UFRAME_NUM")
        i = i + 10

        If aLine(i) = "[" Then
            actSb.Append("[")
            i += 1
            actSb.Append(parseGpMask(i, aLine))
            actSb.Append("]")
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(PUExpected)
        Else
            actSb.Append("=")
            i = i + 1
        End If
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        ziffern = ""
        For i = i To aLine.Length - 1
            ' Me is needed here because the local variable ziffern shadows the class member of the
            ' same name that holds the allowed digit characters.
            If Me.ziffern.Contains(aLine(i)) Then
                ziffern = ziffern & aLine(i)
            Else
                Exit For
            End If
        Next
        checkInteger(ziffern, 0, 100)
        actSb.Append(ziffern)

        actSb.Append(checkEnd(i, aLine))
        handleUframeNumRow = actSb.ToString
    End Function

    ''' <summary>
    ''' The user-frame assignment has the form UFRAME, index options read by parseIndOptions(False),
    ''' "=", then a PR register parsed by parsePrP.
    ''' </summary>
    Private Function handleUFRAMERow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer, aSb As Text.StringBuilder
        initSb(actSb, iMain, iSub)

        i = aLine.IndexOf("UFRAME")
        actSb.Append("  UFRAME")
        i = i + 6

        actSb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        If aLine(i) = "=" Then
            actSb.Append("=")
        Else
            Throw New Exception(PUglExp)
        End If
        ' No spaces are skipped after '=', so "PR" must follow it directly; with a space in
        ' between, the collected run is empty and "'PR'" plus PUExpected is thrown.
        i = i + 1

        aSb = New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            If "PR".Contains(aLine(i)) Then
                aSb.Append(aLine(i))
            Else
                Exit For
            End If
        Next
        If aSb.ToString = "PR" Then
            actSb.Append("PR")
        Else
            Throw New Exception("'PR'" & PUExpected)
        End If
        actSb.Append(parsePrP(i, aLine, True))
        actSb.Append(checkEnd(i, aLine))

        Return actSb.ToString
    End Function

    ''' <summary>
    ''' Mirrors handleUframeNumRow for the tool number. "UTOOL" is located, but i is advanced by 9,
    ''' the length of "UTOOL_NUM". The same optional group mask, '=' and 0 to 100 digit check
    ''' follow.
    ''' </summary>
    Private Function handleUToolNumRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer, ziffern As String
        initSb(actSb, iMain, iSub)

        actSb.Append("  ")
        i = aLine.IndexOf("UTOOL")

        actSb.Append("UTOOL_NUM")
        i = i + 9

        If aLine(i) = "[" Then
            actSb.Append("[")
            i += 1
            actSb.Append(parseGpMask(i, aLine))
            actSb.Append("]")
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        If aLine(i) <> "=" Then
            Throw New Exception(PUglExp)
        Else
            actSb.Append("=")
            i = i + 1
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        ziffern = ""
        For i = i To aLine.Length - 1
            If Me.ziffern.Contains(aLine(i)) Then
                ziffern = ziffern & aLine(i)
            Else
                Exit For
            End If
        Next

        checkInteger(ziffern, 0, 100)
        actSb.Append(ziffern)

        actSb.Append(checkEnd(i, aLine))
        handleUToolNumRow = actSb.ToString
    End Function

    ''' <summary>
    ''' Mirrors handleUFRAMERow with the keyword "UTOOL", advancing i by its 5 characters. "PR" must
    ''' likewise follow '=' with no space between them.
    ''' </summary>
    Private Function handleUTOOLRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer, aSb As Text.StringBuilder
        initSb(actSb, iMain, iSub)

        i = aLine.IndexOf("UTOOL")
        actSb.Append("  UTOOL")
        i = i + 5

        actSb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next
        If aLine(i) = "=" Then
            actSb.Append("=")
        Else
            Throw New Exception(PUglExp)
        End If
        i = i + 1

        aSb = New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            If "PR".Contains(aLine(i)) Then
                aSb.Append(aLine(i))
            Else
                Exit For
            End If
        Next
        If aSb.ToString = "PR" Then
            actSb.Append("PR")
        Else
            Throw New Exception("'PR'" & PUExpected)
        End If
        actSb.Append(parsePrP(i, aLine, True))
        actSb.Append(checkEnd(i, aLine))

        Return actSb.ToString
    End Function

    ''' <summary>
    ''' Finds RUN case-sensitively, outputs "  RUN " and leaves the called program's name and
    ''' arguments to parseCall before checkEnd.
    ''' </summary>
    Private Function handleRunRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim actSb As New Text.StringBuilder(50), i As Integer
        initSb(actSb, iMain, iSub)

        i = aLine.IndexOf("RUN")
        i = i + 3
        actSb.Append("  RUN ")
        actSb.Append(parseCall(i, aLine))
        actSb.Append(checkEnd(i, aLine))

        Return actSb.ToString
    End Function

End Class
