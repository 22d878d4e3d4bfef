' Parses and normalizes the motion-option tail of a program line. parseMovOpts moves through the
' line with a ByRef cursor, finds each option keyword with rxAllOpts and rxMovOpts, and appends a
' canonical form of each option, preceded by a space, to one output string. Options with arguments
' pass the same cursor to parseSkip, parseSS, parseSpot or parseTATBDB. These consume their text,
' validate numbers with checkInteger or checkDouble, and leave the cursor on the first character
' they did not use. Each of them throws an Exception on malformed input, so one bad token aborts
' the whole option string.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ProgUnit

    ''' <summary>
    ''' Parses the argument of a TA, TB or DB option, starting at i and advancing it. The argument
    ''' is either a register reference R[...] or a number from 0 to 999.99. It is followed by a unit
    ''' word and optionally by a comma and an action keyword. opt is the keyword text collected by
    ''' parseMovOpts. It decides whether the unit must be SEC or MM; any other text skips the unit
    ''' check. The result is the normalized argument only, because the caller appends the keyword
    ''' itself.
    ''' </summary>
    Private Function parseTATBDB(ByRef i As Integer, aLine As String, opt As String) As String

        Dim sb As New StringBuilder(20)

        Dim tmpSB As New StringBuilder(20)

        Dim isWZ As New StringBuilder(20)

        Dim tSV As String

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        ' Register form: the R must be followed directly by '[' with no space. The output gets a
        ' leading space (" R[...]"), while the numeric form is appended with no separator.
        If aLine(i) = "R" Then
            'TB Rxx

            sb.Append(" R")
            i = i + 1
            If aLine(i) <> "[" Then
                Throw New Exception(PUklExp)
            Else
                sb.Append("[")
                i = i + 1
                ' The '[' has already been consumed here, so parseInd1Options starts inside the
                ' brackets and is expected to stop on the closing ']' checked below.
                sb.Append(parseInd1Options(i, aLine, 32766))
                If aLine(i) <> "]" Then
                    Throw New Exception(PUkl2Exp)
                Else
                    sb.Append("]")
                    i = i + 1
                End If
            End If
        Else

            'TB x,xx
            For i = i To aLine.Length - 1
                ' Numeric form: takes the longest run of characters from dZiffern. An empty or
                ' out-of-range run is left to checkDouble to reject. The text is then passed
                ' through fillD with width 5 before it is appended.
                If dZiffern.Contains(aLine(i)) Then
                    tmpSB.Append(aLine(i))
                Else
                    Exit For
                End If
            Next


            checkDouble(tmpSB.ToString, 0, 999.99)

            sb.Append(fillD(tmpSB.ToString, 5))
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        tmpSB = New StringBuilder(10)

        ' Reads the unit as a run of paraZeichen characters. It is compared in upper case and
        ' written in lower case, so "SEC" becomes "sec" and "MM" becomes "mm".
        For i = i To aLine.Length - 1
            If paraZeichen.Contains(aLine(i)) Then
                tmpSB.Append(aLine(i))
            Else
                Exit For
            End If
        Next


        If opt = "TA" Or opt = "TB" Then
            'SEC

            If tmpSB.ToString = "SEC" Then
                sb.Append("sec")
            Else
                Throw New Exception(PUSec1Exp)
            End If

        ElseIf opt = "DB" Then
            'mm
            If tmpSB.ToString = "MM" Then
                sb.Append("mm")
            Else
                Throw New Exception("'mm' erwartet")
            End If

        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        ' An optional trailing ",keyword" selects an action attached to the option. Without a
        ' comma the normalized argument is returned as is, and the cursor stays on the next
        ' non-space character.
        If i < aLine.Length AndAlso aLine(i) = "," Then
            'TB Rxx[xx],xx
            sb.Append(",")
            i = i + 1

            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next

            ' tSV holds the strings "True"/"False" and is read back with CBool. It records whether
            ' the growing text has matched rxTATBDBOpts yet.
            tSV = CStr(False)
            tmpSB = New StringBuilder(10)
            ' The text grows one character at a time. The loop exits on the first character after
            ' a match for which the regex no longer matches. That character is left for the parser
            ' of the keyword's arguments.
            For i = i To aLine.Length - 1
                tmpSB.Append(aLine(i))

                If rxTATBDBOpts.IsMatch(tmpSB.ToString) Then
                    tSV = CStr(True)
                    'wir sind jetzt im Options-bereich
                    'Rxx[]
                ElseIf CBool(tSV) Then 'ausgang aus dem options-bereich
                    Exit For
                End If


                ' isWZ gets every character that passed the check, so it holds the keyword without
                ' the character that ended the scan. If the line ends first, it holds the whole
                ' remaining text.
                isWZ.Append(aLine(i))

            Next

            ' The keyword must equal one of these spellings exactly. CALL, DO, RO, GO and AO hand
            ' the cursor to their own argument parsers (DO and RO share parseDo, GO and AO share
            ' parseAO). P-SPS takes no argument.
            Select Case isWZ.ToString
                Case "CALL"
                    sb.Append("CALL ")
                    sb.Append(parseCall(i, aLine))
                Case "DO"
                    sb.Append("DO")
                    sb.Append(parseDo(i, aLine, False))
                Case "RO"
                    sb.Append("RO")
                    sb.Append(parseDo(i, aLine, False))
                Case "GO"
                    sb.Append("GO")
                    sb.Append(parseAO(i, aLine, False))
                Case "P-SPS"
                    sb.Append("P-SPS")
                Case "AO"
                    sb.Append("AO")
                    sb.Append(parseAO(i, aLine, False))
                Case Else
                    Throw New Exception(PUUnexpnKomma)
            End Select

            Return sb.ToString

        Else
            Return sb.ToString
        End If


    End Function

    ''' <summary>
    ''' Parses the bracketed argument of SS, starting with i on '['. It requires an integer from 1
    ''' to 100 from ziffern characters and leaves i just past ']'. For example, "[50]" returns
    ''' "[50]"; the caller has already written "SS".
    ''' </summary>
    Private Function parseSS(ByRef i As Integer, aLine As String) As String

        Dim sb As New StringBuilder(10), tempSB As New StringBuilder(10)

        If aLine(i) <> "[" Then Throw New Exception(PUklExp) Else sb.Append("[") : i = i + 1

        For i = i To aLine.Length - 1

            If ziffern.Contains(aLine(i)) Then tempSB.Append(aLine(i)) Else Exit For

        Next

        ' An empty digit run or a value outside 1..100 is left to checkInteger to reject.
        checkInteger(tempSB.ToString, 1, 100)

        sb.Append(tempSB.ToString)

        If aLine(i) <> "]" Then Throw New Exception(PUkl2Exp) Else i = i + 1 : sb.Append("]")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Parses the text after the Skip keyword: a mandatory ",LBL[...]" and an optional
    ''' ",PR[...]=LPOS" or "=JPOS". Spaces are skipped before each word and before each comma. The
    ''' result starts with the comma, because parseMovOpts has already written "Skip".
    ''' </summary>
    Private Function parseSkip(ByRef i As Integer, aLine As String) As String

        Dim tSB As New StringBuilder(20)

        Dim tmpSB As New StringBuilder(10)

        If aLine(i) = "," Then tSB.Append(",") : i = i + 1 Else Throw New Exception(PUKommaExp)

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        For i = i To aLine.Length - 1
            If paraZeichen.Contains(aLine(i)) Then
                tmpSB.Append(aLine(i))
            Else
                Exit For
            End If
        Next

        ' The word is the run of paraZeichen characters after the spaces, so it must be exactly
        ' LBL. For example "LBLX" is read as one word and rejected.
        If tmpSB.ToString = "LBL" Then
            tSB.Append("LBL")
        Else
            Throw New Exception("'LBL'" & PUExpected)
        End If

        ' Called with i just after LBL, so parseIndOptions starts on the bracket and returns its
        ' normalized form.
        tSB.Append(parseIndOptions(i, aLine, False))

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next


        ' Without a second comma the Skip option ends after the label, and i stays on the next
        ' non-space character for the caller.
        If i < aLine.Length AndAlso aLine(i) = "," Then
            tSB.Append(",")
            i = i + 1
        Else
            Return tSB.ToString
        End If

        tmpSB = New StringBuilder(10)

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        For i = i To aLine.Length - 1
            If paraZeichen.Contains(aLine(i)) Then
                tmpSB.Append(aLine(i))
            Else
                Exit For
            End If
        Next

        If tmpSB.ToString = "PR" Then
            tSB.Append("PR")
        Else
            Throw New Exception("'PR'" & PUExpected)
        End If

        tSB.Append(parseIndOptions(i, aLine, False))

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next


        ' The '=' must follow the PR reference after optional spaces. No spaces are skipped after
        ' it, so "= LPOS" collects an empty word and throws PULjPosExp.
        If aLine(i) = "=" Then
            tSB.Append("=")
            i = i + 1
        Else
            Throw New Exception("'='" & PUExpected)
        End If

        tmpSB = New StringBuilder(10)

        For i = i To aLine.Length - 1
            If callZeichen.Contains(aLine(i)) Then
                tmpSB.Append(aLine(i))
            Else
                Exit For
            End If
        Next

        If tmpSB.ToString = "LPOS" Or tmpSB.ToString = "JPOS" Then
            tSB.Append(tmpSB.ToString)
        Else
            Throw New Exception(PULjPosExp)
        End If


        Return tSB.ToString
    End Function

    ''' <summary>
    ''' Parses a SPOT[SD=n,P=n,S=n,ED=n] option and returns it in full, including "SPOT", with
    ''' spaces removed. For example "SPOT[SD=10,P= 5,S = 20,ED=3]" gives
    ''' "SPOT[SD=10,P=5,S=20,ED=3]". The four fields must appear in this order, and each value must
    ''' be a non-empty run of ziffern characters.
    ''' </summary>
    Private Function parseSpot(ByRef i As Integer, aLine As String) As String

        Dim sb As New StringBuilder(30), tmpS As String

        sb.Append("SPOT")

        ' The incoming cursor is ignored: parsing restarts at the first occurrence of "SPOT" in
        ' the line, directly after its four letters.
        i = aLine.IndexOf("SPOT")

        i = i + 4

        If aLine(i) <> "[" Then
            Throw New Exception("'[' expected")
        Else
            sb.Append("[")
            i = i + 1
        End If

        tmpS = ""

        ' Everything up to the next '=' is taken literally, so "SD" must touch the bracket and the
        ' '='. "SD =" collects "SD " and is rejected. The ED field below works the same way.
        For i = i To aLine.Length - 1
            If aLine(i) = "=" Then
                Exit For
            Else
                tmpS = tmpS & aLine(i)
            End If
        Next
        If tmpS <> "SD" Then
            Throw New Exception("'SD' expected")
        Else
            sb.Append("SD")
            sb.Append("=")
            i = i + 1
        End If
        tmpS = ""

        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine(i)) Then
                tmpS = tmpS & aLine(i)
            Else
                Exit For
            End If
        Next

        If tmpS.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(tmpS)
        End If


        If aLine(i) <> "," Then
            Throw New Exception("',' expected")
        Else
            sb.Append(",")
            i = i + 1
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        If aLine(i) = "P" Then
            sb.Append("P")
        Else
            Throw New Exception("'P' expected")
        End If

        i = i + 1

        ' No spaces are allowed between P and '=', while spaces are allowed after it. For S,
        ' spaces are skipped on both sides of '='.
        If aLine(i) = "=" Then
            sb.Append("=")
        Else
            Throw New Exception("'=' expected")
        End If

        i = i + 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        tmpS = ""

        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine(i)) Then
                tmpS = tmpS & aLine(i)
            Else
                Exit For
            End If
        Next

        If tmpS.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(tmpS)
        End If


        If aLine(i) <> "," Then
            Throw New Exception("',' expected")
        Else
            sb.Append(",")
            i = i + 1
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        If aLine(i) = "S" Then
            sb.Append("S")
        Else
            Throw New Exception("'S' expected")
        End If

        i = i + 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        If aLine(i) = "=" Then
            sb.Append("=")
        Else
            Throw New Exception("'=' expected")
        End If

        i = i + 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next


        tmpS = ""

        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine(i)) Then
                tmpS = tmpS & aLine(i)
            Else
                Exit For
            End If
        Next

        If tmpS.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(tmpS)
        End If

        If aLine(i) <> "," Then
            Throw New Exception("',' expected")
        Else
            sb.Append(",")
            i = i + 1
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        tmpS = ""

        For i = i To aLine.Length - 1
            If aLine(i) = "=" Then
                Exit For
            Else
                tmpS = tmpS & aLine(i)
            End If
        Next
        If tmpS <> "ED" Then
            Throw New Exception("'ED' expected")

        Else
            sb.Append("ED")

        End If

        If aLine(i) = "=" Then
            sb.Append("=")
        Else
            Throw New Exception("'=' expected")
        End If

        i = i + 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        tmpS = ""

        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine(i)) Then
                tmpS = tmpS & aLine(i)
            Else
                Exit For
            End If
        Next

        If tmpS.Length = 0 Then
            Throw New Exception("Numbers expected")
        Else
            sb.Append(tmpS)
        End If

        ' The closing bracket must follow the ED digits directly. i is left just past it for
        ' parseMovOpts to continue.
        If aLine(i) = "]" Then
            sb.Append("]")
        Else
            Throw New Exception("']' expected")
        End If

        i = i + 1

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Consumes options from i to the end of the line. For each one it appends a space and the
    ''' option's normalized text to a single string, which it returns. Any token that no option
    ''' pattern recognizes throws PUUnexp. Spaces after the last option also throw, because the
    ''' keyword scan then finds no characters.
    ''' </summary>
    Private Function parseMovOpts(ByRef i As Integer, aLine As String) As String

        Dim MovOptSB As New StringBuilder(20)

        ' Declared as Object but always holds a StringBuilder, so its calls below are late-bound.
        Dim tmpSB As Object

        Dim isTEZ As Boolean

        While i < aLine.Length

            Dim allSB As New StringBuilder(20)
            tmpSB = New StringBuilder(20)

            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then
                    Exit For
                End If
            Next

            isTEZ = False

            ' Grows the keyword until rxAllOpts matches, then stops on the first character that
            ' breaks the match. tmpSB ends up holding the matched keyword without that character,
            ' and i points at it, ready for the argument parsers.
            For i = i To aLine.Length - 1
                allSB.Append(aLine(i))

                If rxAllOpts.IsMatch(allSB.ToString) Then
                    isTEZ = True
                ElseIf isTEZ Then
                    Exit For
                End If

                tmpSB.Append(aLine(i))

            Next

            'Verlassen der Option bei keinem Match

            If Not isTEZ Then Throw New Exception(PUUnexp)


            'optionsauswertung

            Dim index As Integer = 0

            ' The first pattern in rxMovOpts that matches the keyword picks the case below, so
            ' their order matters. If none matches, the loop leaves index equal to
            ' rxMovOpts.Count. Unless a case lists that value, only the separating space is
            ' appended.
            For index = 0 To rxMovOpts.Count - 1
                If rxMovOpts(index).IsMatch(tmpSB.ToString) Then Exit For
            Next


            MovOptSB.Append(" ")
            Select Case index
                ' ACC takes an integer from 0 to 999 written directly after the keyword. For
                ' example "ACC50" appends "ACC50".
                Case 0
                    'ACC 0-999 Prozent
                    MovOptSB.Append("ACC")
                    allSB = New StringBuilder(10)
                    For i = i To aLine.Length - 1
                        If Not ziffern.Contains(aLine(i)) Then Exit For
                        allSB.Append(aLine(i))
                    Next

                    checkInteger(allSB.ToString, 0, 999)

                    MovOptSB.Append(allSB.ToString)

                Case 1
                    'Skip,LBL[xx],PR[xx]=LPOS
                    MovOptSB.Append("Skip")
                    MovOptSB.Append(parseSkip(i, aLine))
                Case 2
                    MovOptSB.Append("BREAK")
                Case 3
                    ' PSPD takes an integer from 20 to 110 written directly after the keyword. 15
                    ' or 120 are rejected by checkInteger.
                    MovOptSB.Append("PSPD")
                    allSB = New StringBuilder(10)
                    For i = i To aLine.Length - 1
                        If Not ziffern.Contains(aLine(i)) Then Exit For
                        allSB.Append(aLine(i))
                    Next

                    checkInteger(allSB.ToString, 20, 110)

                    MovOptSB.Append(allSB.ToString)
                Case 4
                    ' Tool_Offset may stand alone or be followed by ",PR[...]". The PR word is
                    ' read as a run of the letters P and R only, so it must be exactly "PR". It is
                    ' followed directly by '[', which parseIndOptions parses starting on the
                    ' bracket.
                    MovOptSB.Append("Tool_Offset")
                    For i = i To aLine.Length - 1
                        If aLine(i) <> " " Then Exit For
                    Next
                    If i < aLine.Length AndAlso aLine(i) = "," Then
                        MovOptSB.Append(",")
                        i = i + 1
                        For i = i To aLine.Length - 1
                            If aLine(i) <> " " Then Exit For
                        Next

                        allSB = New StringBuilder(10)

                        For i = i To aLine.Length - 1
                            If Not "PR".Contains(aLine(i)) Then Exit For
                            allSB.Append(aLine(i))
                        Next

                        If allSB.ToString = "PR" Then
                            MovOptSB.Append("PR")
                        Else
                            Throw New Exception("'PR'" & PUExpected)
                        End If

                        If aLine(i) = "[" Then
                            MovOptSB.Append(parseIndOptions(i, aLine, False))
                        Else
                            Throw New Exception("'['" & PUklExp)
                        End If

                    End If

                ' Same grammar as Tool_Offset: the ",PR[...]" part is optional, and without a
                ' comma the cursor stays on the next non-space character.
                Case 5
                    'Offset,PR[xx]

                    MovOptSB.Append("Offset")

                    For i = i To aLine.Length - 1
                        If aLine(i) <> " " Then Exit For
                    Next
                    If i < aLine.Length AndAlso aLine(i) = "," Then
                        MovOptSB.Append(",")
                        i = i + 1


                        For i = i To aLine.Length - 1
                            If aLine(i) <> " " Then Exit For
                        Next

                        allSB = New StringBuilder(10)

                        For i = i To aLine.Length - 1
                            If Not "PR".Contains(aLine(i)) Then Exit For
                            allSB.Append(aLine(i))
                        Next

                        If allSB.ToString = "PR" Then
                            MovOptSB.Append("PR")
                        Else
                            Throw New Exception("'PR'" & PUExpected)
                        End If

                        If aLine(i) = "[" Then
                            MovOptSB.Append(parseIndOptions(i, aLine, False))
                        Else
                            Throw New Exception(PUklExp)
                        End If



                    End If
                Case 6
                    MovOptSB.Append("INC")
                Case 7
                    ' For TB, TA and DB the matched keyword text itself is passed on, so that
                    ' parseTATBDB can choose between the SEC and MM unit checks.
                    MovOptSB.Append("TB")
                    MovOptSB.Append(parseTATBDB(i, aLine, tmpSB.ToString))
                Case 8
                    MovOptSB.Append("TA")
                    MovOptSB.Append(parseTATBDB(i, aLine, tmpSB.ToString))
                Case 9
                    MovOptSB.Append("DB")
                    MovOptSB.Append(parseTATBDB(i, aLine, tmpSB.ToString))
                Case 10
                    MovOptSB.Append("PTH")
                Case 11
                    MovOptSB.Append("Wjnt")
                Case 12
                    MovOptSB.Append("RTCP")
                Case 13
                    MovOptSB.Append("SE")
                Case 14
                    MovOptSB.Append("SS")
                    MovOptSB.Append(parseSS(i, aLine))
                Case 15
                    ' parseSpot writes the "SPOT" prefix itself and re-finds its position in the
                    ' line, so nothing is appended here before calling it.
                    MovOptSB.Append(parseSpot(i, aLine))
                Case 16
                    'Continue oder Single sollte bereits behandelt sein
            End Select

        End While

        Return MovOptSB.ToString

    End Function

End Class
