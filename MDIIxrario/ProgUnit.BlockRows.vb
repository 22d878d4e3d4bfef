' Parses single alarm-definition source lines for one statement kind each (PS, CASE, ELSE, ENDIF,
' END, IB, PNIO, DEFENC, GONE_TIME, LINE) and rebuilds each line as a normalized output row. Every
' handler starts its row with initSb using iMain and iSub, then finds its keyword with IndexOf and
' moves a cursor i forward through the line. Along the way it skips blanks, collects tokens,
' checks their ranges with checkInteger or checkDouble, and appends canonical text. Any mismatch
' throws an Exception carrying a message, which stops the row. Keywords are matched in upper case,
' while some are written back in lower case ("mm", "sec", "attach"). Most handlers finish by
' appending checkEnd(i, aLine) for whatever follows the cursor. The ENDIF handler also updates the
' shared mIfThenCount and mEndIfRowNum fields.
Imports System.Text
Imports System.Text.RegularExpressions
Imports MDIIxrario.UserControls

Partial Public Class ProgUnit

    'Developed for alarm definitions only
    Private Function handlePsRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        ' Every alternative is anchored at both ends, so only an exact keyword matches. A partial
        ' prefix such as "D", "P" or "TC_" never matches.
        Dim handPsReg As New System.Text.RegularExpressions.Regex("^DO$|^R$|^F$|^M$|^GO$|^SO$|^AO$|^\$$|^PR$|^UO$|^RO$|^IF$|^TC_ONLINE$")
        Dim foundKeyWord, reckognisedOp As Boolean
        Dim tempSb, sb As StringBuilder
        Dim tempStr As String
        sb = New StringBuilder(30)
        initSb(sb, iMain, iSub)
        sb.Append("  PS ")
        tempSb = New StringBuilder(10)
        Dim i As Integer
        'get number
        i = aLine.IndexOf("PS")
        i += 2 'PS
        ' Only blanks are skipped here, so the digits must start right after them. The cursor
        ' lands on the first non-blank character after "PS".
        Do Until i >= aLine.Length
            If Not (aLine(i) = " ") Then Exit Do
            i += 1
        Loop
        Dim startPos As Integer
        ' startPos is kept only as a record of where the number began.
        startPos = i 'storing the start position for search
        Do Until i >= aLine.Length
            If Not dZiffern.Contains(aLine(i)) Then Exit Do
            tempSb.Append(aLine(i))
            i += 1
        Loop
        'if at least one digit after PS
        checkInteger(tempSb.ToString(), -32768, 32766)
        sb.Append(tempSb.ToString)
        tempSb = New StringBuilder(10)
        ' The run of 'M' characters must follow the digits with no blank in between. For example,
        ' "PS 5 MM" collects nothing here and throws, while "PS 5MM" collects "MM" and passes.
        ' Exactly two M's are accepted, so "M" and "MMM" are both rejected.
        Do Until i > aLine.Length - 1
            If aLine(i) <> "M" Then Exit Do
            tempSb.Append(aLine(i))
            i += 1
        Loop
        If tempSb.ToString <> "MM" Then Throw New Exception("'mm'" & PUExpected)
        sb.Append("mm ")
        'skip blanks
        Do Until i > aLine.Length - 1
            If aLine(i) <> " " Then Exit Do
            i += 1
        Loop
        'number 
        tempSb = New StringBuilder(10)
        Do Until i > aLine.Length - 1
            If Not dZiffern.Contains(aLine(i)) Then Exit Do
            tempSb.Append(aLine(i))
            i += 1
        Loop
        ' The time value is gathered from characters in dZiffern and must lie between -32.76 and
        ' 32.76.
        checkDouble(tempSb.ToString(), -32.76, 32.76)
        sb.Append(tempSb.ToString)

        'sec
        tempSb = New StringBuilder(10)
        ' Any run made of the letters S, E and C is collected, but only the exact text "SEC"
        ' passes. For example, "SECS" collects all four letters and throws.
        Do Until i > aLine.Length - 1
            If "SEC".Contains(aLine(i)) = False Then Exit Do
            tempSb.Append(aLine(i))
            i += 1
        Loop
        If tempSb.ToString <> "SEC" Then Throw New Exception(PUSec1Exp)
        sb.Append("sec")
        sb.Append(" ")
        'skip blanks
        Do Until i > aLine.Length - 1
            If aLine(i) <> " " Then Exit Do
            i += 1
        Loop
        foundKeyWord = False
        tempSb = New StringBuilder(10)
        Dim lineSb As New StringBuilder(10)
        tempStr = ""
        ' lineSb grows one character at a time and is never reset. Before the first match the loop
        ' keeps going. While the prefix keeps matching, tempStr is updated, so the longest keyword
        ' wins. For example, "RO[1]" matches "R", then "RO", and stops at '[' with tempStr = "RO".
        ' If nothing ever matches, the loop runs to the end of the line and the next line throws.
        Do Until i > aLine.Length - 1
            lineSb.Append(aLine(i))
            If handPsReg.IsMatch(lineSb.ToString) Then
                foundKeyWord = True
                tempStr = lineSb.ToString
            ElseIf foundKeyWord Then
                Exit Do
            End If
            i += 1
        Loop
        ' When the loop exits on a failed match, i is left on the character after the keyword,
        ' which is where the parser helpers below begin.
        If Not foundKeyWord Then Throw New Exception(PUUnexp)
        sb.Append(tempStr)
        reckognisedOp = True
        Dim eqPos As Integer = aLine.IndexOf("=")
        ' Every keyword the regex accepts has its own branch here, and "UO" and "RO" share the DO
        ' parser.
        Select Case tempStr
            Case "DO"
                sb.Append(parseDo(i, aLine, True))
            Case "R"
                sb.Append(parseR(i, aLine, True))
            Case "F"
                sb.Append(parseF(i, aLine, True))
            Case "M"
                sb.Append(parseM(i, aLine))
            Case "GO"
                sb.Append(parseGo(i, aLine, True))
            Case "SO"
                sb.Append(parseSO(i, aLine))
            Case "AO"
                sb.Append(parseAO(i, aLine, True))
            Case "$"
                sb.Append(parseParaRow(i, aLine))
            Case "PR"
                sb.Append(parsePrP(i, aLine, False))
                ' After the PR operand, blanks are skipped and '=' is required before the
                ' parameter list is parsed from the next character.
                Do Until i > aLine.Length - 1
                    If aLine(i) <> " " Then Exit Do
                    i += 1
                Loop
                If aLine(i) = "=" Then
                    sb.Append("=")
                Else
                    Throw New Exception(PUglExp)
                End If
                i += 1
                sb.Append(getParas(i, aLine, True))
            Case "UO", "RO"
                sb.Append(parseDo(i, aLine, True))
            Case "IF"
                sb.Append(parseIf(i, aLine, True))
            Case "TC_ONLINE"
                sb.Append(parseTcOnl(i, aLine))
            Case Else
                reckognisedOp = False
        End Select
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function

    'Developed for alarm definitions only
    Private Function handleCaseRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim Para As Boolean
        Dim i As Integer
        Dim endIndex As Integer
        Para = False
        initSb(sb, iMain, iSub)
        ' The cursor starts just after the first '='. If the line has no '=', IndexOf returns -1
        ' and the cursor starts at 0.
        i = aLine.IndexOf("=")
        sb.Append("         =")
        i += 1 'move over =
        'get number
        endIndex = aLine.IndexOf(",")
        If endIndex = -1 Then Throw New Exception(PUKommaExp)
        ' getPara sees only the text before the first comma, so the value cannot run into the jump
        ' or call target.
        sb.Append(getPara(i, aLine.Substring(0, endIndex), Para))
        sb.Append(",")
        ' The cursor is reset to just after the comma, whatever position getPara reached.
        i = endIndex + 1
        'skip blanks
        Do Until i > aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit Do
            i += 1
        Loop
        'check if 'G' or call program
        sb.Append(parseCallJmpMixed(i, aLine, False))
        sb.Append(checkEnd(i, aLine))
        handleCaseRow = sb.ToString
    End Function

    'Developed for alarm definitions only
    Private Function handleElseRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        ' The cursor is moved past "ELSE" and any blanks. The first character left must then be a
        ' comma.
        i = aLine.IndexOf("ELSE")
        sb.Append("         ELSE")
        i += 4 'move over else
        'skip blanks
        Do Until i > aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit Do
            i += 1
        Loop
        'comma
        Do Until i > aLine.Length - 1
            If aLine.Chars(i) = "," Then
                sb.Append(",")
                Exit Do
            Else
                Throw New Exception(PUKommaExp)
            End If
        Loop
        i += 1
        'check if 'G' or call program
        sb.Append(parseCallJmpMixed(i, aLine, False))
        sb.Append(checkEnd(i, aLine))
        handleElseRow = sb.ToString
    End Function

    Private Function handleEndIfRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim sb As New StringBuilder(30)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        i = aLine.IndexOf("ENDIF")
        i += 5
        ' mIfThenCount counts IF-THEN blocks that are still open. A count below 1 means this ENDIF
        ' has no block to close.
        If mIfThenCount < 1 Then _
            Throw New Exception("'ENDIF' without 'IF-THEN'")
        mIfThenCount -= 1
        ' The current mRowNum is stored as the row of the most recent ENDIF.
        mEndIfRowNum = mRowNum
        sb.Append("  ENDIF")
        sb.Append(checkEnd(i, aLine))
        handleEndIfRow = sb.ToString
    End Function

    Private Function handleEndRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        ' The cursor is placed right after the first "END" in the line, and checkEnd then checks
        ' the rest.
        i = aLine.IndexOf("END")
        i += 3 'move over to end of word
        sb.Append("  END")
        sb.Append(checkEnd(i, aLine))
        handleEndRow = sb.ToString
    End Function

    Private Function handleIbRow(ByVal aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As String
        Dim tempSb, sb As New StringBuilder(50)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        i = aLine.IndexOf("IB")
        i += 2 'move over the IB
        sb.Append("  IB")
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        'attach or detach
        tempSb = New StringBuilder(20)
        ' The word runs up to the next blank and must be exactly ATTACH or DETACH. For example,
        ' "ATTACHX" is rejected.
        Do Until i > aLine.Length - 1
            If (aLine.Chars(i) = " ") Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        If tempSb.ToString = "ATTACH" Then
            sb.Append(" attach ")
        ElseIf tempSb.ToString = "DETACH" Then
            sb.Append(" detach ")
        Else
            Throw New Exception("'attach' or 'detach' expected")
        End If
        Do Until i > aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit Do
            i += 1
        Loop
        tempSb = New StringBuilder(20)
        Do Until i > aLine.Length - 1
            ' Both numbers use the characters in ziffern and must be between 0 and 999. For
            ' example, "IB ATTACH 12.3" becomes "  IB attach 12.3".
            If ziffern.Contains(aLine.Chars(i)) = False Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        checkInteger(tempSb.ToString, 0, 999)
        sb.Append(tempSb.ToString)
        ' Blanks are skipped before the separator. The first non-blank character must be '.', and
        ' the cursor is moved past it.
        Do Until i > aLine.Length - 1
            If Not (aLine.Chars(i) = " ") Then
                If aLine.Chars(i) = "." Then
                    sb.Append(".")
                    i += 1
                    Exit Do
                Else
                    Throw New Exception(SUPointExp)
                End If

            End If
            i += 1
        Loop
        tempSb = New StringBuilder(20)
        Do Until i > aLine.Length - 1
            If ziffern.Contains(aLine.Chars(i)) = False Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        checkInteger(tempSb.ToString, 0, 999)
        sb.Append(tempSb.ToString)
        sb.Append(checkEnd(i, aLine))
        handleIbRow = sb.ToString
    End Function

    Private Function handlePnioRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        sb.Append("  ")
        i = aLine.IndexOf("PNIO")
        'copy it
        sb.Append(aLine.Substring(i))
        Return sb.ToString
    End Function

    Private Function handleDefencRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim tempSb, sb As New StringBuilder(30)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        sb.Append("  DEFENC")
        i = aLine.IndexOf("DEFENC")
        i += 6
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        ' DEFENC takes the form "[options] SNRSCH[options]". Blanks are allowed before the first
        ' bracket and around its closing bracket, but none between SNRSCH and its '['.
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 8))
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        tempSb = New StringBuilder(10)
        Do Until i > aLine.Length - 1
            ' Any run made of the letters in "SNRSCH" is collected, and only the exact word
            ' passes.
            If "SNRSCH".IndexOf(aLine.Chars(i)) = -1 Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        If tempSb.ToString = "SNRSCH" Then
            sb.Append(" SNRSCH")
        Else
            Throw New Exception("'SNRSCH' expected")
        End If
        ' parse second option
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 8))
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        sb.Append(checkEnd(i, aLine))
        handleDefencRow = sb.ToString
    End Function

    ''' <summary>
    ''' The cursor i is passed by reference, so the caller carries on right after the closing ']'.
    ''' The result is "LNSCH[...]" with the options parsed by parseInd1Options.
    ''' </summary>
    Private Function parseLnsch(ByRef i As Integer, ByVal aLine As String) As String
        Dim tempSb As New StringBuilder(20)
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        Do Until i > aLine.Length - 1
            If "LNSCH".IndexOf(aLine.Chars(i)) = -1 Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        If tempSb.ToString <> "LNSCH" Then Throw New Exception("'LNSCH' expected")
        If aLine.Chars(i) <> "[" Then Throw New Exception(PUklExp)
        tempSb.Append("[")
        i += 1
        tempSb.Append(parseInd1Options(i, aLine, 6))
        If aLine.Chars(i) = "]" Then
            tempSb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        Return tempSb.ToString
    End Function

    ''' <summary>
    ''' The expected order is GONE_TIME[n] LNSCH[...] PR... TRIG[...], with n between 1 and 32766.
    ''' LNSCH and PR are each preceded by a single output blank.
    ''' </summary>
    Private Function handleGoneTimeRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim tempSb, sb As New StringBuilder(30)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        sb.Append("  GONE_TIME")
        i = aLine.IndexOf("GONE_TIME")
        i += 9
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If
        tempSb = New StringBuilder(10)
        Do Until i > aLine.Length - 1
            If ziffern.Contains(aLine.Chars(i)) = False Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        checkInteger(tempSb.ToString(), 1, 32766)
        sb.Append(tempSb.ToString)
        If aLine.Chars(i) = "]" Then
            sb.Append("] ")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        ' parseLnsch skips the blanks before LNSCH itself and leaves i after its ']'. That is
        ' where parsePR starts.
        sb.Append(parseLnsch(i, aLine))
        sb.Append(" ")
        sb.Append(parsePR(i, aLine))
        Do Until i > aLine.Length - 1
            If aLine.Chars(i) <> " " Then Exit Do
            i += 1
        Loop
        tempSb = New StringBuilder(10)
        Do Until i > aLine.Length - 1
            ' Blanks before TRIG are skipped, but '[' must follow TRIG directly.
            If "TRIG".IndexOf(aLine.Chars(i)) = -1 Then Exit Do
            tempSb.Append(aLine.Chars(i))
            i += 1
        Loop
        If tempSb.ToString = "TRIG" Then
            sb.Append(" TRIG")
        Else
            Throw New Exception("'TRIG' expected")
        End If
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 32766))
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function

    Private Function handleLineRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim lineSb, sb As New StringBuilder(30)
        Dim i As Integer
        initSb(sb, iMain, iSub)
        sb.Append("  LINE")
        i = aLine.IndexOf("LINE")
        i += 4
        ' The '[' must come right after "LINE", with no blank in between.
        If aLine.Chars(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If
        sb.Append(parseInd1Options(i, aLine, 2))
        If aLine.Chars(i) = "]" Then
            sb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        Do Until i > aLine.Length - 1 'skipping blanks 
            If Not (aLine.Chars(i) = " ") Then Exit Do
            i += 1
        Loop
        lineSb = New StringBuilder(10)
        ' The characters are drawn from O, N and F, and the whole word must be "ON" or "OFF". For
        ' example, "ONF" and "FO" are both rejected.
        Do Until i > aLine.Length - 1
            If "ONF".Contains(aLine.Chars(i)) = False Then Exit Do
            lineSb.Append(aLine.Chars(i))
            i += 1
        Loop
        sb.Append(" ")
        If lineSb.ToString = "ON" Or lineSb.ToString = "OFF" Then
            sb.Append(lineSb.ToString)
        Else
            Throw New Exception("'ON' or 'OFF' expected")
        End If
        sb.Append(checkEnd(i, aLine))
        Return sb.ToString
    End Function
End Class
