''' <summary>
''' Converts a loaded macro source file, row by row, into target robot program statements such as
''' DO[5]=(DI[3]), WAIT, LBL[n], IF (...),JMP LBL[n] and CALL MAKROnnn. The constructor loads the
''' file into mSrcUnit. translate then pulls the shortened rows through getLines, asks mSpsUnit for
''' each row's type code and sends the row to one handle*Row method. The handlers split a row into
''' letter-prefix and number tokens and pass them to translateExp, which maps prefixes through
''' getTranslation. Logical conditions go through translateLog and arithmetic goes through
''' translateAna. Timer presets that handletRow records in mTimes are read back when a later
''' condition tests a T operand, so row order matters.
''' </summary>
Public Class VkrcFanucTranslator
    Private mMakroUnit As MakroUnit
    Private mSrcUnit As SrcUnitBase
    ''' <summary>
    ''' Holds the result of the latest translate call; translate clears and refills this same list
    ''' and returns it, so a list kept by a caller changes on the next call.
    ''' </summary>
    Private resLines As New List(Of String)
    Private mSpsUnit As New SpsUnit(Nothing, Nothing, Globals.ArchivTypes.VKRC5)
    ''' <summary>
    ''' Characters accepted as part of a number; '-' and '.' are included, so the skip-to-number
    ''' loops below also stop at a sign or a decimal point.
    ''' </summary>
    Private dziffern As String = "-.0123456789"
    ''' <summary>
    ''' Any run of these characters is collected as an operand prefix (for example A, E, T or ana)
    ''' and later looked up in getTranslation.
    ''' </summary>
    Private Const mVkrcIoChars As String = "ABTEFIMKRONUPSabefimnt"
    ''' <summary>
    ''' Timer number and preset pairs written by handletRow and read by translateExp; they persist
    ''' from row to row until translate clears them.
    ''' </summary>
    Private mTimes As New List(Of timertime)

    Class timertime
        Public timer As String
        Public time As String
    End Class

    Public Sub New(ByVal aFilename As String)
        loadMakroFile(aFilename)
    End Sub

    ''' <summary>
    ''' If loading throws, the message is shown and mSrcUnit stays Nothing; translate and getComment
    ''' both iterate mSrcUnit.mSrcUnits, so they need a successful load.
    ''' </summary>
    Private Sub loadMakroFile(ByVal aFilename As String)
        Try
            mSrcUnit = New SrcUnit(aFilename, aFilename)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive lookup in two parallel arrays: the first matching index wins and an
    ''' unknown prefix is returned unchanged, e.g. E gives DI and A gives DO, while lowercase a
    ''' stays a.
    ''' </summary>
    Private Function getTranslation(ByVal item As String) As String
        Dim wert As String
        Dim VwTexte() As String = {"EIN", "AUS", "A", "E", "M", "F", "WARTE BIS", "anain", "ana", "i", "bin", "binin", "FB PSPS", "&", "+", "SPSMAKRO", "T", "t"}
        Dim FwTexte() As String = {"ON", "OFF", "DO", "DI", "M", "F", "WAIT", "AI", "AO", "R", "GO", "GI", "TC_ONLINE", "And", "Or", "MAKRO", "TIMER", "TIMER"}
        For i As Integer = 0 To VwTexte.Length - 1
            If item = VwTexte(i) Then
                wert = FwTexte(i)
                Return wert
            End If
        Next
        wert = item
        Return wert
    End Function

    ''' <summary>
    ''' Keeps the text between the first and the last '--' and prefixes it with '!', e.g. '-- part
    ''' ok --' gives '! part ok '; with fewer than two markers the result is empty.
    ''' </summary>
    Private Function handleComment(ByVal aLine As String) As String
        Dim res As New Text.StringBuilder(30)
        Dim f As Integer
        Dim l As Integer
        f = aLine.IndexOf("--")
        l = aLine.LastIndexOf("--")
        If f >= 0 And l > f Then
            f += 2
            res.Append("!")
            res.Append(aLine.Substring(f, l - f))
        End If
        Return res.ToString
    End Function

    ''' <summary>
    ''' Builds one operand from its prefix and number, e.g. A and 5 give DO[5]. A bare number passes
    ''' through, and a prefix without digits gets no brackets. Both ByRef arguments are reset to
    ''' empty, so the caller can start collecting the next operand straight away.
    ''' </summary>
    Private Function translateExp(ByRef chars As String, ByRef nums As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim wert As String

        If chars = "" Then
            result.Append(nums)
        Else
            wert = "0"
            ' A T operand becomes a comparison with its recorded preset, e.g. after handletRow
            ' stored timer 3 as 2.5, T3 yields (TIMER[3]>=2.5); an unknown timer compares with 0.
            If chars = "T" Then
                For Each tt As timertime In mTimes
                    If nums = tt.timer Then
                        wert = tt.time
                        Exit For
                    End If
                Next
                result.Append("(")
            End If
            result.Append(getTranslation(chars))
            If nums <> "" Then
                result.Append("[")
                result.Append(nums)
                result.Append("]")
            End If
            If chars = "T" Then
                result.Append(">=" & wert & ")")
            End If
        End If
        chars = ""
        nums = ""
        Return result.ToString
    End Function

    ''' <summary>
    ''' Translates an arithmetic right-hand side starting at index i. Operators and spaces flush the
    ''' pending operand and are copied, and characters that are neither prefix letters nor digits
    ''' are dropped. If any operator or space was seen, the whole result is wrapped in parentheses,
    ''' e.g. A5+E3 gives (DO[5]+DI[3]).
    ''' </summary>
    Private Function translateAna(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)
        Dim tempres As New Text.StringBuilder(30)
        Dim chars As String = ""
        Dim nums As String = ""
        Dim i_chars_parsed As Boolean = False ' true, wenn schon elemente im char -string

        Dim bracketscolorming As Boolean = False ' true, wenn schon elemente im final
        For i = i To aLine.Length - 1
            ' This check comes before the digit check, so '-' here always acts as an operator and
            ' never becomes part of a number.
            If "+-*/ ".Contains(aLine(i)) Then
                If i_chars_parsed Then result.Append(translateExp(chars, nums))
                result.Append(aLine(i))
                bracketscolorming = True
                i_chars_parsed = False
                Continue For
            End If
            If mVkrcIoChars.Contains(aLine(i)) Then
                i_chars_parsed = True
                chars &= aLine(i)
                Continue For
            End If
            If dziffern.Contains(aLine(i)) Then
                i_chars_parsed = True
                nums &= aLine(i)
                Continue For
            End If
        Next
        If i_chars_parsed Then result.Append(translateExp(chars, nums))
        If bracketscolorming Then
            tempres.Append("(")
            tempres.Append(result)
            tempres.Append(")")
            Return tempres.ToString
        End If
        Return result.ToString
    End Function

    ''' <summary>
    ''' Translates a logical condition from index i: parentheses and '!' are copied, and &amp; and +
    ''' become And and Or. An operand is flushed only at ')', at a space once digits were read, or
    ''' at the end. For example (E1 &amp; E2) traces to (DI[1] And DI[2]).
    ''' </summary>
    Private Function translateLog(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)
        Dim chars As String = ""
        Dim nums As String = ""
        Dim charsAvailable As Boolean = False

        For i = i To aLine.Length - 1
            If aLine(i) = "(" Then
                result.Append("(")
                Continue For
            End If
            If aLine(i) = ")" Then
                If charsAvailable Then result.Append(translateExp(chars, nums)) : charsAvailable = False
                result.Append(")")
                Continue For
            End If
            If aLine(i) = "!" Then
                result.Append("!")
                Continue For
            End If
            If aLine(i) = " " Then
                ' A space right after a prefix with no digits yet does not end the operand, so a
                ' gap between the letters and the number is tolerated.
                If charsAvailable And nums <> "" Then result.Append(translateExp(chars, nums)) : charsAvailable = False
                result.Append(" ")
                Continue For
            End If
            ' And and Or are emitted without flushing, so an operand before them must already be
            ' closed by a space or ')'.
            If aLine(i) = "&" Then
                result.Append("And")
                Continue For
            End If
            If aLine(i) = "+" Then
                result.Append("Or")
                Continue For
            End If
            If mVkrcIoChars.Contains(aLine(i)) Then
                charsAvailable = True
                chars &= aLine(i)
                Continue For
            End If
            If dziffern.Contains(aLine(i)) Then
                nums &= aLine(i)
                Continue For
            End If
        Next
        If charsAvailable Then
            result.Append(translateExp(chars, nums))
        End If
        Return result.ToString
    End Function

    ''' <summary>
    ''' Handles assignment rows (a, e, m types): the target operand left of '=' is translated as-is
    ''' and the right side as a logical condition, e.g. A5=E3 gives DO[5]=(DI[3]).
    ''' </summary>
    Private Function handleARow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim chars As String = ""
        Dim nums As String = ""


        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not mVkrcIoChars.Contains(aLine(i)) Then Exit For
            chars &= aLine(i)
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next
        result.Append(translateExp(chars, nums))
        For i = i To aLine.Length - 1
            If aLine(i) = "=" Then Exit For
        Next
        result.Append("=(")
        ' Starts the condition just after '='; without an '=' the index passes the end, the
        ' condition is empty and DO[5]=() results.
        i += 1
        result.Append(translateLog(i, aLine))
        result.Append(")")
        Return result.ToString
    End Function

    Private Function handleWarteZeitRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim nums As String = ""
        Dim zeit As Double

        ' The wait time is the first number after ZEIT, in tenths of a second: 25 gives 2.5 and so
        ' WAIT   2.5(sec).
        i = aLine.IndexOf("ZEIT")
        i += 4
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next
        zeit = Globals.parseDouble(nums)
        zeit = zeit / 10 ' Wert durch 10
        ' Formatting uses the current culture, so a decimal comma is replaced to keep a dot in the
        ' output.
        nums = String.Format("{0:0.0}", zeit).Replace(",", ".")
        result.Append("WAIT   " & nums & "(sec)")
        Return result.ToString
    End Function

    Private Function handleWarteRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim pos As Integer
        ' Returns an empty statement when the keyword is missing; otherwise the text after the
        ' 9-character keyword is translated as a condition.
        pos = aLine.IndexOf("WARTE BIS")
        If pos < 0 Then Return result.ToString

        result.Append("WAIT (")
        pos += 9
        result.Append(translateLog(pos, aLine))
        result.Append(")")
        Return result.ToString
    End Function

    Private Function handletStopRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim nums As String = ""

        ' Takes the first number after the first lowercase t; with no t the timer index stays
        ' empty and TIMER[] = STOP results.
        i = aLine.IndexOf("t")
        If i >= 0 Then
            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                nums &= aLine(i)
            Next
        End If
        Return "TIMER[" & nums & "] = STOP"
    End Function

    ''' <summary>
    ''' Handles a timer preset row such as t3=25: the value after '=' is divided by 10 and a
    ''' trailing .0 is cut, so 25 gives TIMER[3]=((2.5)) and 20 gives TIMER[3]=((2)).
    ''' </summary>
    Private Function handletRow(ByRef i As Integer, ByVal aLine As String) As String
        Dim nums As String = ""
        Dim chars As String = ""
        Dim s As String = ""
        Dim zeit As Double

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not mVkrcIoChars.Contains(aLine(i)) Then Exit For
            chars &= aLine(i)
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next

        i = aLine.IndexOf("=")
        If i > 0 Then
            i += 1
            For i = i To aLine.Length - 1
                If aLine(i) <> " " Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                s &= aLine(i)
            Next
        End If
        zeit = Globals.parseDouble(s)    'Stringzahl to Double
        zeit = zeit / 10                 'Double Wert durch 10
        s = String.Format("{0:0.0}", zeit).Replace(",", ".")
        If s.EndsWith(".0") Then s = s.Substring(0, s.Length - 2)
        ' Replaces any earlier preset for the same timer, so later T3 tests compare with the most
        ' recent value.
        mTimes.RemoveAll(Function(tt) tt.timer = nums)
        mTimes.Add(New timertime With {.timer = nums, .time = s})
        Return "TIMER[" & nums & "]=((" & s & "))"
    End Function

    Private Function handleGotoRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim nums As String = ""

        ' The jump label is the first number anywhere in the row, read from index 0 as passed by
        ' translate.
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next

        ' The condition starts at the '=' itself, which translateLog drops because it is neither a
        ' prefix nor a digit; a row without '=' (or with it at index 0) yields an empty statement.
        i = aLine.IndexOf("=")
        If i > 0 Then
            Dim logexp As String
            logexp = translateLog(i, aLine)
            result.Append("IF (")
            result.Append(logexp)
            result.Append("),JMP LBL[")
            result.Append(nums)
            result.Append("]")
        End If

        Return result.ToString
    End Function

    Private Function handleLabelRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim nums As String = ""
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next
        result.Append("LBL[" & nums & "]")
        Return result.ToString
    End Function

    ''' <summary>
    ''' Analog rows are not translated; the rest of the row is copied behind !!! so it remains
    ''' visible as a comment.
    ''' </summary>
    Private Function handleAnaRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)
        result.Append("!!!")
        For i = i To aLine.Length - 1
            result.Append(aLine(i))
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' Handles bus and binary rows like handleARow, but the right side is parsed as arithmetic by
    ''' translateAna and gets no extra parentheses beyond those translateAna adds.
    ''' </summary>
    Private Function handleBinRow(ByVal i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(20)
        Dim chars As String = ""
        Dim nums As String = ""

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not mVkrcIoChars.Contains(aLine(i)) Then Exit For
            chars &= aLine(i)
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next
        result.Append(translateExp(chars, nums))

        For i = i To aLine.Length - 1
            If aLine(i) = "=" Then Exit For
        Next
        result.Append("=")
        i += 1
        result.Append(translateAna(i, aLine))

        Return result.ToString
    End Function

    ''' <summary>
    ''' Copies the row from its first '[' behind !!!; when '[' is missing or at index 0 the
    ''' statement is empty.
    ''' </summary>
    Private Function handleUserRow(ByRef i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)
        i = aLine.IndexOf("[")
        If i > 0 Then
            result.Append("!!!" & aLine.Substring(i))
        End If
        Return result.ToString
    End Function

    Private Function handlePulsRow(ByRef i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)
        result.Append("!!!")
        result.Append(aLine.Substring(i))

        Return result.ToString
    End Function

    ''' <summary>
    ''' Handles a conditional macro call, e.g. SPSMAKRO5 = E7 gives IF (DI[7]),CALL MAKRO005. The
    ''' macro number comes after the 8-character keyword, and the condition is the single operand
    ''' after '='.
    ''' </summary>
    Private Function handleMakroRow(ByRef i As Integer, ByVal aLine As String) As String
        Dim result As New Text.StringBuilder(30)

        i = aLine.IndexOf("SPSMAKRO")
        i += 8
        Dim nums As String = ""
        For i = i To aLine.Length - 1
            If dziffern.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not dziffern.Contains(aLine(i)) Then Exit For
            nums &= aLine(i)
        Next

        i = aLine.IndexOf("=")
        If i > 0 Then
            Dim chars As String = ""
            Dim wert As String = ""
            For i = i To aLine.Length - 1
                If mVkrcIoChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not mVkrcIoChars.Contains(aLine(i)) Then Exit For
                chars &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not dziffern.Contains(aLine(i)) Then Exit For
                wert &= aLine(i)
            Next
            ' Left-pads the macro number to three digits; longer numbers are kept unchanged.
            Do While nums.Length < 3
                nums = "0" & nums
            Loop
            result.Append("IF (" & translateExp(chars, wert) & "),CALL MAKRO" & nums)
        End If

        Return result.ToString
    End Function

    ''' <summary>
    ''' Clears both shared lists first, so each call starts with no timer presets and an empty
    ''' result. A T test that comes before its timer row therefore compares with 0.
    ''' </summary>
    Public Function translate() As List(Of String)
        resLines.Clear()
        mTimes.Clear()
        Dim resLines2 As List(Of String)
        resLines2 = getLines()

        For Each line In resLines2

            ' The numeric codes come from mSpsUnit.getSpsTypeM; each handled row becomes '1:
            ' <statement>;' even when the handler returns an empty statement.
            Dim [type] As Integer = mSpsUnit.getSpsTypeM(line)
            Dim i As Integer = 0
            Dim res As New Text.StringBuilder(30)

            Select Case [type]
                Case 0 'a
                    res.Append("1: " & handleARow(i, line) & ";")
                Case 5 'WARTE BIS
                    res.Append("1: " & handleWarteRow(i, line) & ";")
                Case 26 'WARTE ZEIT
                    res.Append("1: " & handleWarteZeitRow(i, line) & ";")
                Case 6 't
                    res.Append("1: " & handletRow(i, line) & ";")
                Case 16 'tstop
                    res.Append("1: " & handletStopRow(i, line) & ";")
                Case 3 'e
                    res.Append("1: " & handleARow(i, line) & ";")
                Case 18 'm
                    res.Append("1: " & handleARow(i, line) & ";")
                Case 12 'comment
                    res.Append("1: " & handleComment(line) & ";")
                Case 10 'GOTO
                    res.Append("1: " & handleGotoRow(i, line) & ";")
                Case 15 'label
                    res.Append("1: " & handleLabelRow(i, line) & ";")
                Case 28 'anaein
                    res.Append("1: " & handleAnaRow(i, line) & ";")
                Case 31 'anain
                    res.Append("1: " & handleAnaRow(i, line) & ";")
                Case 30 'ana
                    res.Append("1: " & handleAnaRow(i, line) & ";")
                Case 9 'busin
                    res.Append("1: " & handleBinRow(i, line) & ";")
                Case 19 'busout
                    res.Append("1: " & handleBinRow(i, line) & ";")
                Case 27 'binein
                    res.Append("1: " & handleBinRow(i, line) & ";")
                Case 29 'binaus
                    res.Append("1: " & handleBinRow(i, line) & ";")
                Case 14 'anwender
                    res.Append("1: " & handleUserRow(i, line) & ";")
                Case 40 'r
                    res.Append("1: " & handleUserRow(i, line) & ";")
                Case 41 'sps
                    res.Append("1: " & handleUserRow(i, line) & ";")
                Case 23 'is
                    res.Append("1: " & handlePulsRow(i, line) & ";")
                Case 13 'makro
                    res.Append("1: " & handleMakroRow(i, line) & ";")
                ' Code 35 appends nothing, so the row is dropped by the empty check below.
                Case 35 'Pseudokommentare
                ' Row types without a handler are copied unchanged and get no prefix or
                ' terminator.
                Case Else
                    res.Append(line)
            End Select

            If res.ToString <> "" Then resLines.Add(res.ToString)
        Next

        Return resLines
    End Function

    ''' <summary>
    ''' Collects the shortened text of each sub-unit by pointing mSpsUnit at it before calling
    ''' getShortSpsRow; blank rows are left out.
    ''' </summary>
    Private Function getLines() As List(Of String)
        Dim res As New List(Of String)
        Dim rN As Integer = 1
        Dim line As String

        For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            mSpsUnit.mSrcUnit = aSrcUnit
            line = mSpsUnit.getShortSpsRow.Trim
            If line <> "" Then
                res.Add(line)
                rN += 1
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Returns the text of the first sub-unit whose start line begins with &amp;COMMENT, or the
    ''' localized no-comment text when there is none.
    ''' </summary>
    Public Function getComment() As String
        Dim comment As String = "&COMMENT"
        For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If aSrcUnit.mStartLine.Trim.StartsWith(comment) Then
                ' Skips the eight marker characters plus one separator; Math.Min keeps a bare
                ' &COMMENT line from going out of range and gives an empty string instead.
                Return aSrcUnit.mStartLine.TrimStart.Substring(Math.Min(9, aSrcUnit.mStartLine.TrimStart.Length))
            End If
        Next
        Return MyLocals.EBNoComment
    End Function
End Class
