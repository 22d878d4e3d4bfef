' Converts the source lines supplied by mProgUnit.mMovSrcUnit into lines of another robot-program
' syntax, and translate returns them with a "&COMMENT" line first. translate walks the lines from
' last to first and tests each one against the constructor's regexes in a fixed priority order. It
' hands the line to the matching handle* function, or to the general character scanner parseLog
' when none matches, and every result then passes through removeTkl. Most handlers share one
' scanning idiom: skip ahead to a character of dziffern, then collect characters while they stay
' in dziffern. The times list links getTimerTime, which records "TIMER[n]>value" limits, to
' handleTimerStartRow, which reads them, and the parseLog flags are fields that carry over from
' line to line within one translate call.
Imports System.Text.RegularExpressions
Imports System.Text
Public Class FanucVkrcTranslator
    Private mFilename As String = ""
    Public mProgUnit As ProgUnit
    ''' <summary>
    ''' Identifier characters are upper-case letters and underscore only, so lower-case letters and
    ''' digits end a word.
    ''' </summary>
    Private chars As String = "_ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Number characters. Because '-' and '.' are included, a number scan also starts at the first
    ''' minus sign or dot, so "-1.5" is collected whole.
    ''' </summary>
    Private dziffern As String = "-.0123456789"

    ''' <summary>
    ''' Set by parseLog once a letter has been seen, so a later '!' is copied literally instead of
    ''' opening a comment. It is cleared at ';' or when a comment closes.
    ''' </summary>
    Private commentDisabled As Boolean = False
    ''' <summary>
    ''' parseLog flushes a pending word at these characters, and ';' also ends the scan of the line.
    ''' </summary>
    Private klammern As String = ";[]"
    ''' <summary>
    ''' Maps a timer number to a value in tenths. getTimerTime fills it and handleTimerStartRow
    ''' reads it; it is never cleared, so entries persist across translate calls.
    ''' </summary>
    Private times As List(Of timertime) = New List(Of timertime)
    Public Class timertime
        Public timer, time As String
    End Class

    ''' <summary>
    ''' isComment is true while text after a '!' is copied as a comment. ioComment is true from a
    ''' ':' up to the next ']' and suppresses everything in between.
    ''' </summary>
    Private isComment, ioComment As Boolean
    ''' <summary>
    ''' Set when parseLog meets '(' and reset only at the start of translate. parseLog turns TIMER
    ''' into T only after this is set.
    ''' </summary>
    Private isRight As Boolean = False
    ''' <summary>
    ''' isTimerflag marks that a T was emitted. isTimerExtension, set by a following '&gt;',
    ''' suppresses output until the next ')'.
    ''' </summary>
    Private isTimerflag As Boolean = False
    Private isTimerExtension As Boolean = False

    Private item As System.Text.StringBuilder = New System.Text.StringBuilder(30)


    Private rxIfCall, rxCall, rxTime, rxWarteZeit, rxLabel, rxJmpLbl, rxGoType, rxRType, rxTimer, rxTimerStop As Regex

    Public Sub New(ByVal aFilename As String)
        mFilename = aFilename
        mProgUnit = New ProgUnit(mFilename, Nothing)

        ' Matches a conditional macro call on a flag, marker or digital I/O, e.g. "IF
        ' (M[100]),CALL MAKRO21".
        rxIfCall = New Regex("IF \((M|F|DO|DI)\[\d+\]\),CALL MAKRO")
        ' The negative lookbehind rejects a CALL MAKRO preceded anywhere on the line by IF, which
        ' relies on .NET's variable-length lookbehind.
        rxCall = New Regex("(?<!(IF).*)CALL MAKRO")
        ' Matches a timer compared with a limit, e.g. "TIMER[1]>100". translate records the limit
        ' and keeps classifying the same line.
        rxTime = New Regex("TIMER\[\d+\]>")
        rxWarteZeit = New Regex("WAIT.*\(sec\)")
        rxLabel = New Regex("LBL\[\d+\]")
        rxJmpLbl = New Regex("IF.*JMP LBL")
        ' This and the next two patterns are anchored to an optional line number and a colon, so
        ' they match only when GO[, R[ or TIMER[ opens the statement.
        rxGoType = New Regex("^\s*\d*\s*:\s*GO\[")
        rxRType = New Regex("^\s*\d*\s*:\s*R\[")
        rxTimer = New Regex("^\s*\d*\s*:\s*TIMER\[")
        rxTimerStop = New Regex("TIMER\[\d+\]\s*=\s*STOP")
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive lookup in two parallel arrays, which must stay the same length and in
    ''' matching order. A word not listed is returned unchanged: "DO" gives "A", "TIMER" gives "t",
    ''' and "JMP" stays "JMP".
    ''' </summary>
    Private Function getTranslation(ByVal item As String) As String
        Dim quelle() = {"ON", "OFF", "DO", "DI", "M", "F", "WAIT", "TIMER", "AI", "AO", "GO", "GI", "R", "TC_ONLINE", "AND", "OR", "MAKRO"}
        Dim ziel() = {"EIN", "AUS", "A", "E", "M", "F", "WARTE BIS", "t", "anain", "ana", "bin", "binin", "i", "FB PSPS", "&", "+", "SPSMAKRO"}

        For i As Integer = 0 To quelle.Length - 1
            If item = quelle(i) Then Return ziel(i)
        Next
        Return item
    End Function

    ''' <summary>
    ''' After the first '(' it collects letters from "MFDOI", skips one character, collects the
    ''' number, then reads the digits after MAKRO. For "IF (M[100]),CALL MAKRO21" this gives types
    ''' "M", nummer "100", makronr "21" and the result "SPSMAKRO21 = M100". A type outside the four
    ''' cases leaves the prefix empty.
    ''' </summary>
    Private Function handleIfCallRow(ByVal aLine As String) As String
        'IF (M[100]),CALL MAKRO21
        Dim iftyp As String = "MFDOI"
        Dim erg = "SPSMAKRO"
        Dim types As String = ""
        Dim nummer As String = ""
        Dim makronr As String = ""
        Dim i As Integer
        i = aLine.IndexOf("(") : i = i + 1
        For i = i To aLine.Length - 1
            If Not iftyp.Contains(aLine(i)) Then Exit For
            types = types & aLine(i)
        Next
        ' Skips exactly one character after the type letters, which is expected to be '['.
        i = i + 1
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nummer = nummer & aLine(i)
        Next
        i = aLine.IndexOf("MAKRO")
        If i > 0 Then
            i = i + 5
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                makronr = makronr & aLine(i)
            Next
        End If
        'IF(4433), CALL FB_PSSPS(3) entspricht der ifabfrage 4433 ist =1 wird prog 3 angewählt
        Dim ifmerker As String = ""
        Select Case types
            Case "F" : ifmerker = "F"
            Case "M" : ifmerker = "M"
            Case "DO" : ifmerker = "A"
            Case "DI" : ifmerker = "E"
        End Select
        erg = erg & makronr & " = " & ifmerker & nummer
        Return erg
    End Function
    ''' <summary>
    ''' Leading zeros after MAKRO are skipped before the number is collected, so "CALL MAKRO021"
    ''' gives "SPSMAKRO21 = EIN". If MAKRO is not found past the first character, the bare
    ''' "SPSMAKRO" is returned.
    ''' </summary>
    Private Function handleCallRow(ByVal aLine As String) As String
        ' Makro[1]()
        Dim erg = "SPSMAKRO"
        Dim i As Integer
        i = aLine.IndexOf("MAKRO")
        Dim makronr As String = ""
        If i > 0 Then
            i = i + 5
            For i = i To aLine.Length - 1
                If aLine(i) <> "0" Then Exit For
            Next

            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                makronr = makronr & aLine(i)
            Next
            erg = erg & makronr & " = EIN"
        End If
        Return erg
    End Function
    ''' <summary>
    ''' Reads the first number after WAIT and converts seconds to tenths of a second. "WAIT
    ''' 1.5(sec)" collects "1.5", multiplies it to 15 and returns "WARTE (EIN) ZEIT 15[1/10Sek]". If
    ''' parseDouble throws, the value is shown as "XX".
    ''' </summary>
    Private Function handleWarteZeitRow(ByVal aLine As String) As String
        Dim i
        Dim item As String = ""
        i = aLine.IndexOf("WAIT")
        i = i + 4
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            item = item & aLine(i)
        Next

        Try

            ' The Double product is stored back into the String variable by implicit conversion.
            item = parseDouble(item) * 10
        Catch ex As Exception
            item = "XX"
        End Try
        Return "WARTE (EIN) ZEIT " & item & "[1/10Sek]"
    End Function

    ''' <summary>
    ''' Reads the condition word after the first '(', its number unless the word is ON or OFF, and
    ''' the number after LBL. "IF (DI[134]=ON) JMP LBL[2]" gives labeltype "DI", comparevalue "134",
    ''' label "2" and "Goto Label 2 = E134". A line with no '(' past index 0 returns "" and is
    ''' dropped by translate.
    ''' </summary>
    Private Function handleJmpLblRow(ByVal aLine As String) As String
        'IF(RI[1]=OFF)JMP LBL[2] IF C01=6226,JMP LBL[3]
        ' Goto Label 134 = E 1
        Dim erg As String = ""
        Dim i
        Dim labeltype As String = ""
        Dim label As String
        Dim comparevalue As String = ""
        Dim translabeltype As String
        i = aLine.IndexOf("(")
        If i > 0 Then
            For i = i To aLine.Length - 1
                If chars.Contains(aLine(i)) Then Exit For
            Next

            For i = i To aLine.Length - 1
                If Not chars.Contains(aLine(i)) Then Exit For
                labeltype = labeltype & aLine(i)
            Next

            ' When the first word is ON or OFF, no compare number is collected, so only the
            ' translated word follows the '='.
            If labeltype <> "ON" And labeltype <> "OFF" Then
                For i = i To aLine.Length - 1
                    If dziffern.Contains(aLine(i)) Then Exit For
                Next

                For i = i To aLine.Length - 1
                    If Not dziffern.Contains(aLine(i)) Then Exit For
                    comparevalue = comparevalue & aLine(i)
                Next
            End If

            i = aLine.IndexOf("LBL")
            If i > 0 Then
                i = i + 3
                label = ""
                For i = i To aLine.Length - 1
                    If dziffern.Contains(aLine(i)) Then Exit For
                Next

                For i = i To aLine.Length - 1
                    If Not dziffern.Contains(aLine(i)) Then Exit For
                    label = label & aLine(i)
                Next
                translabeltype = getTranslation(labeltype)
                ' Timers are written in upper case here, the same way parseLog writes T inside
                ' parentheses.
                If translabeltype = "t" Then translabeltype = "T"
                erg = "Goto Label " & label & " = " & translabeltype & comparevalue
            End If
        End If
        Return erg
    End Function
    ''' <summary>
    ''' Turns "LBL[1]" into "Label 1"; only the first number after LBL is used.
    ''' </summary>
    Private Function handleLabelRow(ByVal aLine As String) As String
        ' LBL[1]
        Dim erg = ""
        Dim i
        i = aLine.IndexOf("LBL")
        i = i + 3
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            erg = erg & aLine(i)
        Next
        Return "Label " & erg
    End Function

    ''' <summary>
    ''' Turns "TIMER[1]=STOP" into "t1 ( EIN ) = STOP".
    ''' </summary>
    Private Function handleTimerStopRow(ByVal aLine As String) As String
        ' Timer[1]=STOP
        ' t(1) = STOP
        Dim erg As String = ""
        Dim i As Integer


        i = aLine.IndexOf("TIMER") : i = i + 5
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            erg = erg & aLine(i)
        Next

        Return "t" & erg & " ( EIN ) = STOP"
    End Function
    ''' <summary>
    ''' Returns the original line wrapped as "-- ... --" unless times holds a value for this timer.
    ''' With a stored 1000, "TIMER[3]=START" becomes "t3 ( EIN ) = 1000[1/10Sek]". Since translate
    ''' runs bottom-up, only TIMER[n]&gt; lines below this one, or from an earlier translate call,
    ''' can supply the value.
    ''' </summary>
    Private Function handleTimerStartRow(ByVal aLine As String) As String
        'Timer[3]=START   ; t(27) = 1000               ; t(9001)= "NFLT 1 Wasser T2.106 Temperatur wg."
        ' t(27) = 1000[1/10 Sek]              ; --  kommentar
        Dim erg As String = "-- " & aLine & " --"
        Dim timernummer As String = ""
        Dim timervalue As String = ""
        Dim i As Integer
        i = aLine.IndexOf("TIMER") : i = i + 5
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            timernummer = timernummer & aLine(i)
        Next
        ' TIMER[1]>100
        For Each item As timertime In Me.times
            If timernummer = item.timer Then
                timervalue = item.time
            End If
        Next
        If timervalue <> "" Then erg = "t" & timernummer & " ( EIN ) = " & timervalue & "[1/10Sek]"
        Return erg
    End Function

    ''' <summary>
    ''' Takes the register number after the first 'R' in the line, scans to '=' and lets parseAna
    ''' translate the right-hand side. "R[10]= 100" gives "i10 ( EIN ) = 100", because parseAna
    ''' keeps the space after '='.
    ''' </summary>
    Private Function handleRType(ByVal aLine As String) As String

        ' R[10]=STOP  ==> i10 (EIN) = EIN
        ' R[10]= 100  ==> i10 (EIN) = 100[1/10Sek]

        Dim erg As String = "i"
        Dim i As Integer
        i = aLine.IndexOf("R")
        If i >= 0 Then
            i = i + 1
            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                erg = erg & aLine(i)
            Next
            erg = erg & " ( EIN ) ="
            ' The number scan stopped at ']', so this moves on to '=' and parsing starts just
            ' after it.
            For i = i To aLine.Length - 1
                If aLine(i) = "=" Then Exit For
            Next
            i = i + 1
            erg = erg & parseAna(i, aLine)
        End If
        Return erg
    End Function
    ''' <summary>
    ''' Follows the same scheme as handleRType, for GO with the prefix "bin": "GO[2]= 100" gives
    ''' "bin2 ( EIN ) = 100".
    ''' </summary>
    Private Function handleGoType(ByVal aLine As String) As String
        'GO[2]= STOP  ==> bin2 (EIN) = AUS
        'GO[2]= 100  ==> bin2 (EIN) = 100

        Dim erg As String = "bin"
        Dim i As Integer
        i = aLine.IndexOf("GO")
        If i >= 0 Then
            i = i + 2
            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                erg = erg & aLine(i)
            Next
            erg = erg & " ( EIN ) ="
            For i = i To aLine.Length - 1
                If aLine(i) = "=" Then Exit For
            Next
            i = i + 1
            erg = erg & parseAna(i, aLine)
        End If

        Return erg
    End Function

    ''' <summary>
    ''' Lines containing RESET give "" and lines containing START go to handleTimerStartRow. Any
    ''' other assignment has its parseAna value scaled by ten when it is numeric.
    ''' </summary>
    Private Function handleTimerType(ByVal aLine As String) As String
        If aLine.Contains("RESET") Then
            Return ""
        Else
            If aLine.Contains("START") Then
                Return handleTimerStartRow(aLine)
            Else
                Dim erg As String = "t"
                Dim timervalue As String
                Dim valueString As String
                Dim valuedouble As Double
                Dim i As Integer
                i = aLine.IndexOf("TIMER") : i = i + 5
                For i = i To aLine.Length - 1
                    If dziffern.Contains(aLine(i)) Then Exit For

                Next
                For i = i To aLine.Length - 1
                    If Not dziffern.Contains(aLine(i)) Then Exit For
                    erg = erg & aLine(i)
                Next
                erg = erg & " (EIN) ="
                For i = i To aLine.Length - 1
                    If aLine(i) = "=" Then Exit For
                Next
                i = i + 1
                timervalue = parseAna(i, aLine)
                valuedouble = 0
                valueString = ""
                ' The second character is tested because parseAna keeps the space after '=', so "
                ' 10" qualifies. Its number is extracted and scaled, and "TIMER[6]= 10" gives "t6
                ' (EIN) =100[1/10Sek]". A non-numeric value such as " i1" is kept as is.
                If dziffern.Contains(timervalue(1)) Then

                    For i = 0 To timervalue.Length - 1
                        If dziffern.Contains(timervalue(i)) Then Exit For
                    Next

                    For i = i To timervalue.Length - 1
                        If Not dziffern.Contains(timervalue(i)) Then Exit For
                        valueString = valueString & timervalue(i)
                    Next
                    valuedouble = parseDouble(valueString) * 10
                    timervalue = valuedouble.ToString
                End If
                erg = erg & timervalue & "[1/10Sek]"
                Return erg
            End If
        End If
    End Function

    ''' <summary>
    ''' Parses "TIMER[1]&gt;100" into timer "1" and the first number after the timer digits, scaled
    ''' to tenths (1000). It updates the times entry for that timer or adds a new one, so each timer
    ''' has at most one entry.
    ''' </summary>
    Private Sub getTimerTime(ByVal aLine As String)
        ' TIMER[1]>100
        ' t(1) = 100
        Dim i As Object = aLine.IndexOf("TIMER")

        Dim item As New timertime
        item.timer = "" : item.time = ""
        i = i + 5
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            item.timer = item.timer & aLine(i)
        Next

        ' t(6) = 10000

        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        Dim valuestring As String = ""
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            valuestring = valuestring & aLine(i)
        Next
        Dim dblwert As Double
        dblwert = parseDouble(valuestring)

        item.time = dblwert * 10
        Dim bolFound As Boolean = False
        For Each time As timertime In Me.times
            If time.timer = item.timer Then
                time.time = item.time
                bolFound = True
            End If
        Next
        If Not bolFound Then Me.times.Add(item)
    End Sub
    Private Function parseAna(ByRef i As Integer, ByVal aLine As String) As String
        Dim isChar As Boolean = False
        Dim openers As Integer = 0
        Dim erg As New System.Text.StringBuilder(30)
        Dim item As StringBuilder = New System.Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            If aLine(i) = ")" Then
                openers = openers - 1

                If openers > 0 Then
                    erg.Append(")")
                End If
            ElseIf aLine(i) = "(" Then
                openers = openers + 1

                If openers > 1 Then
                    erg.Append("(")
                End If
            Else
                If chars.Contains(aLine(i)) Then

                    isChar = True
                    item.Append(aLine(i))
                ElseIf "[];".Contains(aLine(i)) Then

                    If isChar Then
                        erg.Append(getTranslation(item.ToString))
                        item = New System.Text.StringBuilder(10)
                        isChar = False
                    End If
                ElseIf dziffern.Contains(aLine(i)) Then

                    erg.Append(aLine(i))
                ElseIf " +-*/=".Contains(aLine(i)) Then
                    erg.Append(aLine(i))
                End If
            End If
        Next

        Return erg.ToString
    End Function
    ''' <summary>
    ''' Translates lines that no regex claimed. With i = -1 it starts after the first ':', which
    ''' ends the line number, and skips spaces. It emits translated words at bracket and operator
    ''' boundaries, drops the outermost parentheses, turns '!' text into a "-- ... --" comment,
    ''' hides text from ':' to ']', and stops at the first ';'.
    ''' </summary>
    Private Function parseLog(ByRef i As Integer, ByVal aLine As String) As String
        Dim isChar As Boolean = False
        Dim erg As New System.Text.StringBuilder(30)

        Dim item As StringBuilder = New System.Text.StringBuilder(10)


        Dim openers As Integer = 0


        ' In a single-line If every statement after Then is conditional, so i is advanced only
        ' when it was -1.
        If i = -1 Then i = aLine.IndexOf(":") : i = i + 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        For i = i To aLine.Length - 1
            ' A closing parenthesis ends timer-comparison suppression before the character itself
            ' is handled below.
            If aLine(i) = ")" Then
                isTimerflag = False
                isTimerExtension = False
            End If
            If aLine(i) = "(" Then
                isRight = True
            End If


            If chars.Contains(aLine(i)) Then

                ' Letters inside a ':' ... ']' section are discarded.
                If ioComment Then GoTo weiter
                commentDisabled = True
                If Not isComment Then
                    isChar = True
                    item.Append(aLine(i))
                Else
                    erg.Append(aLine(i))
                End If
            Else
                If klammern.Contains(aLine(i)) Then
                    If aLine(i) = "]" Then ioComment = False
                    If isChar Then
                        Dim letzterInhalt = getTranslation(item.ToString)
                        ' A TIMER word becomes T only after a '(' has been seen. Otherwise the
                        ' word stays pending and the digit branch later appends it untranslated,
                        ' so "TIMER[1]" before any '(' comes out as "TIMER1".
                        If letzterInhalt = "t" Then
                            If isRight = False Then GoTo weiter
                            letzterInhalt = "T"
                            isTimerflag = True
                        End If
                        erg.Append(letzterInhalt)
                        item = New System.Text.StringBuilder(10)
                        isChar = False
                    End If
                    If isComment Then
                        erg.Append(" --") : isComment = False : commentDisabled = False
                    End If
                    ' Everything after the first ';' on the line is discarded.
                    If aLine(i) = ";" Then
                        commentDisabled = False
                        Return erg.ToString
                    End If
                    GoTo weiter
                ElseIf aLine(i) = ":" Then

                    ' In "DO[5:LAMP]" the text between ':' and ']' is suppressed, giving "A5".
                    ioComment = True

                ElseIf "!".Contains(aLine(i)) Then
                    ' A '!' opens a comment only before any letter has been seen on the line;
                    ' after that it is copied literally.
                    If Not ioComment Then
                        If Not commentDisabled Then
                            isComment = True : erg.Append("-- ")
                        Else
                            erg.Append("!")
                        End If
                    End If

                ElseIf dziffern.Contains(aLine(i)) Then
                    If Not ioComment Then
                        If isChar Then
                            erg.Append(item.ToString)
                            item = New System.Text.StringBuilder(10)
                            isChar = False
                        End If
                        ' isTimerExtension hides the limit of a timer comparison. "IF
                        ' (TIMER[1]>100)" yields "IF T1", while getTimerTime captures the limit
                        ' separately.
                        If Not isTimerExtension Then erg.Append(aLine(i))
                    End If
                ElseIf aLine(i) = "(" Then

                    If Not ioComment Then
                        ' The first '(' is not copied, so the outermost parentheses vanish while
                        ' nested ones stay.
                        If openers > 0 Then erg.Append("(")
                        openers = openers + 1
                    End If
                ElseIf aLine(i) = ")" Then

                    If Not ioComment Then
                        openers = openers - 1
                        If openers > 0 Then erg.Append(")")
                    End If
                Else
                    If Not ioComment Then
                        If isChar Then
                            erg.Append(getTranslation(item.ToString))
                            item = New System.Text.StringBuilder(10)
                            isChar = False
                        End If
                        If isTimerflag Then
                            ' A '>' after a timer reference switches on suppression of digits and
                            ' other characters.
                            If aLine(i) = ">" Then isTimerExtension = True
                        End If
                        If Not isTimerExtension Then
                            erg.Append(aLine(i))
                        End If
                    End If
                End If
            End If
weiter:
        Next

        Return erg.ToString
    End Function
    ''' <summary>
    ''' Rewrites the first "(T&lt;digits&gt;)", with spaces allowed inside, as "T&lt;digits&gt;" and
    ''' keeps the rest of the line. "A5=(T2)+1" gives "A5=T2+1", and lines without the pattern are
    ''' returned unchanged.
    ''' </summary>
    Private Function removeTkl(ByVal aLine As String) As String
        '?(T2)
        Dim rx As New Regex("\(\s*T\d+\s*\)")
        Dim erg As String = ""
        Dim m As Match
        Dim i As Integer = 0
        m = rx.Match(aLine)
        If m.Success Then
            i = m.Index
            erg = aLine.Substring(0, i)
            erg = erg & "T"
            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) Then Exit For
            Next

            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                erg = erg & aLine(i)
            Next

            For i = i To aLine.Length - 1
                If aLine(i) = ")" Then Exit For
            Next
            i = i + 1

            For i = i To aLine.Length - 1
                erg = erg & aLine(i)
            Next
        Else
            erg = aLine

        End If
        Return erg
    End Function
    ''' <summary>
    ''' Visits the lines from last to first and collects the non-empty results. It then appends the
    ''' "&amp;COMMENT" line and reverses the list, so the output keeps source order with the comment
    ''' line first. Because of the backward walk, a TIMER[n]&gt; line is recorded before any START
    ''' line above it is translated.
    ''' </summary>
    Public Function translate() As List(Of String)
        Dim liResult As New List(Of String)
        Dim liTemp As List(Of String)
        Dim sbTemp As New StringBuilder(100)
        Dim position As Integer = -1

        ' These fields carry over between lines, so they are cleared only once per call.
        isComment = False : ioComment = False : isRight = False : isTimerflag = False : isTimerExtension = False
        Dim ergZeile As String = ""
        Dim ergComment As String = "&COMMENT "
        ergComment = ergComment & mProgUnit.getComment()
        liTemp = mProgUnit.mMovSrcUnit.GetLines()
        For i As Integer = liTemp.Count - 1 To 0 Step -1
            ' parseLog moves position by reference, so it must be reset to -1 for each line.
            position = -1

            Dim line As String = liTemp(i)
            Try

                If line.Contains("/MN") Then Continue For
                If line.Contains("RESET") Then Continue For
                ' Not a dispatch: the limit is stored and the line still goes through the checks
                ' below.
                If rxTime.IsMatch(line) Then getTimerTime(line)
                ' The first matching check wins via GoTo append, so the order matters. A STOP
                ' assignment is caught before the general TIMER[ handler, and jump lines, which
                ' also contain LBL[n], before the label check.
                If rxTimerStop.IsMatch(line) Then ergZeile = handleTimerStopRow(line) : GoTo append
                If rxIfCall.IsMatch(line) Then ergZeile = handleIfCallRow(line) : GoTo append
                If rxCall.IsMatch(line) Then ergZeile = handleCallRow(line) : GoTo append
                If rxWarteZeit.IsMatch(line) Then ergZeile = handleWarteZeitRow(line) : GoTo append
                If rxJmpLbl.IsMatch(line) Then ergZeile = handleJmpLblRow(line) : GoTo append
                If rxLabel.IsMatch(line) Then ergZeile = handleLabelRow(line) : GoTo append
                If rxGoType.IsMatch(line) Then ergZeile = handleGoType(line) : GoTo append
                If rxRType.IsMatch(line) Then ergZeile = handleRType(line) : GoTo append
                If rxTimer.IsMatch(line) Then ergZeile = handleTimerType(line) : GoTo append
                ' Because position is -1, parseLog starts after the line-number colon.
                ergZeile = parseLog(position, line)
append:
                ergZeile = removeTkl(ergZeile)
                ' Lines translated to "", such as a JMP without '(', are omitted.
                If ergZeile <> "" Then liResult.Add(ergZeile)

            Catch ex As Exception
                ' A line that throws shows a message box and is left out; the loop continues with
                ' the next line.
                MsgBox("Fehler mit: " & line)
            End Try
        Next
        liResult.Add(ergComment)
        liTemp.Clear()
        ' liTemp is cleared and refilled in reverse order, and it becomes the returned list.
        For position = liResult.Count - 1 To 0 Step -1
            liTemp.Add(liResult(position))
        Next
        Return liTemp
    End Function
End Class
