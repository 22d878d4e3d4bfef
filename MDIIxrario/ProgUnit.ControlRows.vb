' Rebuilds single control-statement rows of a program listing into a normalized text form, with
' one handler per statement kind. Each handler starts a StringBuilder through initSb with the main
' and sub numbers and finds its keyword with IndexOf. It appends the keyword in fixed spelling
' after two spaces and moves an index past the keyword. That index is passed by reference to
' helper parsers such as parseZone, parseCall, parseInteger or parsePrP. Each parser consumes
' characters and leaves the index on the first unread one, so checkEnd or a Substring can handle
' the tail; syntax errors throw an Exception carrying one of the class's message strings.
Imports System.Text

Partial Public Class ProgUnit

    Private Function handlePauseRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        ' Precondition shared by every handler: the line must contain the keyword, because a -1
        ' from IndexOf would start the scan at keyword length minus one.
        iHelp = aLine.IndexOf("PAUSE")
        aSb.Append("  PAUSE")
        ' 5 is the length of "PAUSE", so checkEnd starts right after the keyword; every handler
        ' below uses the same keyword-length offset.
        iHelp += 5
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleAbortRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("ABORT")
        iHelp += 5
        aSb.Append("  ABORT")
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    ''' <summary>
    ''' Accepts ERROR_PROG, optional spaces, "=" and a call target, and drops the spaces around "=":
    ''' "ERROR_PROG = X" becomes "  ERROR_PROG=" followed by parseCall's text for X and then
    ''' checkEnd's text.
    ''' </summary>
    Private Function handleErrorRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("ERROR_PROG")
        iHelp += 10
        aSb.Append("  ERROR_PROG")
        ' The For counter keeps its value on Exit For, so iHelp ends on the first non-space
        ' character; a non-space character must follow, since reading Chars at aLine.Length is out
        ' of range.
        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp
        If aLine.Chars(iHelp) = "=" Then
            aSb.Append("=")
            iHelp += 1
        Else
            ' A missing "=" rejects the whole row with the PUglExp message.
            Throw New Exception(PUglExp)
        End If
        aSb.Append(parseCall(iHelp, aLine))
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    ''' <summary>
    ''' Same grammar as handleErrorRow with the RESUME_PROG keyword; the two leading spaces are
    ''' appended separately before it.
    ''' </summary>
    Private Function handleResumeProg(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)
        aSb.Append("  ")

        iHelp = aLine.IndexOf("RESUME_PROG")
        iHelp += 11
        aSb.Append("RESUME_PROG")
        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp
        If aLine.Chars(iHelp) = "=" Then
            aSb.Append("=")
            iHelp += 1
        Else
            Throw New Exception(PUglExp)
        End If
        aSb.Append(parseCall(iHelp, aLine))
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    ''' <summary>
    ''' Parses a parenthesized, comma-separated list starting at i, skipping spaces between tokens
    ''' and leaving i just past ")". Each element is an R reference with whatever parseIndOptions
    ''' accepts, a single-quoted literal, or a number from parseDouble. For example, "( 'A' , 'B' )"
    ''' yields "('A','B')".
    ''' </summary>
    Private Function parseZone(ByRef i As Integer, ByVal aRow As String) As String
        Dim aSb As New StringBuilder(20)
        ' Stays False here and is only handed to parseDouble.
        Dim bExrOn As Boolean = False
        ' Set only when an element is followed by ",", so ")" ends the list and any other
        ' character throws.
        Dim bComma As Boolean = False

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        If aRow.Chars(i) = "(" Then
            aSb.Append("(")
            i += 1
        Else
            Throw New Exception(PUrKlExp)
        End If

        Do
            bComma = False
            For i = i To aRow.Length - 1
                If aRow.Chars(i) <> " " Then Exit For
            Next i
            If aRow.Chars(i) = "R" Then
                aSb.Append("R")
                i += 1
                For i = i To aRow.Length - 1
                    If aRow.Chars(i) <> " " Then Exit For
                Next i
                aSb.Append(parseIndOptions(i, aRow, False))
            ElseIf aRow.Chars(i) = "'" Then
                aSb.Append("'")
                i += 1
                For i = i To aRow.Length - 1
                    If aRow.Chars(i) = "'" Then
                        aSb.Append("'")
                        i += 1
                        Exit For
                    End If
                    aSb.Append(aRow.Chars(i))
                Next i
            ElseIf dZiffern.Contains(aRow.Chars(i)) Then
                aSb.Append(parseDouble(i, aRow, bExrOn))
            Else
                Throw New Exception(PUUnexp)
            End If
            For i = i To aRow.Length - 1
                If aRow.Chars(i) <> " " Then Exit For
            Next i
            If aRow.Chars(i) = "," Then
                aSb.Append(",")
                i += 1
                bComma = True
            ElseIf aRow.Chars(i) = ")" Then
                aSb.Append(")")
                i += 1
            Else
                Throw New Exception(PUUnexp)
            End If
        Loop While bComma

        Return aSb.ToString
    End Function

    Private Function handleEnterRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("ENTER I-ZONE")
        ' 12 is the length of "ENTER I-ZONE", including its inner space.
        iHelp += 12
        aSb.Append("  ENTER I-ZONE")
        aSb.Append(parseZone(iHelp, aLine))
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleExitRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("EXIT I-ZONE")
        iHelp += 11
        aSb.Append("  EXIT I-ZONE")
        aSb.Append(parseZone(iHelp, aLine))
        ' Unlike ENTER I-ZONE, this handler copies everything after ")" unchanged instead of
        ' passing it through checkEnd.
        aSb.Append(aLine.Substring(iHelp))
        Return aSb.ToString
    End Function

    Private Function handleSafeRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("SAFE ZONE")
        iHelp += 9
        aSb.Append("  SAFE ZONE")
        aSb.Append(parseZone(iHelp, aLine))
        ' Like EXIT I-ZONE, the rest of the line after the zone list is kept verbatim.
        aSb.Append(aLine.Substring(iHelp))
        Return aSb.ToString
    End Function

    Private Function handleMakroRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(30)

        initSb(aSb, iMain, iSub)

        Dim iHelp As Integer = 0
        Dim iIndex As Integer = 0

        ' Tries the mrxMakroStrings entries in array order and keeps the first one found anywhere
        ' in the line, so an earlier entry wins when it is contained in a later one; after Exit
        ' For, iHelp still indexes the match.
        For iHelp = 0 To mrxMakroStrings.Length - 1
            iIndex = aLine.IndexOf(mrxMakroStrings(iHelp))
            If iIndex <> -1 Then Exit For
        Next iHelp

        ' Reaching -1 here means the loop ran through every entry without a match.
        If iIndex = -1 Then Throw New Exception(PUunbekMakro)

        aSb.Append("  ")
        aSb.Append(mrxMakroStrings(iHelp))
        ' The macro name must be followed by a zone list, which parseZone reads from just past the
        ' name.
        iIndex += mrxMakroStrings(iHelp).Length
        aSb.Append(parseZone(iIndex, aLine))
        aSb.Append(checkEnd(iIndex, aLine))
        Return aSb.ToString
    End Function

    Private Function handleToolOffsRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("TOOL_OFFSET")
        aSb.Append("  TOOL_OFFSET")
        iHelp += 11
        Dim aPrefix As New StringBuilder(20)

        ' Skips spaces, then reads one word up to the next space; it must be exactly CONDITION, so
        ' "CONDITION;" fails.
        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp
        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) = " " Then Exit For
            aPrefix.Append(aLine.Chars(iHelp))
        Next iHelp
        If aPrefix.ToString <> "CONDITION" Then
            Throw New Exception("'CONDITION'" & PUExpected)
        Else
            aSb.Append(" CONDITION")
        End If

        Dim aKey As String = ""
        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp
        ' Collects the longest run of the letters P and R. "PR[2]" gives "PR" and stops at "[",
        ' while "RP" or "PRR" fall to the error branch.
        For iHelp = iHelp To aLine.Length - 1
            If "PR".Contains(aLine.Chars(iHelp)) = False Then Exit For
            aKey = aKey & aLine.Chars(iHelp)
        Next iHelp

        Select Case aKey
            Case "PR"
                aSb.Append(" PR")
                ' parsePrP reads from the character after PR and moves iHelp forward for checkEnd.
                aSb.Append(parsePrP(iHelp, aLine, True))
            Case Else
                Throw New Exception("'PR'" & PUExpected)
        End Select

        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleLockPregRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("LOCK PREG")
        aSb.Append("  LOCK PREG")
        iHelp += 9
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleUnlockPregRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        ' "LOCK PREG" also occurs inside "UNLOCK PREG", so handleLockPregRow given an UNLOCK row
        ' would emit only LOCK PREG; UNLOCK rows must be routed here.
        iHelp = aLine.IndexOf("UNLOCK PREG")
        aSb.Append("  UNLOCK PREG")
        iHelp += 11
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleColDetOnRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("COL DETECT ON")
        aSb.Append("  COL DETECT ON")
        iHelp += 13
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleColDetOffRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("COL DETECT OFF")
        aSb.Append("  COL DETECT OFF")
        iHelp += 14
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    ''' <summary>
    ''' Called with i on the "R" itself, which is appended without a check. It requires "[", then an
    ''' integer that parseInteger checks against 1 and 200, then whatever skipLangtext handles up to
    ''' ":" or "]", and finally "]".
    ''' </summary>
    Private Function parseRPara(ByRef i As Integer, ByVal aRow As String, ByVal olim As Integer) As String
        Dim aSb As New StringBuilder(20)
        Dim aHLPsb As New StringBuilder(20)

        aSb.Append("R")
        i += 1

        If aRow.Chars(i) = "[" Then
            aSb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If

        aSb.Append(parseInteger(i, aRow, 1, 200))
        skipLangtext(aSb, i, aRow, ":]")
        If aRow.Chars(i) = "]" Then
            aSb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If

        Return aSb.ToString

    End Function

    ''' <summary>
    ''' Consumes the longest run of ziffern characters from i and leaves i on the first other
    ''' character. checkInteger validates the text against ulim and olim before it is returned
    ''' unchanged.
    ''' </summary>
    Private Function parseInteger(ByRef i As Integer, ByVal aRow As String, ByVal ulim As Integer, ByVal olim As Integer) As String
        Dim aSb As New StringBuilder(20)

        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) = False Then Exit For
            aSb.Append(aRow.Chars(i))
        Next i

        checkInteger(aSb.ToString, ulim, olim)

        Return aSb.ToString
    End Function

    ''' <summary>
    ''' Accepts a bare integer from 1 to 200, an R[...] reference from parseRPara, or a G mask from
    ''' parseGpMask followed by either form; for example, "12;" returns "12" with i on ";".
    ''' </summary>
    Private Function parseColGuardRow(ByRef i As Integer, ByVal aRow As String) As String
        Dim aSb As New StringBuilder(20)
        Dim aHLPsb As New StringBuilder(10)

        If ziffern.Contains(aRow.Chars(i)) Then
            aSb.Append(parseInteger(i, aRow, 1, 200))
            Return aSb.ToString
        End If
        Select Case aRow.Chars(i)
            Case "R"
                aSb.Append(parseRPara(i, aRow, 200))
            Case "G"
                aSb.Append(parseGpMask(i, aRow))
                ' After the mask, an R starts a register reference and any other character is read
                ' as an integer.
                If aRow.Chars(i) = "R" Then
                    aSb.Append(parseRPara(i, aRow, 200))
                Else
                    aSb.Append(parseInteger(i, aRow, 1, 200))
                End If
            Case Else
                Throw New Exception(PUrgZiff)
        End Select
        Return aSb.ToString
    End Function

    Private Function handleColGuardRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        ' Only "COL" is searched; the fixed 16 skips the whole "COL GUARD ADJUST" phrase, so the
        ' row must spell it with single spaces.
        iHelp = aLine.IndexOf("COL")
        ' The trailing space separates keyword and argument, because parseColGuardRow emits no
        ' leading space.
        aSb.Append("  COL GUARD ADJUST ")
        iHelp += 16

        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp

        aSb.Append(parseColGuardRow(iHelp, aLine))
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleMonitorRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("MONITOR")
        aSb.Append("  MONITOR ")
        iHelp = iHelp + 7

        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp

        ' Copies the monitor name verbatim up to the first space or ";", leaving iHelp there for
        ' checkEnd; "MONITOR  M1 ;" becomes "  MONITOR M1" followed by checkEnd's text.
        For iHelp = iHelp To aLine.Length - 1
            If " ;".Contains(aLine.Chars(iHelp)) Then Exit For
            aSb.Append(aLine.Chars(iHelp))
        Next iHelp

        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleMonEndRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer

        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("MONITOR")
        aSb.Append("  MONITOR END ")
        ' 11 is the length of "MONITOR END" found from the MONITOR position, so exactly one space
        ' must separate the two words.
        iHelp = iHelp + 11

        For iHelp = iHelp To aLine.Length - 1
            If aLine.Chars(iHelp) <> " " Then Exit For
        Next iHelp

        For iHelp = iHelp To aLine.Length - 1
            If " ;".Contains(aLine.Chars(iHelp)) Then Exit For
            aSb.Append(aLine.Chars(iHelp))
        Next iHelp

        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleStickDetOnRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("STICK")
        aSb.Append("  STICK DETECT ON")
        ' Only STICK is searched; 15 is the length of "STICK DETECT ON", which assumes single
        ' spaces.
        iHelp += 15
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

    Private Function handleStickDetOffRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim aSb As New StringBuilder(50)
        Dim iHelp As Integer
        initSb(aSb, iMain, iSub)

        iHelp = aLine.IndexOf("STICK")
        aSb.Append("  STICK DETECT OFF")
        ' 16 is the length of "STICK DETECT OFF", one character longer than the ON form.
        iHelp += 16
        aSb.Append(checkEnd(iHelp, aLine))
        Return aSb.ToString
    End Function

End Class
