' Parses the parameter part of a program row character by character, and renumbers the start lines
' of source units. Each parser takes the row and a ByRef position i, consumes what it recognizes
' and leaves i on the first character it did not use, so callers can chain them. getParas loops
' over operands through getPara, which hands registers to parsePrP or parseIndOptions and PULSE to
' getPulsePara, while the index parser uses skipLangtext for trailing text. getParas resets and
' keeps the bracket count mOpenBrackets, which getPara reads to reject PULSE inside brackets.
' Syntax errors are reported only by throwing exceptions with localized messages, and getParas
' ends by checking operand types through checkTypes.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ProgUnit

    ''' <summary>
    ''' Moves i past an optional ":text" annotation after an index. With the UebersetzenLang setting
    ''' on, the current character must be one of stopChars or an exception is thrown; text from
    ''' getLangtext is kept in sb as ":text", and after a ':' i stops at the next '[' or ']'. With
    ''' the setting off nothing is appended, and a ':' is skipped up to the next ',', '[' or ']'.
    ''' The result is always True.
    ''' </summary>
    Private Function skipLangtext(ByRef sb As StringBuilder, ByRef i As Integer, ByVal aRow As String,
                                  Optional ByVal stopChars As String = ":]") As Boolean
        If Globals.mMDIParent.mSettings.UebersetzenLang Then
            If stopChars.Contains(aRow(i)) Then
                Dim lt As String
                lt = getLangtext(i, aRow)
                If lt <> "" Then
                    sb.Append(":")
                    sb.Append(lt)
                End If
                If aRow(i) = ":"c Then
                    For i = i To aRow.Length - 1
                        If aRow(i) = "]"c OrElse aRow(i) = "["c Then Exit For
                    Next
                End If
            Else
                Throw New Exception(MyLocals.PUklptExp)
            End If
        Else
            If aRow(i) = ":"c Then
                For i = i To aRow.Length - 1
                    If ",][".Contains(aRow(i)) Then Exit For
                Next
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string without reading the row or moving i.
    ''' </summary>
    Private Function parsePrPIndOptions(ByRef i As Integer, ByVal aRow As String) As String
        Dim sb As New StringBuilder(20)
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Parses the index after a register name, either a plain number or a keyed form R[n] or AR[n],
    ''' and returns it with the spaces removed.
    ''' </summary>
    Private Function parseInd2Options(ByRef i As Integer, ByVal aRow As String,
                                  Optional ByVal stopChars As String = ":]") As String

        Dim sb As New StringBuilder(20)
        Dim allowedIndexKeys As String = "AR"
        Dim indKey As String
        Do While aRow(i) = " "c
            i += 1
        Loop
        indKey = ""
        Dim ziffernBuf As New StringBuilder(10)
        ' Plain number: the digits must lie in 1..32766, and for a second index the value is also
        ' stored in mPRIndex2.
        If ziffern.Contains(aRow(i)) Then
            For i = i To aRow.Length - 1
                If Not ziffern.Contains(aRow(i)) Then Exit For
                ziffernBuf.Append(aRow(i))
            Next
            Globals.checkInteger(ziffernBuf.ToString, 1, 32766)
            If mIsSecondIndex Then mPRIndex2 = Integer.Parse(ziffernBuf.ToString)
            sb.Append(ziffernBuf.ToString)
            Do While aRow(i) = " "c
                i += 1
            Loop
            skipLangtext(sb, i, aRow, stopChars)
            Return sb.ToString
        Else
            ' Keyed form: only 'A' and 'R' characters are gathered, so "AR" and "R" pass, and any
            ' other mix such as "RA" or "A" is rejected below.
            For i = i To aRow.Length - 1
                If Not allowedIndexKeys.Contains(aRow(i)) Then Exit For
                indKey &= aRow(i)
            Next

            If indKey = "R" Or indKey = "AR" Then
                sb.Append(indKey)
                For i = i To aRow.Length - 1
                    If aRow(i) <> " "c Then Exit For
                Next
                ' For example, "AR [12]" yields "AR[12]". The bracketed number must lie in
                ' 1..16383, and a ']' is required after any text that skipLangtext consumed.
                If aRow(i) <> "["c Then Throw New Exception(MyLocals.PUklExp)
                sb.Append("[")

                i += 1
                For i = i To aRow.Length - 1
                    If Not ziffern.Contains(aRow(i)) Then Exit For
                    ziffernBuf.Append(aRow(i))
                Next
                Globals.checkInteger(ziffernBuf.ToString, 1, 16383)
                sb.Append(ziffernBuf.ToString)
                For i = i To aRow.Length - 1
                    If aRow(i) <> " "c Then Exit For
                Next
                skipLangtext(sb, i, aRow, stopChars)
                If aRow(i) <> "]"c Then Throw New Exception(MyLocals.PUkl2Exp)
                sb.Append("]")
                ' Leaves i just past the closing bracket.
                i += 1
            Else
                Throw New Exception(MyLocals.PUarzExp)
            End If

            Return sb.ToString
        End If
    End Function


    ''' <summary>
    ''' Parses the PULSE extra parameter
    ''' </summary>
    ''' <returns>PULSE parameter string</returns>
    Private Function getPulsePara(ByRef i As Integer, ByVal aRow As String) As String
        Dim sb As New StringBuilder(20)
        ' The search starts at the "PULSE" just read (or at i), so an earlier "PULSE" in the row
        ' is not taken.
        i = aRow.IndexOf("PULSE", Math.Max(0, i - 5))
        ' If no PULSE is found, i becomes -1 and an empty string is returned.
        If i >= 0 Then
            sb.Append("PULSE")
            ' The comma and the time after PULSE are optional; without a comma only "PULSE" is
            ' returned.
            For i = i + 5 To aRow.Length - 1
                If aRow(i) <> " "c Then Exit For
            Next
            ' Parse comma after "PULSE"
            If aRow(i) = ","c Then
                sb.Append(",")
                i += 1
                For i = i To aRow.Length - 1
                    If aRow(i) <> " "c Then Exit For
                Next
                Dim chars As New StringBuilder(10)

                ' Parse the pulse time
                For i = i To aRow.Length - 1
                    If Not dZiffern.Contains(aRow(i)) Then Exit For
                    chars.Append(aRow(i))
                Next
                ' Check if pulse time is valid
                Dim timeDbl As Double = Globals.parseDouble(chars.ToString)
                ' For example, "PULSE, 2.5 SEC" gives "PULSE,2.5sec". Times outside 0..25.5 throw.
                If timeDbl < 0 Or timeDbl > 25.5 Then Throw New Exception("PULSE 0-25.5sec")
                sb.Append(chars.ToString)

                For i = i To aRow.Length - 1
                    If aRow(i) <> " "c Then Exit For
                Next
                ' Parse the time unit identifier
                chars = New StringBuilder(10)
                For i = i To aRow.Length - 1
                    ' Any run of S, E and C is collected, so "SECS" or "SE" is rejected because it
                    ' is not exactly "SEC". The unit is stored in lowercase.
                    If Not "SEC".Contains(aRow(i)) Then Exit For
                    chars.Append(aRow(i))
                Next
                If chars.ToString <> "SEC" Then Throw New Exception(MyLocals.PUSec1Exp)
                ' Adds the time unit identifier to the parameter string
                sb.Append("sec")
                ' End of PULSE in parameter string
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Parses one operand: an optional '!', then a number, a '$' parameter or a name matched by
    ''' rxPara. The text is returned, and neg is set by the number parser.
    ''' </summary>
    Private Function getPara(ByRef i As Integer, ByVal aRow As String, ByRef neg As Boolean) As String
        Dim sb As New StringBuilder(50)
        Dim buf As String = ""
        Dim notOn As Boolean = False
        Dim paraFound As Boolean = False
        Dim numbs As New StringBuilder(10)

        For i = i To aRow.Length - 1
            If aRow(i) <> " "c Then Exit For
        Next
        If aRow(i) = "!"c Then
            sb.Append("!")
            notOn = True
            i += 1
        End If

        For i = i To aRow.Length - 1
            If aRow(i) <> " "c Then Exit For
        Next
        If dZiffern.Contains(aRow(i)) Then
            '' I. number
            sb.Append(parseDouble(i, aRow, neg))
            ' A '!' may not stand before a numeric constant.
            If notOn Then Throw New Exception(MyLocals.PUnotConst)
            paraFound = True
        ElseIf aRow(i) = "$"c Then
            For i = i To aRow.Length - 1
                If Not paramZeichen.Contains(aRow(i)) Then Exit For
                sb.Append(aRow(i))
            Next
            paraFound = True
        Else
            '' letters II.
            For i = i To aRow.Length - 1
                If Not paraZeichen.Contains(aRow(i)) Then Exit For
                buf &= aRow(i)
            Next
            ' Names that do not match rxPara fall through with paraFound False, so the exception
            ' at the end is raised.
            If rxPara.IsMatch(buf) Then
                If rxExtraTypes.IsMatch(buf) Then
                    '' Extra
                    If notOn Then Throw New Exception(MyLocals.PUnotOn)
                    If buf = "PULSE" Then
                        ' PULSE is allowed only outside the brackets that getParas counts in
                        ' mOpenBrackets.
                        If mOpenBrackets <> 0 Then Throw New Exception(MyLocals.PUnotPulse)
                        sb.Append(getPulsePara(i, aRow))
                    Else
                        sb.Append(buf)
                    End If
                    Dim unx As Integer
                    ' Looks ahead without moving i. A '(' or '[' after spaces that follow an extra
                    ' type is rejected. The check needs at least one space, because unx must be
                    ' greater than i.
                    For unx = i To aRow.Length - 1
                        If aRow(unx) <> " "c Then Exit For
                    Next
                    If unx > i AndAlso "([".Contains(aRow(unx)) Then Throw New Exception(MyLocals.PUUnexpOn)
                Else
                    '' Reg and Index
                    sb.Append(buf)
                    For i = i To aRow.Length - 1
                        If aRow(i) <> " "c Then Exit For
                    Next
                    Dim secondInd As Boolean = False
                    ' PR names go to parsePrP and other registers to parseIndOptions. Spaces
                    ' between the name and its options are dropped from the result.
                    If buf = "PR" Then
                        sb.Append(parsePrP(i, aRow, False))
                    Else
                        sb.Append(parseIndOptions(i, aRow, secondInd))
                    End If
                End If
                paraFound = True
            End If
        End If
        If Not paraFound Then Throw New Exception(MyLocals.SUUnexpChar)
        Return sb.ToString
    End Function

    ''gets the level of the operator, throws an Exception if the operator is unknown
    Public Function getOpLevel(ByVal op As String) As Integer
        ' The tests run in this order and the first match wins, so an operator matching several
        ' patterns gets the level of the earliest test: 1, then 3, then 2, then 4.
        If rxAnaOp.IsMatch(op) Then
            Return 1
        ElseIf rxLev3Op.IsMatch(op) Then
            Return 3
        ElseIf rxCompOp.IsMatch(op) Then
            Return 2
        ElseIf rxLev4Op.IsMatch(op) Then
            Return 4
        Else
            Throw New Exception(MyLocals.PUUnknownOp)
        End If
    End Function

    ''' <summary>
    ''' Reduces the type string built by getParas, in which 'a' is a numeric operand, 'l' a logical
    ''' one and digits are operator levels. It throws unless the string shrinks to one symbol.
    ''' </summary>
    Private Sub checkTypes(ByVal typestring As String)
        Dim len1, len2 As Integer
        len1 = typestring.Length
        ' Each phase repeats until a pass no longer shortens the string. Phase one folds level-1
        ' operations on numbers, and bracketed numbers, into 'a'.
        Do
            len2 = len1
            typestring = typestring.Replace("a1a", "a")
            typestring = typestring.Replace("(a)", "a")
            len1 = typestring.Length
        Loop Until len2 = len1
        ' Phase two turns level-2 and level-3 operations on numbers into 'l', joins logicals with
        ' level 3, and removes plain and negated brackets around logicals.
        Do
            len2 = len1
            typestring = typestring.Replace("a2a", "l")
            typestring = typestring.Replace("a3a", "l")
            typestring = typestring.Replace("!(l)", "l")
            typestring = typestring.Replace("(l)", "l")
            typestring = typestring.Replace("l3l", "l")
            len1 = typestring.Length
        Loop Until len2 = len1
        ' Phase three joins logicals with level-4 operators. For example, "(a1a)2a4l" becomes
        ' "a2a4l", then "l4l", then "l"; "a2a4a" stops at "l4a" and throws.
        Do
            len2 = len1
            typestring = typestring.Replace("l4l", "l")
            typestring = typestring.Replace("!(l)", "l")
            typestring = typestring.Replace("(l)", "l")
            len1 = typestring.Length
        Loop Until len2 = len1
        ' An empty type string has length 0 and passes.
        If len1 > 1 Then Throw New Exception(MyLocals.PUTypeMismatch)
    End Sub

    ''' <summary>
    ''' Parses SUs and Prozeduresaufrufe for parameters.
    ''' Throws exceptions for wrong parameter syntax
    ''' </summary>
    ''' <returns>the parameter string</returns>
    Public Function getParas(ByRef i As Integer, ByVal aRow As String, Optional ByVal isMixed As Boolean = True) As String
        ' Reads operands and operators until no operator follows. sb collects the normalized text
        ' and sbt the type string for checkTypes.
        Dim sb As New StringBuilder(50)
        Dim sbt As New StringBuilder(20)
        Dim op As String = ""
        Dim neg, kl As Boolean
        Dim oBuff As StringBuilder
        mOpenBrackets = 0
        Dim added As Boolean = False
        Dim cpr As Integer = 0
        Do
            added = False
            neg = False
            kl = False
            For i = i To aRow.Length - 1
                If aRow(i) <> " "c Then Exit For
            Next

            Dim hIndex As Integer = 0
            ' Consumes opening brackets before an operand. A '!' is allowed only inside brackets.
            ' If no '(' follows it, the loop stops at the '!' so that getPara reads it as a
            ' negation; otherwise "!(" is taken and i moves to that '('.
            For i = i To aRow.Length - 1
                If aRow(i) = "("c Then
                    ''only possible for mixed Paras
                    sb.Append("(")
                    sbt.Append("(")
                    kl = True
                    mOpenBrackets += 1
                ElseIf aRow(i) = "!"c Then
                    If mOpenBrackets = 0 Then Throw New Exception(MyLocals.PUrKlExp)
                    For hIndex = i + 1 To aRow.Length - 1
                        If aRow(hIndex) <> " "c Then Exit For
                    Next
                    If aRow(hIndex) <> "("c Then Exit For
                    sb.Append("!(")
                    sbt.Append("!(")
                    mOpenBrackets += 1
                    kl = True
                    i = i + (hIndex - i)
                ElseIf aRow(i) <> " "c Then
                    Exit For
                End If
            Next
            ' Allows at most 20 operands, because the check runs before the 21st is parsed.
            If cpr > 19 Then Throw New Exception(MyLocals.SUNumParas)
            op = getPara(i, aRow, neg)
            ' A negative number must follow a bracket opened in the same step, as in "(-5)".
            If neg AndAlso Not kl Then Throw New Exception(MyLocals.PUrKlExp)
            If rxLogPara.IsMatch(op) Then
                sbt.Append("l")
            Else : sbt.Append("a")
            End If
            sb.Append(op)
            cpr += 1
            For i = i To aRow.Length - 1
                If aRow(i) <> " "c Then Exit For
            Next

            ' Closing brackets. After a negative number, anything other than ')' or a space
            ' throws, because only a ')' clears neg.
            For i = i To aRow.Length - 1
                If aRow(i) = ")"c Then
                    neg = False
                    mOpenBrackets -= 1
                    sb.Append(")")
                    sbt.Append(")")
                ElseIf aRow(i) <> " "c Then
                    If Not neg Then Exit For
                    Throw New Exception(MyLocals.PUrkl2Exp)
                End If
            Next

            For i = i To aRow.Length - 1
                If aRow(i) <> " "c Then Exit For
            Next

            oBuff = New StringBuilder(10)
            Dim temp As New StringBuilder(10)
            Dim wasOp As Boolean = False
            Dim opStart As Integer = i
            ' Reads the operator. Characters are added while the growing text matches rxOps, and
            ' reading stops at the first character after a match that makes it no longer match. If
            ' nothing ever matches, the rest of the row is taken, and it is rejected below unless
            ' it is ";".
            For i = i To aRow.Length - 1
                temp.Append(aRow(i))
                If rxOps.IsMatch(temp.ToString) Then
                    wasOp = True
                ElseIf wasOp Then
                    Exit For
                End If
                oBuff.Append(aRow(i))
            Next
            op = oBuff.ToString
            ' ';' is tested before wasOp and ends the list, and i goes back to the ';' so the
            ' caller sees it. In mixed mode the whole row must also match rxMixedEnd.
            If op = ";" Then
                If isMixed AndAlso Not rxMixedEnd.IsMatch(aRow) Then Throw New Exception(MyLocals.PUMixedEnd)
                i = opStart
            ElseIf wasOp Then
                added = True
                Dim opLevel As Integer = getOpLevel(op)
                sbt.Append(opLevel.ToString)
                ' Level-4 operators are written with a space on each side; other operators go
                ' directly between the operands.
                If opLevel = 4 Then
                    sb.Append(" ")
                    sb.Append(op)
                    sb.Append(" ")
                Else
                    sb.Append(op)
                End If
            ElseIf oBuff.ToString <> "" Then
                Throw New Exception(MyLocals.SUUnexpChar)
            End If
        Loop While added
        If mOpenBrackets <> 0 Then Throw New Exception(MyLocals.SUKlammer)
        checkTypes(sbt.ToString)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Numbers child units from 1 in order, right-aligning the number in 7 characters before the
    ''' ':' part of the start line; for example, 12 gives "     12:" followed by the rest. Units
    ''' whose start line has no ':' after position 0 are left unchanged and are not counted.
    ''' </summary>
    Private Sub renumAllSub(ByVal aUnit As SrcUnitF)
        Dim num As Integer = 1
        For Each sru As SrcUnitF In aUnit.mSrcUnits
            Dim i As Integer = sru.mStartLine.IndexOf(":")
            If i > 0 Then

                Dim sb As New StringBuilder(80)
                Dim main As String = num.ToString
                Dim len As Integer = main.Length
                Do While sb.Length < 7 - len
                    sb.Append(" ")
                Loop
                sb.Append(main)
                sb.Append(sru.mStartLine.Substring(i))
                sru.mStartLine = sb.ToString
                num += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same scheme for the top-level units of mMovSrcUnit with a width of 4, so 3 becomes "   3:".
    ''' The children of each unit restart at 1 through renumAllSub.
    ''' </summary>
    Public Sub renumAllMain()
        Dim num As Integer = 1
        For Each sru As SrcUnitF In mMovSrcUnit.mSrcUnits
            Dim i As Integer = sru.mStartLine.IndexOf(":")
            If i > 0 Then

                Dim sb As New StringBuilder(80)
                Dim main As String = num.ToString
                Dim len As Integer = main.Length
                Do While sb.Length < 4 - len
                    sb.Append(" ")
                Loop
                sb.Append(main)
                sb.Append(sru.mStartLine.Substring(i))
                sru.mStartLine = sb.ToString
                If sru.mSrcUnits.Count > 0 Then renumAllSub(sru)
                num += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans past spaces from i, which is a copy, so the caller's position is unchanged. Returns
    ''' True when the next character is '('.
    ''' </summary>
    Private Function isMixed(ByVal i As Integer, ByVal aLine As String) As Boolean
        For i = i To aLine.Length - 1
            If aLine(i) <> " "c Then Exit For
        Next
        If aLine(i) = "("c Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Uses the same scan as isMixed but demands the '(' by throwing.
    ''' </summary>
    Private Function checkMixed(ByVal i As Integer, ByVal aLine As String) As Boolean
        For i = i To aLine.Length - 1
            If aLine(i) <> " "c Then Exit For
        Next
        If aLine(i) <> "("c Then Throw New Exception(MyLocals.PUrKlExp)
        Return True
    End Function

    ''' <summary>
    ''' Writes a line prefix into sb in the renumbering layout: when iSub equals -1, iMain is padded
    ''' to width 4, otherwise iSub is padded to width 7, and then ':' follows. Padding counts sb's
    ''' current length, so sb is expected to be empty; for example, "5" with "-1" gives "   5:".
    ''' </summary>
    Private Sub initSb(ByRef sb As StringBuilder,
        ByVal iMain As String, ByVal iSub As String)
        Dim lenM As Integer = iMain.Length
        Dim lenS As Integer = iSub.Length
        If iSub = -1 Then
            Do While sb.Length < 4 - lenM
                sb.Append(" ")
            Loop
            sb.Append(iMain.ToString)
        Else
            Do While sb.Length < 7 - lenS
                sb.Append(" ")
            Loop
            sb.Append(iSub.ToString)
        End If
        sb.Append(":")
    End Sub

End Class
