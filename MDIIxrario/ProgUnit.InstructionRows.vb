' Turns single editor rows into normalized output rows, with one handler per instruction keyword:
' AO, GO, GI, CALL, IF, SELECT, TC_ONLINE, TIMER, WAIT, comment rows, LBL, JMP and R. Most
' handlers start a StringBuilder through initSb with the row numbers and append a
' two-space-indented keyword. They then pass one ByRef index i through the parse helpers below,
' and most close with checkEnd, which demands a final ";". Any rule violation throws an Exception
' carrying a message constant, so the first error aborts the whole row. parseIf shares
' mIfThenCount and mIfThenRowNum with the rest of the class to track an open IF-THEN block, and
' handleLblRow adds the label numbers it reads to mLabels or mSpsLabels.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ProgUnit

#Region " Parse Right Parameters as needed for A/O,G/O "

    ''' <summary>
    ''' throws an exception if forceMixed is set and no "(" follows the "=".
    ''' </summary>
    Private Function getRightAnaParas(ByRef i As Integer, ByVal aRow As String, Optional ByVal forceMixed As Boolean = False) As String
        Dim ret As New StringBuilder(30)
        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        If aRow.Chars(i) <> "="c Then
            Throw New Exception(PUglExp) ' Expecting "="
        End If
        ret.Append("=")
        ' Steps past the "=" so the next space-skipping loop starts on the value.
        i += 1

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' A "(" marks a mixed expression. Without one, forceMixed rejects the row; otherwise the
        ' plain analog parser reads the value.
        If aRow.Chars(i) = "("c Then
            ret.Append(getParas(i, aRow, True))
        Else
            If forceMixed Then
                Throw New Exception(PUrKlExp) ' Mixed Klammer Exp!"
            End If
            ret.Append(parseRightAna(i, aRow))
        End If
        Return ret.ToString
    End Function
#End Region

#Region " Parse Operator Right Side "
    ''' <summary>
    ''' Builds the right side of an R assignment as a chain of operand, operator, operand and so on.
    ''' Each pass reads one operand with getPara and then the operator text after it. The loop
    ''' repeats only while an operator was appended, so the chain ends at the first operand not
    ''' followed by one.
    ''' </summary>
    Private Function parseOp2(ByRef i As Integer, ByVal aRow As String) As String

        Dim ret As New StringBuilder(30)
        Dim opFound As Boolean = False
        Dim bNot As Boolean = False
        Dim s As String
        Dim bOpFound As Boolean
        Dim expBuilder As StringBuilder
        Dim opBuilder As StringBuilder
        Dim iStart As Integer
        Dim sbStr As String

        Do
            opFound = False
            For i = i To aRow.Length - 1
                If aRow.Chars(i) <> " "c Then
                    Exit For
                End If
            Next
            s = getPara(i, aRow, bNot)
            ' An operand matching rxOp2Not is rejected as a type mismatch before it is appended.
            If rxOp2Not.IsMatch(s) Then
                Throw New Exception(PUTypeMismatch) ' type mismatch digital literal 0/1
            End If
            ret.Append(s)
            bOpFound = False
            For i = i To aRow.Length - 1 ' remove spaces
                If aRow.Chars(i) <> " "c Then
                    Exit For
                End If
            Next

            ' Parse operators
            expBuilder = New StringBuilder(10)
            opBuilder = New StringBuilder(10)
            iStart = i
            ' Characters are added one at a time. Once the growing text has matched rxOps and the
            ' next character breaks the match, the loop exits before that character is added to
            ' expBuilder, and i stays on it. If rxOps never matches, expBuilder collects the whole
            ' rest of the row.
            For i = i To aRow.Length - 1
                opBuilder.Append(aRow.Chars(i))
                If rxOps.IsMatch(opBuilder.ToString) Then
                    bOpFound = True
                Else
                    If bOpFound Then
                        Exit For
                    End If
                End If
                expBuilder.Append(aRow.Chars(i))
            Next

            sbStr = expBuilder.ToString
            ' Empty text means the row ended right after the operand. A lone ";" means no operator
            ' follows, so i is rewound to iStart and the ";" is left for checkEnd.
            If sbStr = "" Then ' no operator after bool expression
            ElseIf sbStr = ";" Then ' but behind that should be the expression end
                i = iStart
            ElseIf getOpLevel(sbStr) > 1 Then
                Throw New Exception(PUflOpExp) ' operator allowed is bool or mixed
            Else
                ' Word operators get surrounding spaces so they stay apart from their operands in
                ' the output; "DIV" is emitted as " DIV ".
                If sbStr = "DIV" Then
                    sbStr = " DIV "
                End If
                If sbStr = "MOD" Then
                    sbStr = " MOD "
                End If
                ret.Append(sbStr)
                opFound = True
            End If
        Loop While opFound
        ' The "!" check runs on the whole assembled text, so it also catches a "!" that arrived
        ' inside an operand returned by getPara.
        If ret.ToString.Contains("!") Then
            Throw New Exception(PUNoAusrz) ' "!" not allowed
        End If
        ' Trailing spaces are skipped so i rests on the next real character for checkEnd.
        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        Return ret.ToString

    End Function
#End Region

#Region "' AI"

    ''' <summary>
    ''' AI rows are always rejected; this function never returns normally.
    ''' </summary>
    Private Function handleAiRow(ByRef aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As Boolean
        Throw New Exception("'AI' -Zeile gibt es nicht")
    End Function
#End Region

#Region "' AO"

    ''' <summary>
    ''' Shared shape for AO rows: index options from parseIndOptions with False, then "=" and the
    ''' right side through getRightAnaParas, both reading from the same i.
    ''' </summary>
    Private Function parseAO(ByRef i As Integer, ByVal aLine As String, Optional ByVal forceMixed As Boolean = False) As String

        Dim ret As New StringBuilder(30)

        ret.Append(parseIndOptions(i, aLine, False))
        ret.Append(getRightAnaParas(i, aLine, forceMixed))

        Return ret.ToString
    End Function

    Private Function handleAoRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ' The keyword is located in an upper-cased copy of the row, and i moves past its two
        ' letters before the operand is parsed.
        Dim i As Integer = aLine.ToUpper.IndexOf("AO")
        ret.Append("  AO")
        i += 2
        ret.Append(parseAO(i, aLine))
        ret.Append(checkEnd(i, aLine))
        Return ret.ToString
    End Function

#End Region

#Region "' GO"

    Private Function handleGoRow(ByVal aLine As String, ByRef iMain As Integer, ByVal iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ' Unlike handleAoRow, this search is case-sensitive, so only an upper-case "GO" is found.
        Dim i As Integer = aLine.IndexOf("GO")
        ret.Append("  GO")
        i += 2
        ret.Append(parseGo(i, aLine))
        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function

    ''' <summary>
    ''' Same sequence as parseAO: index options, then "=" and the right side via getRightAnaParas.
    ''' </summary>
    Private Function parseGo(ByRef i As String, ByVal aLine As String, Optional ByVal forceMixed As Boolean = False) As String

        Dim ret As New StringBuilder(30)

        ret.Append(parseIndOptions(i, aLine, False))

        ret.Append(getRightAnaParas(i, aLine, forceMixed))

        Return ret.ToString
    End Function
#End Region

#Region "' GI"
    Private Function handleGiRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ret.Append("  ")
        ' The rest of the row from "GI" onward is copied unchanged, and no checkEnd call follows.
        Dim i As Integer = aLine.IndexOf("GI")
        ret.Append(aLine.Substring(i))
        Return ret.ToString
    End Function
#End Region

#Region "' CALL"
    ''' <summary>
    ''' Skips spaces, then collects the run of characters that belong to callZeichen as the call
    ''' target. The run stops at the first character outside that set, and i is left on it for
    ''' checkEnd. An empty run, as in "CALL ;", throws.
    ''' </summary>
    Private Function parseCall(ByRef i As Integer, ByVal aRow As String) As String

        Dim ret As New StringBuilder(20)
        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next

        For i = i To aRow.Length - 1 ' a jump label is coming
            If Not callZeichen.Contains(aRow.Chars(i)) Then
                Exit For
            End If
            ret.Append(aRow.Chars(i))
        Next
        If ret.Length = 0 Then
            Throw New Exception(PUCallNoLabel) ' one or more characters expected
        End If
        Return ret.ToString
    End Function

    ''' <summary>
    ''' Parses a "CALL VW_USER(...)" row.
    ''' </summary>
    ''' <param name="aLine">single program row from the editor</param>
    ''' <param name="iMain">main number of the row</param>
    ''' <param name="iSub">sub number of the row</param>
    Private Function handleCallUserRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        Dim aLine_Up As String = aLine.ToUpper ' intern nur in Großbuchstaben!!
        Dim s As New StringBuilder(20)
        initSb(ret, iMain, iSub)

        ret.Append("  ")

        ' Positions found in aLine_Up are later used against aLine when the parameters are read.
        Dim i As Integer = aLine_Up.IndexOf("CALL")
        If i > 0 Then
            ret.Append("CALL")
        Else
            Throw New Exception("'CALL'" & PUExpected) ' Expected
        End If
        i += 4
        For i = i To aLine_Up.Length - 1 ' remove spaces
            If aLine_Up.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' Collects characters only while each one belongs to the letter set of "VW_USER". So
        ' "VW_USERX" stops at X, but "VW_USERS" collects "VW_USERS" and then fails the comparison
        ' below.
        For i = i To aLine_Up.Length - 1
            If Not "VW_USER".Contains(aLine_Up.Chars(i)) Then
                Exit For
            End If
            s.Append(aLine_Up.Chars(i))
        Next
        If s.ToString <> "VW_USER" Then
            Throw New Exception("'VW_USER'" & PUExpected)
            ' Nur VW_USER beim Lado.....erlaubt!
        End If

        ret.Append(" VW_USER")

        ' The "(" must follow the name directly, with no spaces between.
        If aLine_Up.Chars(i) <> "("c Then
            Throw New Exception(PUrKlExp) 'Klammer Exp!"
        Else
            ret.Append("(")
            ' With mFanucTyp2 set, the user ini file object builds the parameter text from the
            ' whole original line. Otherwise the raw text between "(" and the first ")" is copied
            ' after a field-count check.
            If mFolgeTextBox.mMainForm.mFanucTyp2 Then
                Dim t2 As List(Of String) = mFolgeTextBox.mMainForm.mIoSettings.mUserIniFileF.getUserParas2(aLine)
                Dim action As String = mFolgeTextBox.mMainForm.mIoSettings.mUserIniFileF.createResult2(t2)
                ret.Append(action)
            Else
                s = New StringBuilder(40)
                For i = i + 1 To aLine.Length - 1
                    If aLine.Chars(i) = ")"c Then
                        Exit For
                    Else
                        s.Append(aLine.Chars(i))
                    End If
                Next
                ' Exactly nine comma-separated fields are required, which means eight commas.
                ' Empty fields still count, so "1,,,,,,,,9" passes.
                If s.ToString.Split(","c).Length <> 9 Then
                    Throw New Exception(PU9paras) '" 9 durch Komma getrennte Parameter  zB. 'M001,176,0,100,120,7,M002,0,145' müssen angegeben werden!"
                Else
                    ret.Append(s.ToString)
                End If

            End If
        End If
        ' i is reset to the first ")" in the whole row, so checkEnd starts right after it,
        ' regardless of where the loops above stopped.
        i = aLine.IndexOf(")")
        If i < 0 Then
            Throw New Exception(PUrkl2Exp) ' ) Exp!"
        End If

        ret.Append(")"c)
        i += 1

        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function


    Private Function handleCallRow(aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ' The keyword is found case-insensitively, and the label after it is read by parseCall
        ' from the original row.
        Dim i As Integer = aLine.ToUpper.IndexOf("CALL")
        i += 4
        ret.Append("  CALL ")

        ret.Append(parseCall(i, aLine))

        ret.Append(checkEnd(i, aLine))
        Return ret.ToString
    End Function

#Region "' JMP / ' CALL / ' OPn /  Regular Expressions for Op1-expression "
    ''' <summary>
    ''' used by parseIf/parseSelect       ' Jump-/Call-command differentiation
    ''' Zugelassen sind: "JMP", "CALL" oder bool-/mixed expression
    ''' </summary>
    Private Function parseCallJmpMixed(ByRef i As Integer, ByVal aRow As String, forcemixed As Boolean) As String
        ' Returns CALL-, JMP- or mixed expr
        Dim rxCallJmp As New Regex("^CALL$|^JMP$")
        Dim ret As New StringBuilder(20)
        Dim opBuilder As New StringBuilder(20)
        Dim found As Boolean = False
        Dim j As Integer = i

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' Unless a mixed expression is forced, the text from i is grown one character at a time.
        ' Once it equals "CALL" or "JMP" exactly, the next character ends the scan, leaving j on
        ' that character and ret holding the keyword. Example: "JMP LBL[3];" stops with ret =
        ' "JMP" and j on the space.
        If Not forcemixed Then
            For j = i To aRow.Length - 1
                opBuilder.Append(aRow.Chars(j))
                If rxCallJmp.IsMatch(opBuilder.ToString) Then
                    found = True
                ElseIf found Then
                    Exit For
                End If
                ret.Append(aRow.Chars(j))
            Next
            ' If the text never became a keyword, ret holds the rest of the row, neither test
            ' matches, and parsing falls through to getParas starting from the original i.
            If ret.ToString = "CALL" Then
                i = j
                ret.Append(" ")
                ret.Append(parseCall(i, aRow))
                Return ret.ToString
            End If
            If ret.ToString = "JMP" Then
                i = j
                ret.Append(" ")
                ' parseJmp receives an upper-cased copy here, so a lower-case "lbl" is accepted
                ' after JMP in IF and SELECT rows.
                ret.Append(parseJmp(i, aRow.ToUpper))
                Return ret.ToString
            End If
        End If
        ' ret is replaced so the scanned characters are discarded. getParas then reparses from i,
        ' which still points at the first non-space character.
        ret = New StringBuilder(20)
        ret.Append(getParas(i, aRow, False))
        Return ret.ToString
    End Function


#End Region
#End Region

#Region " ' ;  checks end "
    ''' <summary>
    ''' Generelle Zeilenendebehandlung  --> Alle Rows should end with ";" allowing leading spaces.
    ''' </summary>
    ''' <returns>Format: " ;"</returns>
    Private Function checkEnd(ByRef i As Integer, ByVal aRow As String) As String

        ' Returns a fixed " ;" so every output row ends the same way, whatever spacing the input
        ' had.
        Dim ret As String = " ;"
        For i = i To aRow.Length - 1 ' remove spaces
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' After spaces are skipped, i may equal Length; clamping it to the last index lets the ";"
        ' test below run. Example: "LBL[1]" with nothing after it clamps onto "]" and throws
        ' PUStrExp.
        If i > aRow.Length - 1 Then
            i = aRow.Length - 1  '   i kann sonst > Feldende sein
        End If
        If aRow.Chars(i) <> ";"c Then
            Throw New Exception(PUStrExp) ' Punkt und Kommma erwartet"
        End If
        ' Only whitespace may follow the ";". If the trimmed row extends past i, something else
        ' was written after it, as in "JMP LBL[1]; X".
        If aRow.TrimEnd.Length - 1 > i Then
            Throw New Exception(PUUnexp) '   Etwas nach dem Punkt entdeckt
        End If

        Return ret
    End Function
#End Region

#Region " ' IF "
    ''' <summary>
    ''' extracts the condition and the statement after IF.
    ''' if the condition ends with 'THEN': updates mIfThenRowNum and mIfThenCount
    ''' </summary>
    Private Function parseIf(ByRef i As Integer, ByVal aLine As String, Optional ByVal mixed As Boolean = False) As String

        Dim ret As New StringBuilder(50)
        Dim iKlammer As Integer = 0
        Dim iKomma As Integer
        Dim iThen As Integer
        Dim bThen As Boolean

        ' With a "(" in the row, the condition runs up to the first ",", or up to "THEN" when
        ' there is no comma. getParas parses only that prefix.
        iKlammer = aLine.IndexOf("(")
        If mixed AndAlso iKlammer = -1 Then
            Throw New Exception(PUrKlExp) '   Mixed Klammer Exp!"
        End If
        If iKlammer > 0 Then
            iKomma = aLine.IndexOf(",")
            iThen = aLine.IndexOf("THEN")
            ' A row with neither separator throws. A comma that lies before the "(" is also
            ' rejected.
            If iKomma = -1 And iThen = -1 Then
                Throw New Exception(PUKommaThenExp) '   komma oder THEN erwartet
            End If
            If iKomma = -1 Then
                iKomma = iThen
            End If
            If iKomma < iKlammer Then
                Throw New Exception(PUKlKomma)
            End If
            ret.Append(getParas(i, aLine.Substring(0, iKomma), True))

            ' THEN takes precedence whenever it is present, even if a comma also exists. i is
            ' placed right after THEN, so the caller's checkEnd expects ";" there. Only one
            ' IF-THEN may be open at a time, and its starting row is kept in mIfThenRowNum for the
            ' error text.
            If iThen > 0 Then
                ret.Append(" THEN")
                i = iThen + 4
                If mIfThenCount > 0 Then
                    Throw New Exception("'IF-THEN' from Line " & mIfThenRowNum & " without 'ENDIF'")
                End If
                mIfThenRowNum = mRowNum
                mIfThenCount += 1
                Return ret.ToString
            End If
            ret.Append(",")
            i = iKomma + 1 '   i zeigt auf erstes nach ","
        Else
            bThen = False
            ' Without brackets the condition goes to parseIfCompare. When bThen comes back True, a
            ' THEN ended the condition and no statement follows.
            ret.Append(parseIfCompare(i, aLine, bThen))  ' is condition a comparison
            If bThen Then
                Return ret.ToString
            End If
        End If
        For i = i To aLine.Length - 1 ' remove spaces
            If aLine.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' The statement after the comma is a CALL or a JMP, or, when mixed forces it, a mixed
        ' expression.
        ret.Append(parseCallJmpMixed(i, aLine, mixed))

        Return ret.ToString

    End Function
    ''' <summary>
    ''' creates row for 'IF'
    ''' </summary>
    Private Function handleIfRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ' "IF" is found case-sensitively, and the closing ";" is checked after the whole condition
        ' and statement.
        Dim i As Integer = aLine.IndexOf("IF")
        ret.Append("  IF ")
        i += 2
        ret.Append(parseIf(i, aLine, False))

        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function
#End Region

#Region "' Select (Fanuc nur ohne THEN erlaubt!"

    ''' <summary>
    ''' Parses "=value, statement;" after the SELECT operand. It reads "=", then an analog value
    ''' from parseRightAna, a "," tested at i with no space skipping, the CALL/JMP/mixed statement,
    ''' and finally the closing checkEnd.
    ''' </summary>
    Private Function parseSelectRow(ByRef i As Integer, ByVal aLine As String) As String

        Dim ret As New StringBuilder(20)
        For i = i To aLine.Length - 1
            If aLine.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        If aLine.Chars(i) = "="c Then
            ret.Append("=")
            i += 1
        Else
            Throw New Exception(PUglExp) '  '=' erwartet
        End If

        ret.Append(parseRightAna(i, aLine))
        If aLine.Chars(i) = ","c Then
            ret.Append(",")
            i += 1
        Else
            Throw New Exception(PUKommaExp) '   Komma erwartet!"
        End If
        ret.Append(parseCallJmpMixed(i, aLine, False))
        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function

    Private Function handleSelectRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)

        ret.Append("  SELECT ")

        ' i moves past the six letters of SELECT. parseSelectRow runs its own checkEnd, so none is
        ' appended here.
        Dim i As Integer = aLine.IndexOf("SELECT")
        i += 6
        ret.Append(parseInd1Options(i, aLine, 32766))

        ret.Append(parseSelectRow(i, aLine))

        Return ret.ToString
    End Function
#End Region

#Region "' TC_ONLINE"
    Private Function parseTcOnl(ByRef i As Integer, ByVal aLine As String) As String

        Dim ret As New StringBuilder(50)
        ' checkMixed runs first on the same i, and getParas then parses the bracketed expression
        ' in mixed mode.
        checkMixed(i, aLine)
        ret.Append(getParas(i, aLine, True))
        Return ret.ToString
    End Function

    Private Function handleTcOnlRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)

        initSb(ret, iMain, iSub)

        Dim i As Integer = aLine.IndexOf("TC_ONLINE")
        ret.Append("  TC_ONLINE ")
        ' Steps past the nine characters of TC_ONLINE before the expression is read.
        i += 9
        ret.Append(parseTcOnl(i, aLine))

        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function
#End Region

#Region "' TIMER"
    Private Function handleTimerRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ret.Append("  ")

        ' "TIMER" is found case-sensitively, and parseIndOptions reads its index right after the
        ' five letters.
        Dim i As Integer = aLine.IndexOf("TIMER")
        ret.Append("TIMER")
        i += 5
        ret.Append(parseIndOptions(i, aLine, False))

        For i = i To aLine.Length - 1 ' remove spaces till "="
            If aLine.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        ' This loop runs at most one iteration. The first non-space character is either "=",
        ' consumed with i += 1 before Exit For because Exit For skips the loop's own increment, or
        ' it throws.
        For i = i To aLine.Length - 1
            If aLine.Chars(i) = "="c Then
                ret.Append("=")
                i += 1
                Exit For
            Else
                Throw New Exception(PUglExp) '   '='-Zeichen erwartet"
            End If
        Next
        For i = i To aLine.Length - 1 ' remove spaces till value
            If aLine.Chars(i) <> " "c Then
                Exit For
            End If
        Next

        ' The value is either a bracketed mixed expression or one of the words accepted by
        ' rxTimerOpts.
        If aLine.Chars(i) = "("c Then
            ret.Append(getParas(i, aLine, True))
        Else
            Dim sb As New StringBuilder(10)
            Dim found As Boolean = False
            ' The word grows one character at a time until rxTimerOpts matches. i += 1 then steps
            ' past its last character, because Exit For bypasses the loop increment. If the row
            ' ends before any match, the not-found error follows.
            For i = i To aLine.Length - 1
                sb.Append(aLine.Chars(i))
                If rxTimerOpts.IsMatch(sb.ToString) Then  ' "START|STOP|RESET"
                    found = True
                    i += 1
                    Exit For
                End If
            Next
            If Not found Then
                Throw New Exception("'START', 'STOP', 'RESET'" & PUExpected) '  erwartet!"
            End If
            ret.Append(sb.ToString)
        End If

        ret.Append(checkEnd(i, aLine))

        Return ret.ToString
    End Function
#End Region

#Region "' WAIT"


    Private Function handleWaitRow(ByVal aRow As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        '        eSpsType.WAITSEC : ret = "  WAIT 1,5;"
        '     eSpsType.WAITBIT : ret = "  WAIT (2,5);"
        '     eSpsType.WAIT : ret = "  WAIT <expression> "
        Dim i As Integer = aRow.IndexOf("WAIT")
        ret.Append("  WAIT ")
        i += 4
        ' Without the bracketed form, any "=", "<" or ">" after index 0 selects the comparison
        ' form; if none is present, the row is parsed as a seconds value.
        If isMixed(i, aRow) Then  ' means rbracket on pos 1 & bracket found
            ret.Append(getParas(i, aRow, True))
        Else
            If aRow.IndexOfAny("=<>".ToCharArray) > 0 Then  ' mean '=<>' in string
                ret.Append(parseWaitCompare(i, aRow))      'Compare
            Else
                ret.Append(parseWaitSec(i, aRow))      '1,5 sec
            End If
        End If

        ret.Append(checkEnd(i, aRow))
        Return ret.ToString
    End Function

#End Region


#Region "' ! commentary row"
    Private Function handleCommentRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ret.Append("  ")
        ' Everything from the first "!" or "/" onward is copied unchanged. A marker at index 0, or
        ' no marker at all, copies nothing.
        Dim i As Integer = aLine.IndexOfAny("!/".ToCharArray)
        If i > 0 Then
            ret.Append(aLine.Substring(i))
        End If
        Dim s As String = ret.ToString
        ' The check runs on the untrimmed text, so a space after the ";" makes it fail.
        If s.EndsWith(";") = False Then
            Throw New Exception(PUStrExp) '  erwartet!"
        End If
        Return s
    End Function
#End Region

#Region "' LBL"
    Private Function handleLblRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ret.Append("  LBL")
        Dim i As Integer = aLine.IndexOf("LBL")
        i += 3
        ' "LBL" is found case-sensitively, and "[" must follow it directly; "LBL [1]" throws here.
        If aLine.Chars(i) <> "[" Then
            Throw New Exception(PUklExp) '   "[-Zeichen erwartet"
        Else
            ret.Append("[")
            i += 1
        End If

        Dim s As New StringBuilder(10)
        ' Digits are collected until the first character not in ziffern, and the number must lie
        ' between 1 and 32766. An empty run is also handed to checkInteger.
        For i = i To aLine.Length - 1
            If ziffern.Contains(aLine.Chars(i)) Then
                s.Append(aLine.Chars(i))
            Else
                Exit For
            End If
        Next
        checkInteger(s.ToString, 1, 32766) ' 1 = smallest Label-No
        ret.Append(s.ToString)
        ' An iSub of -1 sends the label into mLabels and any other value into mSpsLabels, so
        ' labels are kept in two separate lists depending on iSub.
        If iSub = -1 Then
            mLabels.AddUnique(s.ToString)
        Else
            mSpsLabels.AddUnique(s.ToString)
        End If
        ' "]" must come right after the digits, with no spaces.
        If aLine.Chars(i) <> "]" Then
            Throw New Exception(PUkl2Exp) '   "]-Zeichen erwartet"
        Else
            ret.Append("]")
            i += 1
        End If
        ret.Append(checkEnd(i, aLine))

        Return ret.ToString

    End Function
#End Region

#Region "' JMP"

    Private Function parseJmp(ByRef i As Integer, ByVal aRow As String) As String

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        Dim ret As New StringBuilder(20)
        ' All characters up to the "[" must spell exactly "LBL". A space before "[" makes the text
        ' "LBL " and fails. If no "[" exists, the whole rest of the row is collected and the test
        ' fails as well.
        For i = i To aRow.Length - 1
            If aRow.Chars(i) = "["c Then
                Exit For
            Else
                ret.Append(aRow.Chars(i))
            End If
        Next
        If ret.ToString <> "LBL" Then
            Throw New Exception("'LBL'" & PUExpected) '" 'LBL' erwartet!"
        End If
        ' Index options are read starting at the "[" where the loop above stopped.
        ret.Append(parseIndOptions(i, aRow, False))

        Return ret.ToString

    End Function

    Private Function handleJmpRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ' The original-case row is passed on, so in a plain JMP row only an upper-case "LBL" is
        ' accepted.
        Dim i As Integer = aLine.IndexOf("JMP")
        ret.Append("  JMP ")
        i += 3
        ret.Append(parseJmp(i, aLine))
        ret.Append(checkEnd(i, aLine))
        Return ret.ToString
    End Function
#End Region

#Region "' R -Anweisung"
    ''' <summary>
    ''' Same shape as getRightAnaParas, preceded by parseIndOptions. The difference is that a right
    ''' side without brackets goes through parseOp2, which allows chains of operators.
    ''' </summary>
    Private Function parseR(ByRef i As Integer, ByVal aRow As String, Optional ByVal forceMixed As Boolean = False) As String

        Dim ret As New StringBuilder(30)

        ret.Append(parseIndOptions(i, aRow, False))

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next
        If aRow.Chars(i) <> "="c Then
            Throw New Exception(PUglExp) ' Expecting "="
        End If
        ret.Append("=")
        i += 1

        For i = i To aRow.Length - 1
            If aRow.Chars(i) <> " "c Then
                Exit For
            End If
        Next

        If aRow.Chars(i) = "("c Then
            ret.Append(getParas(i, aRow, True))
        Else
            If forceMixed Then
                Throw New Exception(PUrKlExp) ' Mixed Klammer Exp!"
            End If
            ret.Append(parseOp2(i, aRow))
        End If

        Return ret.ToString
    End Function

    Private Function handleRRow(ByVal aRow As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim ret As New StringBuilder(50)
        initSb(ret, iMain, iSub)
        ret.Append("  R")
        ' i is set just past the first "R" in the row before parseR reads on, and checkEnd follows
        ' the whole assignment.
        Dim i As Integer = aRow.IndexOf("R")
        i += 1
        ret.Append(parseR(i, aRow))
        ret.Append(checkEnd(i, aRow))
        Return ret.ToString
    End Function
#End Region

End Class
