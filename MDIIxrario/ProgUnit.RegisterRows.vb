' Validates and rewrites single program rows for several robot commands: RO, PR, RSR, UALM,
' OVERRIDE, register and system-variable assignments, MESSAGE, JOINT_MAX_SPEED and rows that hold
' only a label. Each handler first passes its builder, iMain and iSub to initSb, then appends two
' spaces and, for keyword rows, the keyword itself. It then walks one index through the row, and
' helper parsers append their piece and move that index on by reference. Every handler ends with
' checkEnd at the position it reached and returns the built text, and a syntax error is thrown as
' an Exception carrying one of the PU message strings. parsePrP shares the fields mPRIndex2 and
' mIsSecondIndex with the rest of the class and resets them around its own work.
Option Explicit On
Option Infer On

Imports System.Text.RegularExpressions

Partial Public Class ProgUnit

#Region " Declarations"

#End Region

#Region " FANUC Command handler"

#Region " PR[..] = LPOS etc"

    ''' <summary>
    ''' This function handles the row left of "=", starting with RO
    ''' </summary>
    ''' <param name="aLine">the full row</param>
    ''' <param name="iMain ">[out] the number before the dot</param>
    ''' <param name="iSub">[out] the number behind the dot</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleRoRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        ' The builder goes to initSb together with iMain and iSub before anything else is
        ' appended, as in every handler here. The keyword is then written in fixed upper case,
        ' however the row spelled it.
        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)
        zSb.Append("  RO")
        ' The search ignores case, and adding 2 leaves i on the first character after 'RO', where
        ' the index brackets are expected to start.
        Dim i As Integer = aLine.ToUpper.IndexOf("RO")
        i += 2
        zSb.Append(parseIndOptions(i, aLine, False))

        ' Spaces are skipped, so 'RO[1] = ON' and 'RO[1]=ON' give the same text; the character
        ' reached must be '='.
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(PUglExp)
        Else : zSb.Append("=")
        End If
        i += 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' A right side starting with '(' is handed to getParas and anything else goes to parseOp3;
        ' either way i ends behind the operand for checkEnd.
        If aLine(i) = "(" Then
            zSb.Append(getParas(i, aLine, True))
        Else
            zSb.Append(parseOp3(i, aLine))
        End If
        zSb.Append(checkEnd(i, aLine))
        Return zSb.ToString
    End Function
    ''' <summary>
    ''' parse for both
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="aLine"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseGpMask(ByRef i As Integer, ByVal aLine As String) As String
        ' Reads a group mask such as 'GP1,3:' at the start of a PR index and returns it without
        ' spaces, leaving i behind the ':' or ']' that closed it.
        Dim sb As New Text.StringBuilder(30)
        Dim erw As String = "GP"
        ' Only the letters G and P are taken, so the run must spell exactly 'GP'; 'PG' or 'GPP'
        ' are rejected.
        For i = i To aLine.Length - 1
            If Not erw.Contains(aLine(i)) Then Exit For
            sb.Append(aLine(i))
        Next
        If sb.ToString <> "GP" Then
            Throw New Exception("'GP'" & PUExpected)
        End If

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        Dim gpBeendet As Boolean = False
        Dim j As Integer = 0
        ' Seven slots suffice: strictly rising digits from 1 to 6 allow at most six, and a seventh
        ' digit is rejected by the order check right after it is stored.
        Dim sss(6) As String
        ' Each pass reads one group digit from 1 to 6 and the separator right after it, with no
        ' space allowed between them. ',' continues the list, while ':' or ']' ends it; ',' and
        ' ':' are copied but ']' is not, and i moves past the separator in every case.
        Do
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next
            If "123456".Contains(aLine(i)) Then
                sb.Append(aLine(i))
                sss(j) = aLine(i)
            Else
                Throw New Exception(PU16exp)
            End If
            i += 1
            If aLine(i) = ":" Then
                sb.Append(":")
                gpBeendet = True
            ElseIf aLine(i) = "," Then
                sb.Append(",")
            ElseIf aLine(i) = "]" Then
                gpBeendet = True
            Else
                Throw New Exception("',', ':', ']'" & PUExpected)
            End If
            i += 1
            ' Digits are compared as one-character strings, which matches numeric order, so groups
            ' must rise strictly: 'GP1,3:' passes, while 'GP3,1:' fails at j = 1 because '3' >=
            ' '1', and a repeated group fails the same way.
            If j > 0 AndAlso sss(j - 1) >= sss(j) Then
                Throw New Exception(PUGpErr)
            End If
            j += 1
        Loop Until gpBeendet

        Return sb.ToString
    End Function
    ''' <summary>
    ''' parse the right part of the "=" sign of a PR[] row for LPOS, JPOS, UFRAME, UTOOL, P and PR
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="aLine"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseOp8(ByRef i As Integer, ByVal aLine As String) As String
        ' The pattern matches only a complete keyword or a lone '(', so the scan below can tell
        ' when a growing prefix stops matching.
        Dim rex As New Regex("^LPOS$|^JPOS$|^UFRAME$|^UTOOL$|^P$|^PR$|^\($")
        Dim sb2 As New Text.StringBuilder(30)
        Dim frameOrToolSet As Boolean = False
        Dim foundOption As String = ""
        Dim extend As Boolean = False

        ' Each pass parses one operand. Operands joined by '+' or '-' repeat the loop, which stops
        ' on the ';' ending the row and leaves it unconsumed.
        Do
            extend = False
            Dim isSet As Boolean = False
            Dim sb As New Text.StringBuilder(10)
            foundOption = ""
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next i
            Dim start As Integer = i
            ' options end with ( or space or plus or minus
            For i = i To aLine.Length - 1
                sb.Append(aLine(i))
                If rex.IsMatch(sb.ToString) Then
                    isSet = True
                    foundOption = sb.ToString
                ElseIf isSet Then
                    Exit For
                End If
            Next

            Select Case foundOption
                Case "LPOS"
                    sb2.Append(foundOption)
                Case "JPOS"
                    sb2.Append(foundOption)
                ' UFRAME and UTOOL set a flag that stays set for the rest of the row, so no '+' or
                ' '-' may follow such an operand or any later one.
                Case "UFRAME"
                    sb2.Append(foundOption)
                    sb2.Append(parseIndOptions(i, aLine, False))
                    frameOrToolSet = True
                Case "UTOOL"
                    sb2.Append(foundOption)
                    sb2.Append(parseIndOptions(i, aLine, False))
                    frameOrToolSet = True
                Case "P"
                    sb2.Append(foundOption)
                    sb2.Append(parsePrP(i, aLine, True))
                Case "PR"
                    sb2.Append(foundOption)
                    sb2.Append(parsePrP(i, aLine, False))
                ' i is put back on the '(' so that getParas sees the whole parenthesised part.
                Case "("
                    ' The parameters have to be passed back to the calling function
                    i = start
                    sb2.Append(getParas(i, aLine, True))
            End Select
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next
            ' Reaching the row end means no operand keyword was recognised or the ';' is missing,
            ' and the message thrown depends on whether the row ends with ';'.
            If i = aLine.Length Then
                If Not aLine.EndsWith(";") Then
                    Throw New Exception(PUStrExp)
                Else
                    Throw New Exception("Invalid Parameter")
                End If
            ElseIf aLine(i) = "+" Or aLine(i) = "-" Then
                If frameOrToolSet Then
                    Throw New Exception(PUnotpm)
                Else
                    sb2.Append(aLine(i))
                    i += 1
                End If
                extend = True
            ElseIf aLine(i) <> ";" Then
                Throw New Exception(PUUnexp)
            End If
        Loop While extend
        Return sb2.ToString
    End Function
    ''' <summary>
    ''' parse the right part of the "=" sign of a PR[] row for PR type
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="aLine"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parsePR(ByRef i As Integer, ByVal aLine As String) As String
        ' Expects 'PR' directly followed by '[' with no space between, then one index read by
        ' parseInd1Options with 32766 as its third argument, then ']'; i ends behind the bracket.
        Dim sb As New Text.StringBuilder(10)
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        For i = i To aLine.Length - 1
            If Not "PR".Contains(aLine(i)) Then Exit For
            sb.Append(aLine(i))
        Next
        If sb.ToString <> "PR" Then
            Throw New Exception("'PR' expected")
        End If

        If aLine(i) = "[" Then
            sb.Append("[")
            i += 1
        Else
            Throw New Exception(PUklExp)
        End If

        sb.Append(parseInd1Options(i, aLine, 32766))

        If aLine(i) = "]" Then
            sb.Append("]")
            i += 1
        Else
            Throw New Exception(PUkl2Exp)
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' parse the right part of the "=" sign of a PR[] row for PR type
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="aLine"></param>
    ''' <param name="kommaVerboten">If True:Komma Is forbidden, when False: Komma And second Index are possible.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parsePrP(ByRef i As Integer, ByVal aLine As String, ByRef kommaVerboten As Boolean) As String
        ' Both shared fields are reset on entry and again before a normal return, so
        ' mIsSecondIndex is True only from the comma until this call returns.
        mPRIndex2 = -1
        mIsSecondIndex = False
        Dim retSB As New Text.StringBuilder(30)
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next

        If aLine(i) <> "[" Then
            Throw New Exception(PUklExp)
        Else
            retSB.Append("[")
            i += 1
        End If
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' An index starting with 'G' carries a group mask, as in 'PR[GP1:5]', which parseGpMask
        ' consumes before the index itself.
        If aLine(i) = "G" Then
            retSB.Append(parseGpMask(i, aLine))
        End If
        ' The string lists the characters at which this index may stop; the second index, after a
        ' comma, may stop only at ':' or ']'.
        retSB.Append(parseInd2Options(i, aLine, ",]:"))

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' kommaVerboten works both ways. On entry, True makes a comma an error; on return it is
        ' True for a single index and False when a second index followed the comma, and
        ' handlePrRow uses this to choose the right-side parser.
        If aLine(i) = "," Then
            If kommaVerboten Then
                Throw New Exception("']' erwartet")
            End If
            mIsSecondIndex = True
            retSB.Append(",")
            i += 1
            retSB.Append(parseInd2Options(i, aLine, ":]"))
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next
            kommaVerboten = False
        Else
            kommaVerboten = True
        End If

        If aLine(i) = "]" Then
            retSB.Append("]")
            i += 1
        Else
            mPRIndex2 = -1
            Throw New Exception(PUkl2Exp)
        End If
        mPRIndex2 = -1
        mIsSecondIndex = False
        Return retSB.ToString
    End Function
    ''' <summary>
    ''' This function handles the row left of "=", starting with PR
    ''' </summary>
    ''' <param name="aLine">the full row</param>
    ''' <param name="iMain ">[out] the number before the dot</param>
    ''' <param name="iSub">[out] the number behind the dot</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ' PR[180] = LPOS
    ' PR[180,1:1] = LPOS
    ' PR[4:G=5,2:6,1:2]=LPOS
    ' JPOS (JOINTPOS9)
    Private Function handlePrRow(ByVal aLine As String, ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)
        ' Unlike the RO and UALM handlers, this keyword search is case-sensitive; adding 2 puts i
        ' just behind 'PR'.
        Dim i As Integer = aLine.IndexOf("PR")
        zSb.Append("  PR")
        i += 2
        ' isOp8 enters as False so that a comma is allowed, and parsePrP sets it to True when the
        ' target had a single index.
        Dim isOp8 As Boolean = False
        zSb.Append(parsePrP(i, aLine, isOp8))

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) = "=" Then
            zSb.Append("=")
        Else
            Throw New Exception(PUglExp)
        End If
        i += 1
        ' A whole register, as in 'PR[180] = LPOS', takes a position operand through parseOp8. An
        ' element such as 'PR[180,1:1]' takes either a '(' expression or a parseOp2 operand.
        If isOp8 Then
            zSb.Append(parseOp8(i, aLine))
        Else
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next
            If aLine(i) = "(" Then
                zSb.Append(getParas(i, aLine, True))
            Else
                zSb.Append(parseOp2(i, aLine))
            End If
        End If
        zSb.Append(checkEnd(i, aLine))
        Return zSb.ToString
    End Function
#End Region

    ''' <summary>
    ''' This function handles the row left of "=", starting with RSR
    ''' </summary>
    ''' <param name="aLine">the full row</param>
    ''' <param name="iMain ">[out] the number before the dot</param>
    ''' <param name="iSub">[out] the number behind the dot</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleRsrRow(ByVal aLine As String, ByRef iMain As Integer,
                                    ByRef iSub As Integer) As String

        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)
        zSb.Append("  RSR")
        ' The search is case-sensitive, and adding 3 skips the keyword.
        Dim i As Integer = aLine.IndexOf("RSR")
        i += 3
        zSb.Append(parseIndOptions(i, aLine, False))

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception(PUglExp)
        Else : zSb.Append("=")
        End If
        i += 1

        Dim opb As New Text.StringBuilder(20)
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' The operand is the run of non-space characters after '=' and is compared exactly, so it
        ' must be upper case and set off by a space from anything after it; i is left on that
        ' space, or at the row end, for checkEnd.
        For i = i To aLine.Length - 1
            If aLine(i) = " " Then Exit For
            opb.Append(aLine(i))
        Next
        If opb.ToString <> "ENABLE" And opb.ToString <> "DISABLE" Then
            Throw New Exception("'ENABLE' or 'DISABLE' expected")
        Else
            zSb.Append(opb.ToString)
        End If
        zSb.Append(checkEnd(i, aLine))
        Return zSb.ToString
    End Function

#Region " Empty rows"

    ''' <summary>
    ''' This function handles rows containing just a label: and maybe a comment.
    ''' </summary>
    ''' <param name="aLIne"></param>
    ''' <param name="iMain"></param>
    ''' <param name="iSub"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleEmptyRow(ByVal aLIne As String, ByRef iMain As Integer,
                                    ByRef iSub As Integer) As String

        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)

        ' The row end is checked from the character after the first ':', which is after the label.
        ' Without a ':', IndexOf gives -1 and the check starts at index 0.
        Dim j As Integer = aLIne.IndexOf(":")
        j += 1
        zSb.Append("  ")
        zSb.Append(checkEnd(j, aLIne))
        Return zSb.ToString
    End Function

#End Region

#Region " Misc"

    ''' <summary>
    ''' Accepts UALM followed by its index brackets and then the row end checked by checkEnd; the
    ''' keyword search ignores case.
    ''' </summary>
    Private Function handleUalmRow(ByVal aLine As String, ByRef iMain As Integer,
                                    ByRef iSub As Integer) As String
        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)

        zSb.Append("  UALM")
        Dim i As Integer = aLine.ToUpper.IndexOf("UALM")
        i += 4
        zSb.Append(parseIndOptions(i, aLine, False))
        zSb.Append(checkEnd(i, aLine))
        Return zSb.ToString
    End Function

    ''' <summary>
    ''' Accepts 'OVERRIDE=' followed by a number with an optional '%', or by 'R' or 'AR' with index
    ''' brackets; the '=' must follow the keyword directly.
    ''' </summary>
    Private Function handleOverrideRow(ByVal aLine As String, ByRef iMain As Integer,
                                         ByRef iSub As Integer) As String
        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)

        zSb.Append("  OVERRIDE")
        Dim i As Integer = aLine.ToUpper.IndexOf("OVERRIDE")
        i += 8
        If aLine(i) <> "=" Then
            Throw New Exception(PUklExp)
        Else
            zSb.Append("=")
        End If
        i += 1
        Dim sb As New Text.StringBuilder(20)

        ' The first character after '=' picks the form. If it is in dZiffern, the run of such
        ' characters is the value: checkDouble gets it with bounds 0 and 999, and a '%' right
        ' after it is copied, so 'OVERRIDE=50%' appends '=50%' after the keyword.
        If dZiffern.Contains(aLine(i)) Then
            For i = i To aLine.Length - 1
                If Not dZiffern.Contains(aLine(i)) Then Exit For
                sb.Append(aLine(i))
            Next

            checkDouble(sb.ToString, 0, 999)
            zSb.Append(sb.ToString)
            If aLine(i) = "%" Then
                zSb.Append("%")
                i += 1
            End If
        Else
            ' Otherwise only a run of the letters A and R is taken, and it must be exactly 'R' or
            ' 'AR', followed by index brackets.
            For i = i To aLine.Length - 1
                If Not "AR".Contains(aLine(i)) Then Exit For
                sb.Append(aLine(i))
            Next
            If sb.ToString = "R" Or sb.ToString = "AR" Then
                zSb.Append(sb.ToString)
                zSb.Append(parseIndOptions(i, aLine, False))
            Else
                Throw New Exception(PUarExp)
            End If
        End If
        zSb.Append(checkEnd(i, aLine))
        Return zSb.ToString
    End Function

#End Region

#Region " Parse formulas"

#Region " Parameter"

    ''' <summary>
    ''' Reads a left-side register: a run of the letters P and R that must be exactly 'R' or 'PR',
    ''' so 'RP' or 'P' fail, followed by its index brackets.
    ''' </summary>
    Private Function parseParaLeft(ByRef i As Integer, ByVal aLine As String) As String
        Dim sb As New Text.StringBuilder(30)
        For i = i To aLine.Length - 1
            If Not "PR".Contains(aLine(i)) Then Exit For
            sb.Append(aLine(i))
        Next
        If sb.ToString = "R" Or sb.ToString = "PR" Then
            sb.Append(parseIndOptions(i, aLine, False))
        Else
            Throw New Exception(PUrprExp)
        End If

        Return sb.ToString
    End Function
    Private Function parseParaRight(ByRef i As Integer, ByVal aLine As String) As String
        ' Uses the same prefix scan as parseOp8: the last matching prefix among 'R', 'AR', 'PR'
        ' and '(' before the first break wins, and i stops on the character after it.
        Dim rex As New Regex("^R$|^AR$|^PR$|^\($")
        Dim sb2 As New Text.StringBuilder(30)
        Dim sb As New Text.StringBuilder(10)
        Dim nextOption As String = ""
        Dim eq As Integer = aLine.IndexOf("=")
        Dim isSet As Boolean = False
        Dim vorzVerboten As Boolean = False

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        Dim start As Integer = i
        For i = i To aLine.Length - 1
            sb.Append(aLine(i))
            If rex.IsMatch(sb.ToString) Then
                isSet = True
                nextOption = sb.ToString
            ElseIf isSet Then
                Exit For
            End If
        Next


        ' When no keyword matched, the operand is read as a number from its start. This is allowed
        ' only right of '=': if the row's first '=' still lies ahead of i, the unknown text is on
        ' the left side and PUunkleft is thrown.
        Select Case isSet

            Case False
                ' A plain constant is following
                i = start
                If eq > i Then
                    Throw New Exception(PUunkleft)
                End If
                sb2.Append(parseDouble(i, aLine, vorzVerboten))
            Case True
                If nextOption = "(" Then
                    ' The parameters have to be passed back to the calling function
                    i = start
                    sb2.Append(getParas(i, aLine, True))
                Else
                    sb2.Append(nextOption)
                    sb2.Append(parseIndOptions(i, aLine, False))
                End If
        End Select

        Return sb2.ToString
    End Function

    ''' <summary>
    ''' Called with i on the label colon, which i += 1 skips. Where '$' stands relative to the first
    ''' '=' decides which side holds the system variable.
    ''' </summary>
    Private Function parseParaRow(ByRef i As Integer, ByVal aLine As String) As String
        '       R>[ i ] = R<(...) MOD( (R<..)  , (R<..) )
        Dim sb As New Text.StringBuilder(30)
        Dim eq As Integer = aLine.IndexOf("=")
        Dim hasComment As Integer = aLine.IndexOf("$")
        i += 1

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' With '$' right of '=', as in 'R[1]=$SPEED', the left side is parsed as a register and
        ' the right side is later copied unchanged up to a space or ';'. Otherwise the text from
        ' '$' up to '=' is copied unchanged as the left side, such as '$SPEED' from '$SPEED=R[2]',
        ' and parseParaRight parses the right side.
        If hasComment > eq Then
            sb.Append(parseParaLeft(i, aLine))
        Else
            sb.Append(aLine.Substring(hasComment, eq - hasComment))
        End If

        ' Parsing resumes at the first '=', whichever way the left side was handled.
        i = eq
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) = "=" Then
            sb.Append(aLine(i))
        Else
            Throw New Exception(PUglExp)
        End If

        i += 1
        If hasComment > eq Then
            For i = i To aLine.Length - 1
                If " ;".Contains(aLine(i)) Then Exit For
                sb.Append(aLine(i))
            Next
        Else
            sb.Append(parseParaRight(i, aLine))
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' This function handles the row left of "=", starting with R
    ''' </summary>
    ''' <param name="aLine">the full row</param>
    ''' <param name="iMain ">[out] the number before the dot</param>
    ''' <param name="iSub">[out] the number behind the dot</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleParaRow(ByVal aLine As String,
                                   ByRef iMain As Integer, ByRef iSub As Integer) As String

        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)

        zSb.Append("  ")
        ' j starts on the first ':' in the row, the label separator. parseParaRow moves it past
        ' that colon and hands back the end position for checkEnd.
        Dim j As Integer = aLine.IndexOf(":")
        zSb.Append(parseParaRow(j, aLine))

        zSb.Append(checkEnd(j, aLine))
        Return zSb.ToString
    End Function

#End Region

#Region " Messages"

#Region " return only one row"

    Private Function handleMessageRow(ByVal aLine As String,
                                     ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim zSb As New Text.StringBuilder(50)
        initSb(zSb, iMain, iSub)

        ' MESSAGE[Blah Blah]
        zSb.Append("  MESSAGE")
        ' The '[' must follow MESSAGE directly. Everything from '[' through the first ']' is
        ' copied unchanged, so the message text cannot contain ']'; 'MESSAGE[HELLO]' appends
        ' '[HELLO]' after the keyword.
        Dim ck As Integer = aLine.ToUpper.IndexOf("MESSAGE")
        ck += 7
        If aLine(ck) <> "[" Then
            Throw New Exception(PUklExp)
        End If
        Dim found As Boolean = False
        For ck = ck To aLine.Length - 1
            If aLine(ck) = "]" Then
                zSb.Append("]")
                found = True
                Exit For
            Else
                zSb.Append(aLine(ck))
            End If
        Next
        If Not found Then
            Throw New Exception(PUkl2Exp)
        End If
        ' Moves past the ']' so that checkEnd starts behind the message.
        ck += 1

        zSb.Append(checkEnd(ck, aLine))

        Return zSb.ToString
    End Function

#End Region

#End Region
#End Region

    ''' <summary>
    ''' Parses the target index, the '=' and the value expression through parseRightAna, advancing i
    ''' through all three. parseIndOptions gets True here, where the other callers in this class
    ''' pass False.
    ''' </summary>
    Private Function parseMaxSpeed(ByRef i As Integer, ByVal aRow As String) As String
        Dim sb As New Text.StringBuilder(30)
        sb.Append(parseIndOptions(i, aRow, True))
        For i = i To aRow.Length - 1
            If aRow(i) <> " "c Then Exit For
        Next
        If aRow(i) <> "="c Then
            Throw New Exception(PUglExp)
        Else
            sb.Append("=")
            i += 1
        End If
        sb.Append(parseRightAna(i, aRow))
        Return sb.ToString
    End Function

    Private Function handleJointMaxSpeed(ByVal aLine As String,
                                 ByRef iMain As Integer, ByRef iSub As Integer) As String
        Dim zSB As New Text.StringBuilder(50)
        initSb(zSB, iMain, iSub)

        zSB.Append("  ")
        ' The search ignores case, and adding 15, the length of 'JOINT_MAX_SPEED', leaves j where
        ' the index brackets start.
        Dim j As Integer = aLine.ToUpper.IndexOf("JOINT_MAX_SPEED")
        zSB.Append("JOINT_MAX_SPEED")
        j += 15
        zSB.Append(parseMaxSpeed(j, aLine))
        zSB.Append(checkEnd(j, aLine))
        Return zSB.ToString
    End Function

#End Region

End Class
