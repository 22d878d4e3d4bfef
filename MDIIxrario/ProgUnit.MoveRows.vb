' Converts a single program row for a motion instruction (J, L, C) or an assignment row (DO, M, F)
' into normalized output text, checking value ranges along the way. Each handleXRow method seeds a
' StringBuilder through initSb with the two row counters and finds its keyword. It then moves one
' integer cursor left to right through the line, passing it ByRef to helpers such as parsePoint,
' parseIndOptions, getParas, parseMovOpts and checkEnd. Each helper starts where the previous one
' stopped, so the call order has to match the token order of the row. Invalid input throws an
' Exception, usually with a MyLocals message, and no partial row is returned. Keywords and units
' are matched case-sensitively against upper-case spellings and written out in lower case.
Imports System.Text.RegularExpressions
Imports System.Text


Partial Public Class ProgUnit

    ''' <summary>
    ''' Reads one point operand starting at i and returns it with a trailing space. Through ByRef, i
    ''' is left just past the operand, so the caller can keep parsing from there. A bracketed form
    ''' such as "P[12]" is rebuilt from its pieces, and an "R" form is handed to parseIndOptions.
    ''' </summary>
    Private Function parsePoint(ByRef i As Integer, aLine As String) As String
        Dim sb As New StringBuilder(10)
        Dim sbNum As New StringBuilder(10)
        Dim isReg As Boolean = False
        ' Moves i to the first non-space character.
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' The optional "P" is copied as-is, and the bracket or "R" check then looks at the next
        ' character.
        If aLine(i) = "P" Then
            sb.Append("P")
            i += 1
        End If
        ' "R" selects the register-style operand, which has no bracket and no index digits here.
        If aLine(i) = "R" Then
            isReg = True
            sb.Append("R")
            i += 1
        End If
        If Not isReg Then
            If aLine(i) = "[" Then
                sb.Append("[")
                i += 1
            Else
                Throw New Exception(MyLocals.PUklExp)
            End If
            ' Copies the digits found in ziffern and stops at the first other character, so
            ' "[12:..." yields "12" with i on the colon.
            For i = i To aLine.Length - 1
                If Not ziffern.Contains(aLine(i)) Then Exit For
                sbNum.Append(aLine(i))
            Next
            sb.Append(sbNum.ToString())
            ' skipLangtext is given ":]", and the check below requires it to leave i on the
            ' closing bracket.
            skipLangtext(sb, i, aLine, ":]")
            If aLine(i) <> "]" Then
                Throw New Exception(MyLocals.PUkl2Exp)
            End If
            sb.Append("] ")
            ' Skips the "]" and one more character, which is taken to be the separator after the
            ' point.
            i += 2
        Else
            sb.Append(parseIndOptions(i, aLine, False))
            sb.Append(" ")
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Parses a J row in this order: point, speed with unit or MAX_SPEED, termination FINE or CNTn,
    ''' motion options, then the end of the line. Each step continues at pos.
    ''' </summary>
    Private Function handleJRow(aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim sbVal As New StringBuilder(10)
        initSb(sb, CStr(iMain), CStr(iSub))
        ' If the line contains "//", that prefix is kept and four characters ("//J" and one more)
        ' are skipped. Otherwise the first J in the upper-cased line is found and two characters
        ' (J and its separator) are skipped.
        Dim pos As Integer = aLine.IndexOf("//")
        If pos = -1 Then
            pos = aLine.ToUpper().IndexOf("J")
            sb.Append("J ")
            pos += 2
        Else
            sb.Append("//J ")
            pos += 4
        End If
        sb.Append(parsePoint(pos, aLine))
        Dim matched As Boolean
        Dim sbTest As StringBuilder
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        sbVal = New StringBuilder(10)
        ' Collects the leading numeric characters of the speed. An empty result means the speed is
        ' given as a keyword.
        For pos = pos To aLine.Length - 1
            If Not dZiffern.Contains(aLine(pos)) Then Exit For
            sbVal.Append(aLine(pos))
        Next
        ' The word up to the next space must be exactly "MAX_SPEED" in upper case. It is written
        ' out as "max_speed ".
        If sbVal.Length = 0 Then
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbVal.Append(aLine(pos))
            Next
            If sbVal.ToString() <> "MAX_SPEED" Then
                Throw New Exception(MyLocals.PUMaxspeedZiff)
            End If
            sb.Append("max_speed ")
        Else
            Dim sbUnit As New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbUnit.Append(aLine(pos))
            Next
            ' The unit decides the range and the type. For example, "50%" passes checkInteger
            ' 1..100 and becomes "50% ". "SEC" is the only unit here that allows a fraction
            ' (0.1..3200).
            If sbUnit.ToString() = "%" Then
                Globals.checkInteger(sbVal.ToString(), 1, 100)
                sb.Append(sbVal.ToString())
                sb.Append("% ")
            ElseIf sbUnit.ToString() = "SEC" Then
                checkDouble(sbVal.ToString(), 0.1, 3200.0)
                sb.Append(sbVal.ToString())
                sb.Append("sec ")
            ElseIf sbUnit.ToString() = "MSEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 32000)
                sb.Append(sbVal.ToString())
                sb.Append("msec ")
            Else
                Throw New Exception("'%', 'sec', 'msec'" & MyLocals.PUExpected)
            End If
        End If
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        ' Grows a prefix one character at a time. Once rxFine2 has accepted a prefix, the loop
        ' stops at the first character that makes it fail again. If rxFine2 accepts "CNT" but not
        ' "CNT5", input "CNT50" stops with sbVal = "CNT" and pos on "5". If nothing ever matches,
        ' the rest of the line ends up in sbVal.
        matched = False
        sbTest = New StringBuilder(10)
        sbVal = New StringBuilder(10)
        For pos = pos To aLine.Length - 1
            sbTest.Append(aLine(pos))
            If rxFine2.IsMatch(sbTest.ToString()) Then
                matched = True
            ElseIf matched Then
                Exit For
            End If
            sbVal.Append(aLine(pos))
        Next
        If sbVal.ToString() = "FINE" Then
            sb.Append("FINE")
        ElseIf sbVal.ToString() = "CNT" Then
            sb.Append("CNT")
            sbTest = New StringBuilder(10)
            ' The CNT value is the run of digits right after the keyword, starting at the position
            ' where the match loop stopped, and must lie in 0..100.
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 100)
            sb.Append(sbTest.ToString())
        Else
            Throw New Exception(MyLocals.PUUnexp)
        End If
        ' Options are parsed before checkEnd, so checkEnd sees only what parseMovOpts did not
        ' consume.
        sb.Append(parseMovOpts(pos, aLine))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Linear move. It has the same step order as handleJRow, but there are more units and
    ''' termination kinds.
    ''' </summary>
    Private Function handleLRow(aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        ' Declared As Object, so calls such as Length, Append and ToString on it are resolved at
        ' run time.
        Dim sbVal As Object
        Dim sb As New StringBuilder(50)
        initSb(sb, CStr(iMain), CStr(iSub))
        ' Finds the keyword the same way as handleJRow, but with "L".
        Dim pos As Integer = aLine.IndexOf("//")
        If pos = -1 Then
            pos = aLine.ToUpper().IndexOf("L")
            sb.Append("L ")
            pos += 2
        Else
            sb.Append("//L ")
            pos += 4
        End If
        sb.Append(parsePoint(pos, aLine))
        Dim matched As Boolean
        Dim sbTest As StringBuilder
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        sbVal = New StringBuilder(10)
        For pos = pos To aLine.Length - 1
            If Not dZiffern.Contains(aLine(pos)) Then Exit For
            sbVal.Append(aLine(pos))
        Next
        If sbVal.Length = 0 Then
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbVal.Append(aLine(pos))
            Next
            If sbVal.ToString() <> "MAX_SPEED" Then
                Throw New Exception(MyLocals.PUMaxspeedZiff)
            End If
            sb.Append("max_speed ")
        Else
            Dim sbUnit As New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbUnit.Append(aLine(pos))
            Next
            ' Speed limits for L rows: mm/sec 1..4000, cm/min 1..12000, inch/min 0.1..4724.41 as a
            ' double, deg/sec 1..190. Unlike J rows, sec is checked as an integer 1..3200.
            If sbUnit.ToString() = "MM/SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 4000)
                sb.Append(sbVal.ToString())
                sb.Append("mm/sec ")
            ElseIf sbUnit.ToString() = "CM/MIN" Then
                Globals.checkInteger(sbVal.ToString(), 1, 12000)
                sb.Append(sbVal.ToString())
                sb.Append("cm/min ")
            ElseIf sbUnit.ToString() = "INCH/MIN" Then
                checkDouble(sbVal.ToString(), 0.1, 4724.41)
                sb.Append(sbVal.ToString())
                sb.Append("inch/min ")
            ElseIf sbUnit.ToString() = "DEG/SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 190)
                sb.Append(sbVal.ToString())
                sb.Append("deg/sec ")
            ElseIf sbUnit.ToString() = "SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 3200)
                sb.Append(sbVal.ToString())
                sb.Append("sec ")
            ElseIf sbUnit.ToString() = "MSEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 32000)
                sb.Append(sbVal.ToString())
                sb.Append("msec ")
            Else
                Throw New Exception("'mm/sec', 'cm/min', 'inch/min', 'deg/sec', 'sec', 'msec'" & MyLocals.PUExpected)
            End If
        End If
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        matched = False
        sbTest = New StringBuilder(10)
        sbVal = New StringBuilder(10)
        For pos = pos To aLine.Length - 1
            sbTest.Append(aLine(pos))
            ' Uses rxFine3 instead of rxFine2, and the prefix-growing loop works the same way as
            ' in handleJRow.
            If rxFine3.IsMatch(sbTest.ToString()) Then
                matched = True
            ElseIf matched Then
                Exit For
            End If
            sbVal.Append(aLine(pos))
        Next
        If sbVal.ToString() = "FINE" Then
            sb.Append("FINE ")
        ElseIf sbVal.ToString() = "CR" Then
            sb.Append("CR")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 1000)
            sb.Append(sbTest.ToString() & " ")
        ElseIf sbVal.ToString() = "CNT" Then
            sb.Append("CNT")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 100)
            sb.Append(sbTest.ToString() & " ")
        ElseIf sbVal.ToString() = "CD" Then
            sb.Append("CD")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 100)
            sb.Append(sbTest.ToString() & " ")
        Else
            Throw New Exception(MyLocals.PUUnexp)
        End If
        sb.Append(parseMovOpts(pos, aLine))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Parses a C row. It is the same as handleLRow, except that two points are read one after the
    ''' other, each call moving pos past the first operand before the second begins.
    ''' </summary>
    Private Function handleCRow(aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        Dim sbVal As New StringBuilder(10)
        initSb(sb, CStr(iMain), CStr(iSub))
        Dim pos As Integer = aLine.IndexOf("//")
        If pos = -1 Then
            pos = aLine.ToUpper().IndexOf("C")
            sb.Append("C ")
            pos += 2
        Else
            sb.Append("//C ")
            pos += 4
        End If
        sb.Append(parsePoint(pos, aLine))
        sb.Append(parsePoint(pos, aLine))
        Dim matched As Boolean
        Dim sbTest As StringBuilder
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        For pos = pos To aLine.Length - 1
            If Not dZiffern.Contains(aLine(pos)) Then Exit For
            sbVal.Append(aLine(pos))
        Next
        If sbVal.Length = 0 Then
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbVal.Append(aLine(pos))
            Next
            If sbVal.ToString() <> "MAX_SPEED" Then
                Throw New Exception(MyLocals.PUMaxspeedZiff)
            End If
            sb.Append("max_speed ")
        Else
            Dim sbUnit As New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If aLine(pos) = " " Then Exit For
                sbUnit.Append(aLine(pos))
            Next
            ' For C rows mm/sec is capped at 2000. The other unit limits are the same as in
            ' handleLRow.
            If sbUnit.ToString() = "MM/SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 2000)
                sb.Append(sbVal.ToString())
                sb.Append("mm/sec ")
            ElseIf sbUnit.ToString() = "CM/MIN" Then
                Globals.checkInteger(sbVal.ToString(), 1, 12000)
                sb.Append(sbVal.ToString())
                sb.Append("cm/min ")
            ElseIf sbUnit.ToString() = "INCH/MIN" Then
                checkDouble(sbVal.ToString(), 0.1, 4724.41)
                sb.Append(sbVal.ToString())
                sb.Append("inch/min ")
            ElseIf sbUnit.ToString() = "DEG/SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 190)
                sb.Append(sbVal.ToString())
                sb.Append("deg/sec ")
            ElseIf sbUnit.ToString() = "SEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 3200)
                sb.Append(sbVal.ToString())
                sb.Append("sec ")
            ElseIf sbUnit.ToString() = "MSEC" Then
                Globals.checkInteger(sbVal.ToString(), 1, 32000)
                sb.Append(sbVal.ToString())
                sb.Append("msec ")
            Else
                Throw New Exception("'mm/sec', 'cm/min', 'inch/min', 'deg/sec', 'sec', 'msec'" & MyLocals.PUExpected)
            End If
        End If
        For pos = pos To aLine.Length - 1
            If aLine(pos) <> " " Then Exit For
        Next
        matched = False
        sbTest = New StringBuilder(10)
        sbVal = New StringBuilder(10)
        For pos = pos To aLine.Length - 1
            sbTest.Append(aLine(pos))
            If rxFine3.IsMatch(sbTest.ToString()) Then
                matched = True
            ElseIf matched Then
                Exit For
            End If
            sbVal.Append(aLine(pos))
        Next
        ' The termination kinds and their ranges are the same as in handleLRow.
        If sbVal.ToString() = "FINE" Then
            sb.Append("FINE ")
        ElseIf sbVal.ToString() = "CR" Then
            sb.Append("CR")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 1000)
            sb.Append(sbTest.ToString() & " ")
        ElseIf sbVal.ToString() = "CNT" Then
            sb.Append("CNT")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 100)
            sb.Append(sbTest.ToString() & " ")
        ElseIf sbVal.ToString() = "CD" Then
            sb.Append("CD")
            sbTest = New StringBuilder(10)
            For pos = pos To aLine.Length - 1
                If Not ziffern.Contains(aLine(pos)) Then Exit For
                sbTest.Append(aLine(pos))
            Next
            Globals.checkInteger(sbTest.ToString(), 0, 100)
            sb.Append(sbTest.ToString() & " ")
        Else
            Throw New Exception(MyLocals.PUUnexp)
        End If
        sb.Append(parseMovOpts(pos, aLine))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reads the operation after "=" when it is not a parenthesized list. It returns "ON", "OFF",
    ''' "R" with its index options, or whatever getPulsePara produces.
    ''' </summary>
    Private Function parseOp3(ByRef i As Integer, ByRef aRow As String) As String
        ' The pattern is anchored, so the whole buffer must equal one of the four words.
        Dim rxOp As New Regex("^ON$|^OFF$|^R$|^PULSE$")
        Dim sb As New StringBuilder(20)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        Dim found As Boolean = False
        Dim sbOp As New StringBuilder(10)
        ' Stops at the first full match. "OFF" is found after three characters, and "PULSE" after
        ' five. Because "R" matches as soon as it is read, any word starting with R is taken as
        ' "R".
        For i = i To aRow.Length - 1
            sbOp.Append(aRow(i))
            If rxOp.IsMatch(sbOp.ToString()) Then
                found = True
                ' Exit For skips the loop's own increment, so i is moved past the last matched
                ' character here.
                i += 1
                Exit For
            End If
        Next
        If Not found Then
            Throw New Exception("'ON', 'OFF', 'PULSE', 'R'" & MyLocals.PUExpected)
        End If
        ' For PULSE, the word itself is not appended; the result is getPulsePara's output only.
        If sbOp.ToString() = "PULSE" Then
            sb.Append(getPulsePara(i, aRow))
        ElseIf sbOp.ToString() = "R" Then
            sb.Append(sbOp.ToString())
            sb.Append(parseIndOptions(i, aRow, False))
        Else
            sb.Append(sbOp.ToString())
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Ignores the incoming i and restarts at the first "SO" in the line. It then reads the index
    ''' options, requires "=", and passes the rest to getParas.
    ''' </summary>
    Private Function parseSO(ByRef i As Integer, aLine As String) As String
        Dim sb As New StringBuilder(30)
        i = aLine.IndexOf("SO")
        i += 2
        sb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' If no "=" follows the index, the row is rejected.
        If aLine(i) <> "=" Then
            Throw New Exception("'='" & MyLocals.PUExpected)
        End If
        sb.Append("=")
        i += 1
        sb.Append(getParas(i, aLine, True))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reads "index = value" for a DO row. The value is either a parenthesized parameter list or
    ''' one of the parseOp3 words.
    ''' </summary>
    Private Function parseDo(ByRef i As Integer, aLine As String, Optional forceMixed As Boolean = False) As String
        Dim sb As New StringBuilder(50)
        sb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(MyLocals.PUglExp)
        End If
        sb.Append("=")
        i += 1
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' An opening "(" sends the value to getParas. If forceMixed is True, only this form is
        ' accepted.
        If aLine(i) = "(" Then
            sb.Append(getParas(i, aLine, True))
        Else
            If forceMixed Then
                Throw New Exception(MyLocals.PUrKlExp)
            End If
            sb.Append(parseOp3(i, aLine))
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds a DO row: prefix from initSb, the text "  DO", the parsed assignment, then checkEnd's
    ''' result.
    ''' </summary>
    Private Function handleDoRow(aLine As String, iMain As Integer, iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        initSb(sb, CStr(iMain), CStr(iSub))
        sb.Append("  DO")
        ' Uses the first "DO" in the line, matched case-sensitively. Unlike the motion rows, the
        ' line is not upper-cased first.
        Dim pos As Integer = aLine.IndexOf("DO")
        pos += 2
        sb.Append(parseDo(pos, aLine, False))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reads "index = (...)" for an M row. checkMixed runs on the text after "=" before getParas,
    ''' and there is no ON/OFF alternative.
    ''' </summary>
    Private Function parseM(ByRef i As Integer, aLine As String) As String
        Dim sb As New StringBuilder(30)
        sb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(MyLocals.PUglExp)
        End If
        sb.Append("=")
        i += 1
        checkMixed(i, aLine)
        sb.Append(getParas(i, aLine, True))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds an M row from the first "M" in the line, skipping one character to reach the index.
    ''' </summary>
    Private Function handleMRow(aLine As String, iMain As Integer, iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        initSb(sb, CStr(iMain), CStr(iSub))
        sb.Append("  M")
        Dim pos As Integer = aLine.IndexOf("M")
        pos += 1
        sb.Append(parseM(pos, aLine))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Follows the same steps as parseM: index options, "=", checkMixed, then getParas.
    ''' </summary>
    Private Function parseF(ByRef i As Integer, aLine As String, Optional forceMixed As Boolean = False) As String
        Dim sb As New StringBuilder(30)
        sb.Append(parseIndOptions(i, aLine, False))
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(MyLocals.PUglExp)
        End If
        sb.Append("=")
        i += 1
        checkMixed(i, aLine)
        sb.Append(getParas(i, aLine, True))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds an F row from the first "F" in the line, in the same way as handleMRow.
    ''' </summary>
    Private Function handleFRow(aLine As String, iMain As Integer, iSub As Integer) As String
        Dim sb As New StringBuilder(50)
        initSb(sb, CStr(iMain), CStr(iSub))
        sb.Append("  F")
        Dim pos As Integer = aLine.IndexOf("F")
        pos += 1
        sb.Append(parseF(pos, aLine, False))
        sb.Append(checkEnd(pos, aLine))
        Return sb.ToString()
    End Function

End Class
