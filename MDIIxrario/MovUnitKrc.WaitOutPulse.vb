' Turns mSpsValues, the token list of one source row, into the fold header line and child code
' lines of mSrcUnit for timed waits, logic waits, output switching and pulses, and parses
' switching rows with a START, END or PATH reference. Each Wait, Out and Pulse parse method checks
' a row and stores its values at fixed indices, and the matching create method reads those indices
' back, so a create call must follow the parse call of its own kind. The create methods keep the
' text between the ';%' and '2:' markers of the old header, rebuild everything around it and
' replace mSrcUnit's children. Output and pulse headers show an abbreviation looked up in the
' language texts.
Partial Public Class MovUnitKrc
#Region "Logic"
    ''' <summary>
    ''' Builds a logic expression from the tokens starting at index i: AND, OR, NOT and parentheses
    ''' become their text with spacing, and a token found in LogicTypes is formatted through the
    ''' LogicVariable pattern at the same position with the following token as its argument; a token
    ''' matching neither adds nothing. Because i is ByRef and is the loop variable, the caller's
    ''' variable holds mSpsValues.Count on return.
    ''' </summary>
    Public Function getLogicTrigPart(ByRef i As Integer) As String
        Dim result As String = ""
        For i = i To mSpsValues.Count - 1
            If mSpsValues(i) = "AND" Then
                result += " AND "
            ElseIf mSpsValues(i) = "OR" Then
                result += " OR "
            ElseIf mSpsValues(i) = "(" Then
                result += "("
            ElseIf mSpsValues(i) = "NOT" Then
                result += "NOT "
            ElseIf mSpsValues(i) = ")" Then
                result += ")"
            Else
                For j As Integer = 0 To LogicTypes.Length - 1
                    If mSpsValues(i) = LogicTypes(j) Then
                        result += String.Format(LogicVariable(j), mSpsValues(i + 1))
                        ' The operand was consumed by the format call, so it is skipped instead of
                        ' being checked as a keyword on the next pass.
                        i = i + 1
                        Exit For
                    End If
                Next
            End If
        Next
        Return result
    End Function
#End Region
#Region "wait"
    Public Function getWaitForParaUnits() As ArrayList
        Dim result As New ArrayList()
        ' A trailing CONT token puts a CONTINUE line before the WAIT FOR line, and the order of
        ' the returned list is the order of the code lines.
        If mSpsValues(mSpsValues.Count - 1) = "CONT" Then
            Dim aSrcUnit As New SrcUnitKrc("CONTINUE")
            result.Add(aSrcUnit)
        End If
        ' Index 0 is skipped here, as it is in createWaitForStartLine.
        Dim sLine As String = "WAIT FOR " & getLogicTrigPart(1)
        Dim bSrcUnit As New SrcUnitKrc(sLine)
        result.Add(bSrcUnit)
        Return result
    End Function
    ''' <summary>
    ''' Maps an I/O keyword to its IoTypes value; any other token, including operators and numbers,
    ''' gives IoTypes.none, which createWaitForStartLine uses to copy that token into the header
    ''' unchanged.
    ''' </summary>
    Public Function getvwIoTyp(ByVal aIoType As String) As IoTypes
        Dim result As IoTypes = IoTypes.none
        Select Case aIoType
            Case "IN" : result = IoTypes.digitIn
            Case "OUT" : result = IoTypes.digitOut
            Case "CYCFLAG" : result = IoTypes.digitM
            Case "FLAG" : result = IoTypes.digitF
            Case "TIMER_FLAG" : result = IoTypes.timerFlag
            Case "S" : result = IoTypes.procp
        End Select
        Return result
    End Function
    Public Sub createWaitForStartLine()
        Dim id1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim id2 As Integer = mSrcUnit.mStartLine.IndexOf("2:")
        If id2 = -1 Then
            Throw New Exception("'2:' expected")
        Else
            ' The text from ';%' up to, but not including, '2:' is kept and put back after the
            ' rebuilt header; ';%' must be present and come before '2:', or Substring gets a
            ' negative start or length and throws.
            Dim aStr As String = mSrcUnit.mStartLine.Substring(id1, id2 - id1)
            ' The old header is overwritten only after the kept part has been read from it.
            mSrcUnit.mStartLine = ";FOLD WAIT FOR"
            Dim pc As Integer
            Dim ioTyp As IoTypes
            Dim ioTypAbb As String
            For pc = 1 To mSpsValues.Count - 1
                ' Empty tokens are left out of the readable header but still take a number in the
                ' parameter list below.
                If mSpsValues(pc) <> "" Then
                    ioTyp = getvwIoTyp(mSpsValues(pc))
                    ioTypAbb = ""
                    Select Case ioTyp
                        Case IoTypes.none
                            mSrcUnit.mStartLine += " " & mSpsValues(pc)
                        Case Else
                            ' An I/O keyword counts only when a token follows it. The header then
                            ' shows the keyword, that token and the quoted abbreviation from the
                            ' language texts, which stands in place of a quoted text after the
                            ' token.
                            If (mSpsValues.Count > pc + 1) Then
                                ioTypAbb = mTextBox.mMainForm.mLangTexteTree.getLangtextAbb(ioTyp, mSpsValues(pc + 1))
                                ioTypAbb = " '" & ioTypAbb & "'"
                                mSrcUnit.mStartLine += " " & mSpsValues(pc)
                                mSrcUnit.mStartLine += " " & mSpsValues(pc + 1)
                                mSrcUnit.mStartLine += ioTypAbb
                                pc = pc + 1
                                If mSpsValues.Count > pc + 1 AndAlso mSpsValues(pc + 1).StartsWith("'") Then pc = pc + 1
                            End If
                    End Select
                End If
            Next
            mSrcUnit.mStartLine += aStr
            ' Parameter numbers follow token positions: p is 2 for index 1 and rises for every
            ' token, parentheses included, though parentheses are not written. For tokens
            ' [keyword, '(', 'IN', '5', ')'] this gives '3: IN, 4: 5' and then ', 6:'.
            Dim p As Integer = 2
            For pc = 1 To mSpsValues.Count - 1
                If mSpsValues(pc) <> "(" And mSpsValues(pc) <> ")" Then
                    mSrcUnit.mStartLine += p & ": " & mSpsValues(pc)
                    If pc < mSpsValues.Count - 2 Then mSrcUnit.mStartLine += ", "
                End If
                p += 1
            Next
            mSrcUnit.mStartLine += ", " & p & ":"
            mSrcUnit.mSrcUnits.Clear()
            ' The old children are dropped so the unit holds only the optional CONTINUE line and
            ' the new WAIT FOR line.
            mSrcUnit.mSrcUnits.AddRange(getWaitForParaUnits().Cast(Of SrcUnitBase)())
        End If
    End Sub
    ''' <summary>
    ''' Reads 'WAIT Time=&lt;number&gt; sec' into mSpsValues after clearing it: index 0 the keyword,
    ''' 1 the number, 2 'sec'. For 'WAIT Time=2.5 sec' this gives ['WAIT Time=', '2.5', 'sec'].
    ''' </summary>
    Public Function parseWaitValues(ByVal aRow As String) As Boolean
        Dim tmpZahlen As String = ".-eE0123456789"
        Dim tmp As String = ""
        Me.mSpsValues.Clear()
        Dim idx As Integer = 0

        idx = aRow.IndexOf("WAIT Time=")
        ' The keyword must start within the first 20 characters of the row.
        If idx >= 0 And idx < 20 Then
            Me.mSpsValues.Add("WAIT Time=")
        Else
            Throw New Exception("'WAIT Time=' expected")
        End If

        ' ######################################################################################
        ' Holen den 1. Parameterwert
        ' ######################################################################################
        idx += "WAIT Time=".Length

        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        tmp = ""
        For idx = idx To aRow.Length - 1
            ' The number ends at the first character other than a digit, '.', '-', 'e' or 'E', so
            ' '1.5e-1' is read whole; it is stored only when parseDouble(tmp, 0, 30) returns True.
            If Not tmpZahlen.Contains(aRow(idx)) Then Exit For
            tmp += aRow(idx)
        Next
        If Me.parseDouble(tmp, 0, 30) Then
            Me.mSpsValues.Add(tmp)
        End If

        ' ######################################################################################
        ' Holen den 2. Parameterwert
        ' ######################################################################################
        tmp = ""
        For idx = idx To aRow.Length - 1
            ' Every remaining character found in gZeichen is gathered and any other is passed
            ' over, and the gathered text must be exactly 'sec'.
            If Me.gZeichen.Contains(aRow(idx)) Then
                tmp += aRow(idx)
            End If
        Next
        If tmp <> "sec" Then Throw New Exception("'sec' expected")
        Me.mSpsValues.Add(tmp)
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds a timed wait from index 1 of parseWaitValues. For 2.5 the header becomes ';FOLD
    ''' WAIT Time=2.5 sec', then the kept marker text, then '2:2.5', and the only child line is
    ''' 'WAIT SEC 2.5'.
    ''' </summary>
    Public Sub createWaitStartLine()
        Dim id1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim id2 As Integer = mSrcUnit.mStartLine.IndexOf("2:")
        If id2 = -1 Then
            Throw New Exception("'2:' expected")
        Else
            Dim aStr As String = mSrcUnit.mStartLine.Substring(id1, id2 - id1)
            mSrcUnit.mStartLine = ";FOLD WAIT Time="
            mSrcUnit.mStartLine += mSpsValues(1) & " sec"
            mSrcUnit.mStartLine += aStr & "2:" & mSpsValues(1)
            Dim aStr2 As String = "WAIT SEC " & mSpsValues(1)
            Dim bStr As New SrcUnitKrc(aStr2)
            mSrcUnit.mSrcUnits.Clear()
            mSrcUnit.mSrcUnits.Add(bStr)
        End If
    End Sub
#End Region
#Region "Out"
    ''' <summary>
    ''' Reads "OUT &lt;n&gt; '&lt;text&gt;' State=&lt;TRUE|FALSE&gt; [CONT]" and appends without
    ''' clearing mSpsValues: index 0 'OUT', 1 the output number, 2 the quoted text, 3 the
    ''' upper-cased state, 4 'CONT' or ''. For "OUT 5 'Gripper' State=true" this gives ['OUT', '5',
    ''' 'Gripper', 'TRUE', ''].
    ''' </summary>
    Public Function parseOutValues(ByVal aRow As String) As Boolean
        Dim tmpZahlen As String = "0123456789"
        Dim tmp As String = ""
        Dim idx As Integer = 0
        idx = aRow.IndexOf("OUT")
        If idx >= 0 And idx < 20 Then
            Me.mSpsValues.Add("OUT")
        Else
            Throw New Exception("'OUT' expected")
        End If
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 1. Parameterwert
        '#####################--------------------------------------------------------------------------------------
        idx += 3
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        tmp = ""
        For idx = idx To aRow.Length - 1
            If Not tmpZahlen.Contains(aRow(idx)) Then Exit For
            tmp += aRow(idx)
        Next
        ' The output number is stored only when parseInteger(tmp, 1, 1024) returns True.
        If Me.parseInteger(tmp, 1, 1024) Then Me.mSpsValues.Add(tmp)
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 2. Parameterwert : Variable
        '#####################--------------------------------------------------------------------------------------
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next
        If aRow(idx) <> "'" Then Throw New Exception("' expected")

        idx = idx + 1
        tmp = ""
        ' The text runs to the next quote; without a closing quote it takes the rest of the row.
        For idx = idx To aRow.Length - 1
            If aRow(idx) = "'" Then
                Exit For
            End If
            tmp = tmp & aRow(idx)
        Next

        Me.mSpsValues.Add(tmp)
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 3. Parameterwert : State

        tmp = ""
        ' The scan restarts at the first 'State=' in the whole row, independent of where the
        ' quoted text ended.
        idx = aRow.IndexOf("State=")
        If idx = -1 Then
            Throw New Exception("'State=' expected")
        Else
            idx = idx + 6
        End If

        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        ' Holen den 3. Parameterwert Teil 1
        For idx = idx To aRow.Length - 1
            If Not Me.gZeichen.Contains(aRow(idx)) Then Exit For
            tmp = tmp & aRow(idx)
        Next
        ' Case is normalized, so 'true' and 'True' are accepted and stored as 'TRUE'.
        tmp = tmp.ToUpper
        If tmp <> "TRUE" And tmp <> "FALSE" Then
            Throw New Exception("'TRUE' or 'FALSE' expected")
        End If

        Me.mSpsValues.Add(tmp)

        '#####################--------------------------------------------------------------------------------------
        ' Holen den 4. Parameterwert : CONT or no value (none)
        tmp = ""
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        ' All remaining non-space characters are joined, so anything after the state other than
        ' nothing or exactly 'CONT' is rejected.
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then tmp += aRow(idx)
        Next
        If tmp <> "" AndAlso tmp <> "CONT" Then Throw New Exception("'CONT' expected")
        Me.mSpsValues.Add(tmp)
        Return True
    End Function
    ''' <summary>
    ''' Builds the output header and code from the parseOutValues indices. For ['OUT', '5',
    ''' 'Gripper', 'TRUE', 'CONT'] the header is ";FOLD OUT 5 '&lt;abbreviation&gt;' State=TRUE
    ''' CONT", the kept marker text, then '2:5, 3:Gripper, 5:TRUE, 6:CONTINUE', and the children are
    ''' 'CONTINUE' followed by '$OUT[5]=TRUE'.
    ''' </summary>
    Public Sub createOutStartLine()
        Dim id1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim id2 As Integer = mSrcUnit.mStartLine.IndexOf("2:")
        If id2 = -1 Then
            Throw New Exception("'2:' expected")
        Else
            Dim aStr As String = mSrcUnit.mStartLine.Substring(id1, id2 - id1)
            mSrcUnit.mStartLine = ";FOLD OUT "
            ' The abbreviation is looked up for the digital output number, separately from the
            ' quoted text read from the row, which goes into parameter 3.
            Dim ioTypAbb As String = mTextBox.mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitOut, mSpsValues(1))
            mSrcUnit.mStartLine += mSpsValues(1) & " '" & ioTypAbb & "' State=" & mSpsValues(3) & " " & mSpsValues(4)
            mSrcUnit.mStartLine += aStr

            mSrcUnit.mStartLine += "2:" & mSpsValues(1) & ", 3:" & mSpsValues(2) & ", 5:" & mSpsValues(3) & ", 6:"

            mSrcUnit.mSrcUnits.Clear()
            ' Without CONT parameter 6 stays empty and only the assignment line is added.
            If (mSpsValues(4) = "CONT") Then
                mSrcUnit.mStartLine += "CONTINUE"
                Dim aStr2 As New SrcUnitKrc("CONTINUE")
                mSrcUnit.mSrcUnits.Add(aStr2)
            End If
            Dim bStr As New SrcUnitKrc("$OUT[" & mSpsValues(1) & "]=" & mSpsValues(3))
            mSrcUnit.mSrcUnits.Add(bStr)
        End If
    End Sub
#End Region
#Region "PulseValues"
    ''' <summary>
    ''' Reads "PULSE &lt;n&gt; '&lt;text&gt;' State=&lt;TRUE|FALSE&gt; [CONT] Time=&lt;t&gt; sec"
    ''' and appends without clearing mSpsValues: index 0 'PULSE', 1 output number, 2 quoted text, 3
    ''' state, 4 'CONT' or '', 5 the time. An empty entry is stored at index 4 when CONT is absent,
    ''' so the time stays at index 5 in both cases.
    ''' </summary>
    Public Function parsePulseValues(ByVal aRow As String) As Boolean
        Dim tmpZahlen As String = "0123456789"
        Dim tmp As String = ""
        Dim idx As Integer = 0
        idx = aRow.IndexOf("PULSE")
        If idx >= 0 And idx < 20 Then
            Me.mSpsValues.Add("PULSE")
        Else
            Throw New Exception("'PULSE' expected")
        End If
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 1. Parameterwert
        '#####################--------------------------------------------------------------------------------------
        idx += 5
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        tmp = ""
        For idx = idx To aRow.Length - 1
            If Not tmpZahlen.Contains(aRow(idx)) Then Exit For
            tmp += aRow(idx)
        Next
        If Me.parseInteger(tmp, 1, 1024) Then Me.mSpsValues.Add(tmp)
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 2. Parameterwert : Variable
        '#####################--------------------------------------------------------------------------------------
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next
        If aRow(idx) <> "'" Then Throw New Exception("' expected")

        idx = idx + 1
        tmp = ""
        For idx = idx To aRow.Length - 1
            If aRow(idx) = "'" Then
                Exit For
            End If
            tmp = tmp & aRow(idx)
        Next

        Me.mSpsValues.Add(tmp)
        '#####################--------------------------------------------------------------------------------------
        ' Holen den 3. Parameterwert : State

        tmp = ""
        idx = aRow.IndexOf("State=")
        If idx = -1 Then
            Throw New Exception("'State=' expected")
        Else
            idx = idx + 6
        End If

        ' Holen den 3. Parameterwert Teil 1
        For idx = idx To aRow.Length - 1
            ' Unlike parseOutValues, spaces after 'State=' are not skipped first, so the state is
            ' read from the character right after '='.
            If Not Me.gZeichen.Contains(aRow(idx)) Then Exit For
            tmp = tmp & aRow(idx)
        Next
        tmp = tmp.ToUpper
        If tmp <> "TRUE" And tmp <> "FALSE" Then
            Throw New Exception("'TRUE' or 'FALSE' exptected")
        End If

        Me.mSpsValues.Add(tmp)

        '#####################--------------------------------------------------------------------------------------
        ' Holen den 4. Parameterwert : CONT or Time= or no value (none)

        tmp = ""
        For idx = idx To aRow.Length - 1
            If aRow(idx) <> " " Then Exit For
        Next

        ' get the following parameter
        For idx = idx To aRow.Length - 1
            If Not Me.gZeichen.Contains(aRow(idx)) Then Exit For
            tmp = tmp & aRow(idx)
        Next
        ' The word after the state decides the form: 'CONT' must be followed by the word 'Time=',
        ' otherwise the word itself must be 'Time='.
        If tmp = "CONT" Then
            Me.mSpsValues.Add("CONT")
            tmp = ""
            For idx = idx To aRow.Length - 1
                If aRow(idx) <> " " Then Exit For
            Next
            For idx = idx To aRow.Length - 1
                If Not Me.gZeichen.Contains(aRow(idx)) Then Exit For
                tmp = tmp & aRow(idx)
            Next
            If tmp <> "Time=" Then Throw New Exception("'Time=' expected")
            tmp = Me.getNumPara(idx, aRow)
            parseDouble(tmp, 0.1, 3)
            Me.mSpsValues.Add(tmp)
            tmp = Me.getNextPara(idx, aRow)
            If tmp <> "sec" Then Throw New Exception("'sec' expected")

        Else
            ' no value
            Me.mSpsValues.Add("")
            If tmp <> "Time=" Then Throw New Exception("'CONT' or 'Time=' expected")
            tmp = Me.getNumPara(idx, aRow)
            parseDouble(tmp, 0.1, 3)
            Me.mSpsValues.Add(tmp)
            tmp = Me.getNextPara(idx, aRow)
            If tmp <> "sec" Then Throw New Exception("'sec' expected")
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the pulse header and code from the parsePulseValues indices. Without CONT index 4 is
    ''' empty and the header reads '... State=TRUE Time=0.5 sec '; with CONT an extra space after
    ''' 'CONT' keeps the words apart. For output 3, state TRUE and time 0.5 the code line is
    ''' 'PULSE($OUT[3], TRUE,0.5)', preceded by 'CONTINUE' when CONT was given.
    ''' </summary>
    Public Sub createPulseStartLine()
        Dim id1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim id2 As Integer = mSrcUnit.mStartLine.IndexOf("2:")
        If id2 = -1 Then
            Throw New Exception("'2:' expected")
        Else
            Dim aStr As String = mSrcUnit.mStartLine.Substring(id1, id2 - id1)
            mSrcUnit.mStartLine = ";FOLD PULSE "
            Dim ioTypAbb As String = mTextBox.mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitOut, mSpsValues(1))
            mSrcUnit.mStartLine += mSpsValues(1) & " '" & ioTypAbb & "' State=" & mSpsValues(3) & " " & mSpsValues(4)
            If mSpsValues(4) = "CONT" Then mSrcUnit.mStartLine += " "
            mSrcUnit.mStartLine += "Time=" & mSpsValues(5) & " sec "
            mSrcUnit.mStartLine += aStr
            ' As in createOutStartLine, parameter 4 is not written, and parameter 6 receives
            ' CONTINUE below when CONT was set.
            mSrcUnit.mStartLine += "2:" & mSpsValues(1) & ", 3:" & mSpsValues(2) & ", 5:" & mSpsValues(3) & ", 6:"

            mSrcUnit.mSrcUnits.Clear()
            If (mSpsValues(4) = "CONT") Then
                mSrcUnit.mStartLine += "CONTINUE"
                Dim aSrcStr3 As New SrcUnitKrc("CONTINUE")
                mSrcUnit.mSrcUnits.Add(aSrcStr3)
            End If
            Dim sLine As String = "PULSE($OUT[" & mSpsValues(1) & "], " & mSpsValues(3) & "," & mSpsValues(5) & ")"
            Dim sCode As New SrcUnitKrc(sLine)
            mSrcUnit.mSrcUnits.Add(sCode)
        End If
    End Sub
#End Region
#Region "PTP?"
    'mSpsWerte: 0. PTP?
    '           1. Startkoordinate
    '           2. Frame nummer
    '           3. State value
    '           4. State = TRUE or FALSE
    '           5. CONT?
    '           6. state =Path=,end= or start=
    '           7. real value of path
    '           8. mm
    Public Function parseSynValues(ByRef i As Integer, ByVal aRow As String) As Boolean
        ' Reads a switching row with a START, END or PATH reference from position i, appending the
        ' leading number, the quoted text, the state, the reference word, its value and the delay;
        ' the 'mm' and 'ms' units are checked but not stored, and nothing is cleared or added for
        ' the keyword. Both 'State=' and 'Delay=' are found by searching the whole row, so i is
        ' reset there rather than advanced.
        Dim str As String = ""
        ' Holen den 1. Parameterwert
        ' STartkoordinaten = Laenge der Bahnvoraussage
        str = getNumPara(i, aRow)
        If parseInteger(str, 1, 1024) Then Me.mSpsValues.Add(str)

        ' Holen den 2. Parameterwert : Variable
        str = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        If aRow(i) <> "'" Then Throw New Exception("' expected")

        i = i + 1
        For i = i To aRow.Length - 1
            If aRow(i) = "'" Then
                Exit For
            End If
            str = str & aRow(i)
        Next
        Me.mSpsValues.Add(str)

        ' Holen den 3. Parameterwert : State
        i = aRow.IndexOf("State=")
        If i = -1 Then
            Throw New Exception("'State=' expected")
        Else
            i = i + 6
        End If
        str = getNextPara(i, aRow)
        str = str.ToUpper
        If str <> "TRUE" And str <> "FALSE" Then
            Throw New Exception("'TRUE' or 'FALSE' expected")
        End If
        Me.mSpsValues.Add(str)

        ' Holen den 4. Parameterwert : PATH
        str = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        ' The reference word runs up to '=', which is then skipped; spaces before '=' become part
        ' of the word and fail the check.
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
            str = str & aRow(i)
        Next
        If str <> "START" And str <> "END" And str <> "PATH" Then
            Throw New Exception("'START=' or 'END=' or 'PATH=' expected")
        End If
        i = i + 1
        Me.mSpsValues.Add(str)

        ' The value after '=' goes through parseInteger with -2000 and 2000 and must be followed
        ' by the unit 'mm'.
        str = getNumPara(i, aRow)
        parseInteger(str, -2000, 2000)
        Me.mSpsValues.Add(str)

        str = getNextPara(i, aRow)
        If str <> "mm" Then Throw New Exception("'mm' expected")

        ' Delay
        i = aRow.IndexOf("Delay=")
        If i = -1 Then
            Throw New Exception("'Delay=' expected")
        Else
            i = i + 6
        End If

        ' The delay goes through parseInteger with -1000 and 1000 and must be followed by the unit
        ' 'ms'.
        str = getNumPara(i, aRow)
        parseInteger(str, -1000, 1000)
        Me.mSpsValues.Add(str)
        str = getNextPara(i, aRow)
        If str <> "ms" Then Throw New Exception("'ms' expected")
        Return True
    End Function
#End Region
End Class
