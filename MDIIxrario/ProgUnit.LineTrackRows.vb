Partial Public Class ProgUnit
#Region "PROG to PROG conversion"
    ''' <summary>
    ''' This rebuilds a LINESIM line in normalized form. i walks aLine left to right, and blanks
    ''' between tokens are replaced by the single blanks written here. Each syntax error throws an
    ''' Exception whose message names the token that was expected.
    ''' </summary>
    Private Function handleLinesimRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  LINESIM")
        ' IndexOf is case-sensitive and returns the first occurrence, so the keyword must be upper
        ' case. Parsing starts at the first match of this text in the line.
        Dim i As Integer = aLine.IndexOf("LINESIM")
        i = i + "LINESIM".Length   'points to first char after "LINESIM"
        ' The bracket must follow the keyword with no blank. If the keyword ends the line, Chars
        ' throws IndexOutOfRangeException.
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 2))    ' allow only 1 left=2 digit
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        Dim sOff As New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            ' This collects the longest run of the letters O, N and F, so only exactly "ON" or
            ' "OFF" passes. "ONF" or "OFFF" is rejected, not partly matched. Because R is not in
            ' the set, "ONR[5]" still parses and is written as "ON R[5]".
            If "ONF".Contains(aLine.Chars(i)) Then
                sOff.Append(aLine.Chars(i))
            Else
                Exit For
            End If
        Next i
        If sOff.ToString = "ON" Or sOff.ToString = "OFF" Then
            sb.Append(sOff.ToString)
        Else
            Throw New Exception("'ON' or 'OFF' expected")
        End If
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        ' R may come after blanks following ON/OFF, but '[' must follow R directly.
        If aLine.Chars(i) = "R" Then
            sb.Append(" R")
            i = i + 1
        Else
            Throw New Exception("'R' expected")
        End If
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 32766))    ' allow only 1 left=5 digit
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleLinesimRow

    Private Function handleLinecountRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  LINECOUNT")
        Dim i As Integer = aLine.IndexOf("LINECOUNT")
        i = i + "LINECOUNT".Length              'points to first char after "LINECOUNT"
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 2))    ' allow only 1 left=2 digit
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If

        'parse a line number
        sb.Append(parseInd1Options(i, aLine, 32766))    ' allow only 1 left=5 max no
        'at this point, i points to char after no

        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleLinecountRow

    Private Function handleLinerateRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  LINERATE")
        Dim i As Integer = aLine.IndexOf("LINERATE")
        i = i + "LINERATE".Length              'points to first char after "LINERATE"
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 2))    ' allow only 1 left=2 digit
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        sb.Append(parseInd1Options(i, aLine, 32766))
        'at this point, i points to char after 1st index

        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleLinerateRow

    Private Function handleLineStopRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  LINESTOP")
        Dim i As Integer = aLine.IndexOf("LINESTOP")
        i = i + "LINESTOP".Length              'points to first char after "LINESTOP"
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 2))    ' allow only 1 left=2 digit
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        sb.Append(parseInd1Options(i, aLine, 32766))
        'at this point, i points to char after 1st index

        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleLineStopRow

    Private Function handleSettrigRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        ' The blank after the keyword is written here, so the text from parseLNSch always follows
        ' exactly one blank.
        sb.Append("  SETTRIG ")
        Dim i As Integer = aLine.IndexOf("SETTRIG")
        i = i + "SETTRIG".Length        'points to first char after "SETTRIG"
        sb.Append(parseLNSch(i, aLine))
        'at this point i should point to a space
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        If aLine.Chars(i) = "R" Then
            sb.Append(" R")
            i = i + 1
        Else
            Throw New Exception("'R' expected")
        End If
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 32766))    ' allow only 1 left
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSettrigRow

    Private Function handleSetboundRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  SETBOUND ")
        Dim i As Integer = aLine.IndexOf("SETBOUND")
        i = i + "SETBOUND".Length        'points to first char after "SETBOUND"
        sb.Append(parseLNSch(i, aLine))
        'at this point i should point to a space
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        Dim sb2 As New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            ' This collects the longest run of B, O, U, N and D, so "BOUNDD" is rejected. The '['
            ' must follow BOUND directly, since no blanks are skipped before the bracket check.
            If "BOUND".Contains(aLine.Chars(i)) Then
                sb2.Append(aLine.Chars(i))
            Else
                Exit For
            End If
        Next i
        If sb2.ToString = "BOUND" Then
            sb.Append(" BOUND")
        Else
            Throw New Exception("'BOUND' expected")
        End If

        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 10))    ' allow only 0 or 1
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        ' Two position registers follow BOUND[...] and are written with one blank between them.
        ' The second call continues from i as the first left it.
        sb.Append(parsePR(i, aLine))
        sb.Append(" ")
        sb.Append(parsePR(i, aLine))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSetboundRow

    Private Function handleSelboundRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  SELBOUND ")
        Dim i As Integer = aLine.IndexOf("SELBOUND")
        i = i + "SELBOUND".Length        'points to first char after "SELBOUND"
        sb.Append(parseLNSch(i, aLine))
        'at this point i should point to a space
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        Dim sb2 As New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            If "BOUND".Contains(aLine.Chars(i)) Then
                sb2.Append(aLine.Chars(i))
            Else
                Exit For
            End If
        Next i
        If sb2.ToString = "BOUND" Then
            sb.Append(" BOUND")
        Else
            Throw New Exception("'BOUND' expected")
        End If
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 10))    ' allow only 0 or 1
        'at this point, i points to char after 1st index
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i = i + 1
        Else
            Throw New Exception(MyLocals.PUkl2Exp)
        End If
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSelboundRow

    Private Function handleSetextrmRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  SETEXTRM ")
        Dim i As Integer = aLine.IndexOf("SETEXTRM")
        i = i + "SETEXTRM".Length        'points to first char after "SETEXTRM"
        sb.Append(parseLNSch(i, aLine))
        sb.Append(" ")
        sb.Append(parsePR(i, aLine))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSetextrmRow


    Private Function handleAccutrigRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  ACCUTRIG ")
        Dim i As Integer = aLine.IndexOf("ACCUTRIG")
        i = i + "ACCUTRIG".Length        'points to first char after "ACCUTRIG"
        sb.Append(parseLNSch(i, aLine))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleAccutrigRow

    Private Function handleTrkuframeRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  TRKUFRAME ")
        Dim i As Integer = aLine.IndexOf("TRKUFRAME")
        i = i + "TRKUFRAME".Length        'points to first char after "TRKUFRAME"
        sb.Append(parseLNSch(i, aLine))
        sb.Append(" ")
        sb.Append(parsePR(i, aLine))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleTrkuframeRow

    Private Function handleVisuframeRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  VISUFRAME ")
        Dim i As Integer = aLine.IndexOf("VISUFRAME")
        i = i + "VISUFRAME".Length        'points to first char after "VISUFRAME"
        sb.Append(parseLNSch(i, aLine))
        sb.Append(" ")
        sb.Append(parsePR(i, aLine))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleVisuframeRow

    Private Function handleSampleStartRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  Sample Start")
        ' The output spells "Sample Start", but the input is located by the first upper-case
        ' "START" in the line. Example: "...START[07]" gives "  Sample Start[07]".
        Dim i As Integer = aLine.IndexOf("START")
        i = i + "START".Length        'points to first char after "START"
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
        Else
            Throw New Exception("'[' expected")
        End If
        i = i + 1
        Dim s As String = ""
        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine.Chars(i)) Then
                s = s + aLine.Chars(i)
            Else
                ' Integer.Parse acts only as a check here. An empty digit run throws
                ' FormatException and a run beyond Int32 range throws OverflowException. The digit
                ' text s is appended unchanged, not n, so "[07]" stays "[07]".
                Dim n As Integer = Integer.Parse(s)
                sb.Append(s)
                Exit For
            End If
        Next i

        ' If the digits run to the end of the line, the loop ends without appending them and i
        ' equals aLine.Length, so this access throws IndexOutOfRangeException.
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
        Else
            Throw New Exception("']' expected")
        End If
        i = i + 1
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSampleStartRow

    Private Function handleSampleEndRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  Sample End")
        ' The first "END" in the line is used, and everything after it is left to checkEnd.
        Dim i As Integer = aLine.IndexOf("END")
        i = i + "END".Length        'points to first char after "END"
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handleSampleEndRow

    ''' <summary>
    ''' Example: "GUN ATTACH[2]" is written as the indent followed by "  GUN ATTACH[2]".
    ''' </summary>
    Private Function handleGunRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        sb.Append("  GUN ")
        Dim i As Integer = aLine.IndexOf("GUN")
        i = i + "GUN".Length        'points to first char after "GUN"
        'get to the next non-space character
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then
                Exit For
            End If
        Next i
        Dim s As String = ""
        ' Everything up to '[' is taken, including blanks, so "ATTACH [1]" fails the ATTACH/DETACH
        ' test.
        For i = i To aLine.Length - 1
            If aLine.Chars(i) = "[" Then
                Exit For
            End If
            s += aLine.Chars(i)
        Next i
        If s = "ATTACH" Or s = "DETACH" Then
            sb.Append(s)
        Else
            Throw New Exception("'ATTACH' or 'DETACH' expected")
        End If

        ' If no '[' was found, i equals aLine.Length here and this access throws
        ' IndexOutOfRangeException.
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
        Else
            Throw New Exception("'[' expected")
        End If
        i = i + 1
        s = ""
        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine.Chars(i)) Then
                s = s + aLine.Chars(i)
            Else
                ' Same check as in handleSampleStartRow: an empty or out-of-range digit run throws
                ' before anything is appended.
                Dim n As Integer = Integer.Parse(s)
                sb.Append(s)
                Exit For
            End If
        Next i

        If aLine.Chars(i) = "]" Then
            sb.Append("]")
        Else
            Throw New Exception("']' expected")
        End If
        i = i + 1
        sb.Append(checkEnd(i, aLine))

        Return sb.ToString
    End Function    'handleGunRow

    Private Function parsePressMotn(ByVal aLine As String, ByRef i As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        sb.Append("PRESS_MOTN")
        ' The incoming i is ignored and set again from the first "MOTN" in the line. The output is
        ' always spelled PRESS_MOTN. Example: "PRESS_MOTN[SD=12,P = 3 ]" becomes
        ' "PRESS_MOTN[SD=12,P=3]".
        i = aLine.IndexOf("MOTN")
        i = i + "MOTN".Length
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
        Else
            Throw New Exception("'[' expected")
        End If
        Dim s As String = ""
        i = i + 1   'point to 1st char after '['
        ' Everything up to '=' is kept verbatim, so "SD =" yields "SD " and fails the check;
        ' blanks are allowed around the '=' after P but not here.
        For i = i To aLine.Length - 1
            If aLine.Chars(i) = "=" Then
                Exit For
            End If
            s = s + aLine.Chars(i)
        Next
        If s = "SD" Then
            sb.Append("SD")
        Else
            Throw New Exception("'SD' expected")
        End If
        If aLine.Chars(i) = "=" Then
            sb.Append("=")
        Else
            Throw New Exception("")
        End If
        i = i + 1
        'now look for numbers
        s = ""
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine.Chars(i)) Then Exit For
            s = s + aLine.Chars(i)
        Next
        If s.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(s)
        End If
        ' The comma must follow the SD digits directly, since no blanks are skipped before it.
        If aLine.Chars(i) = "," Then
            sb.Append(",")
            i = i + 1
        Else
            Throw New Exception("',' expected")
        End If
        s = ""
        ' The name after the comma ends at a blank or '=', so only "P" passes; "P=" and "P =" are
        ' both accepted.
        For i = i To aLine.Length - 1
            If " =".Contains(aLine.Chars(i)) Then Exit For
            s = s + aLine.Chars(i)
        Next
        If s <> "P" Then Throw New Exception("'P' expected")
        sb.Append("P")
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit For
        Next
        If aLine.Chars(i) = "=" Then
            sb.Append("=")
            i = i + 1
        Else
            Throw New Exception("'=' expected")
        End If
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit For
        Next

        s = ""
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine.Chars(i)) Then Exit For
            s = s + aLine.Chars(i)
        Next
        If s.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(s)
        End If

        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit For
        Next
        ' Blanks before the closing ']' are skipped. i is left after it for checkEnd, which judges
        ' the rest of the line.
        If aLine.Chars(i) <> "]" Then Throw New Exception("'] expected")
        sb.Append("]")
        i = i + 1

        Return sb.ToString
    End Function    'parsePressMotn

    Private Function handlePressMotnRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New Text.StringBuilder(30)
        initSb(sb, iMain, iSub) 'set spaces to start the StringBuilder
        ' The 0 is overwritten inside parsePressMotn; the value that matters is where i stops
        ' after ']'.
        Dim i As Integer = 0
        sb.Append("  ")
        sb.Append(parsePressMotn(aLine, i))
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function    'handlePressMotnRow
#End Region
End Class
