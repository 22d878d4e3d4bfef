' Turns several kinds of SPS statement text into generated controller source: comparison and
' position flags, pulses, FB ONL, WARTE ONL and timed waits. Each kind follows one pipeline: a
' get…Paras method parses the text into the shared positional list mSpsParas, a create…ViewPart
' method rebuilds a display string from that list, the handler wraps it into mSrcUnit.mStartLine,
' and a create…TrigRows method fills mSrcUnit.mTrigRows. The view and trigger builders read
' mSpsParas by fixed indices, so the matching parser must run first. Handlers ending in S and M
' copy the trigger rows into mSrcUnit.mSrcUnits; the unsuffixed ones first skip leading numbering
' characters and return the trigger builder's result.
Partial Public Class SpsUnit
    ''' <summary>
    ''' Expects mSpsParas in position-flag layout from getPosFlagParas, reading indices 1 to 6. It
    ''' ends with " [o]", which is the only difference from createVergleichViewPart.
    ''' </summary>
    Public Function createPosFlagViewPart() As String
        Dim s As String
        ' Index 1 follows the letter F directly and index 3 is appended with no spaces around it,
        ' so mSpsParas(2) and (3) read as one token.
        s = "F" & mSpsParas(1) & " = "
        s &= mSpsParas(2) ' Name
        s &= mSpsParas(3) '=
        s &= " "
        s &= mSpsParas(4) ' Richtungszeichen:<,>,<>
        s &= " "
        s &= mSpsParas(5) ' Position 1
        s &= mSpsParas(6) ' Position 2
        s &= " [o]"
        Return s
    End Function
    ''' <summary>
    ''' Same layout and concatenation as createPosFlagViewPart, but the result has no " [o]" suffix.
    ''' </summary>
    Public Function createVergleichViewPart() As String
        Dim s As String
        s = "F" & mSpsParas(1) & " = "
        s &= mSpsParas(2) ' Name
        s &= mSpsParas(3) '=
        s &= " "
        s &= mSpsParas(4) ' Richtungszeichen: <,> (,<>)
        s &= " "
        s &= mSpsParas(5) ' Grenzflag 1
        s &= mSpsParas(6) ' Grenzflag 2
        Return s
    End Function
    ''' <summary>
    ''' S variant: six-space indent and the {SE} marker. The same view text appears twice in the
    ''' fold line, once as the label and once after "%P 2:".
    ''' </summary>
    Public Function handleVergleichSpsS(aRow As String) As Boolean
        Dim s As String
        getVergleichParas(aRow)
        s = createVergleichViewPart()
        ' A "!" in slot 4 selects the BOASG tag; any other direction sign selects BOCMP.
        If mSpsParas(4) = "!" Then
            mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & s & ", 3: BOASG"
        Else
            mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOCMP %P 2:" & s & ", 3: BOCMP"
        End If
        createVergleichTrigRows()
        ' mSrcUnits is cleared before the trigger rows are added, so it holds only this
        ' statement's rows afterwards.
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' M variant of the position-flag handler: three-space indent and the {E} marker. It always
    ''' writes the POSCMP tag, whatever direction sign was parsed.
    ''' </summary>
    Public Function handlePositionsFlagM(aRow As String) As Boolean
        Dim s As String
        getPosFlagParas(aRow)
        s = createPosFlagViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & s & ";%{E}%MKUKATPVW %CVW_SPS %VPOSCMP %P 2:" & s & ",3: POSCMP"
        createPosFlagTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handlePositionsFlag(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim para As String
        ' Stops at the first character not in nummerierungsZeichen. If every character is one, the
        ' loop ends with i = aRow.Length and Substring yields an empty block.
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then
                Exit For
            End If
        Next
        para = aRow.Substring(i)
        getPosFlagParas(para)
        Dim s As String = createPosFlagViewPart()
        ' Unlike the S and M handlers, this one prefixes the fold with mGap0 and "1: " and leaves
        ' mSrcUnits alone. The caller receives createPosFlagTrigRows' result.
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & s & ";%{E}%MKUKATPVW %CVW_SPS %VPOSCMP %P 2:" & s & ",3: POSCMP"
        Return createPosFlagTrigRows()
    End Function
    Public Function handleVergleichSpsM(aRow As String) As Boolean
        Dim s As String
        getVergleichParas(aRow)
        s = createVergleichViewPart()
        If mSpsParas(4) = "!" Then
            mSrcUnit.mStartLine = "   ;FOLD " & s & " ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & s & ", 3: BOASG"
        Else
            mSrcUnit.mStartLine = "   ;FOLD " & s & " ;%{E}%MKUKATPVW %CVW_SPS %VBOCMP %P 2:" & s & ", 3: BOCMP"
        End If
        createVergleichTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Unsuffixed comparison handler: it strips the numbering prefix as handlePositionsFlag does,
    ''' then picks BOASG or BOCMP from slot 4.
    ''' </summary>
    Public Function handleVergleichSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim para As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then
                Exit For
            End If
        Next
        para = aRow.Substring(i)
        getVergleichParas(para)
        Dim s As String = createVergleichViewPart()
        If mSpsParas(4) = "!" Then
            mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & s & ",3:BOASG"
        Else
            mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOCMP %P 2:" & s & ",3:BOCMP"
        End If
        Return createVergleichTrigRows()
    End Function
    ''' <summary>
    ''' Fills mSpsParas as "Puls", "A", pulse number, the level entries added by getLogicPara, then
    ''' time. createPulsViewPart reads the time from the last slot.
    ''' </summary>
    Public Function getPulsParas(ByVal aParaBlock As String) As Boolean
        Dim i As Integer
        Dim s As String
        mSpsParas.Clear()
        mSpsParas.Add("Puls")
        mSpsParas.Add("A")
        '2. Parameter => Puls Nummer
        s = ""
        ' The first loop jumps to the first digit and the second collects the run of digits. The
        ' second loop starts at the current i, so both advance a single cursor.
        For i = 0 To aParaBlock.Length - 1
            If ziffern.Contains(aParaBlock(i)) Then Exit For
        Next
        For i = i To aParaBlock.Length - 1
            If Not ziffern.Contains(aParaBlock(i)) Then Exit For
            s &= aParaBlock(i)
        Next
        ' The pulse number is bounded by parseInteger between 1 and LogicLimits(3).
        s = parseInteger(s, 1, LogicLimits(3))
        mSpsParas.Add(s)
        '3. Para => Pegel

        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = ":" Then Exit For
        Next
        ' Steps past the colon. If none was found, i already equals the length, so the following
        ' loops do not run and the later checks see empty text.
        i += 1
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next
        ' The level is parsed from the first non-space character after "Pegel:". The time search
        ' afterwards continues from i.
        getLogicPara(i, aParaBlock)
        '4. Para => Zeit
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = ":" Then Exit For
        Next
        i += 1
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next
        s = ""
        For i = i To aParaBlock.Length - 1
            If Not ziffern.Contains(aParaBlock(i)) Then Exit For
            s &= aParaBlock(i)
        Next
        ' The time is in tenths of a second, bounded 1 to 300, so at most 30 seconds.
        s = parseInteger(s, 1, 300) '0.1 sek
        mSpsParas.Add(s)
        '5. Para => [1/10Sek]
        For i = i To aParaBlock.Length - 1
            ' After the digits, leading spaces are skipped. The next space-delimited token must be
            ' exactly "[1/10Sek]", case included, or SU10sExp is thrown.
            If aParaBlock(i) <> " " Then Exit For
        Next
        s = ""
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = " " Then Exit For
            s &= aParaBlock(i)
        Next
        If s <> "[1/10Sek]" Then Throw New Exception(SU10sExp)
        ' unerwarteteZeichen is given the position after the unit token, so it sees whatever text
        ' follows it.
        Call unerwarteteZeichen(i, aParaBlock)
        Return True
    End Function
    ''' <summary>
    ''' Builds the single VW(#VW_PULSE, …) row. In order, the arguments are: TRUE, the 1-based logic
    ''' type index, the logic number (0 if blank), the time, the pulse number, and TRUE or FALSE
    ''' depending on negation.
    ''' </summary>
    Public Function createPulsTrigRows() As Boolean
        Dim s As String
        Dim i As Integer
        Dim t As Integer
        Dim onOffString As String
        Dim tr As SrcUnit
        mSrcUnit.mTrigRows.Clear()
        s = mGap1 & "VW(#VW_PULSE, TRUE, "
        ' A "!" in slot 3 means negated. The logic type then sits one slot later, and the final
        ' argument becomes FALSE.
        If mSpsParas(3) = "!" Then
            onOffString = "FALSE"
            i = 4
        Else
            onOffString = "TRUE"
            i = 3
        End If
        ' If no entry of LogicTypes matches, t ends at LogicTypes.Length, so Length + 1 is
        ' written.
        For t = 0 To LogicTypes.Length - 1
            If mSpsParas(i) = LogicTypes(t) Then Exit For
        Next
        ' Example: with slots Puls, A, 5, X, 7, 20 and X = LogicTypes(1), this produces
        ' "VW(#VW_PULSE, TRUE, 2, 7, 20, 5, TRUE)".
        s &= (t + 1) & ", "
        i += 1
        If mSpsParas(i) = "" Then
            s &= "0, "
        Else
            s &= mSpsParas(i) & ", "
        End If
        i += 1
        s &= mSpsParas(i) & ", "
        s &= mSpsParas(2) & ", "
        s &= onOffString & ")"
        tr = New SrcUnit(s)
        mSrcUnit.mTrigRows.Add(tr)
        Return True
    End Function
    Public Function createPulsViewPart() As String
        Dim s As String
        s = "Puls A"
        s &= mSpsParas(2)
        s &= " = Pegel:"
        ' Only the word levels AUS and EIN get a space after "Pegel:". Symbols such as "!" are
        ' placed directly after the colon.
        If mSpsParas(3) = "AUS" Or mSpsParas(3) = "EIN" Then
            s &= " "
        End If
        s &= mSpsParas(3)
        s &= mSpsParas(4)
        ' When negated, slots 3 to 5 hold "!", the type and the number, so one more slot is shown.
        If mSpsParas(3) = "!" Then
            s &= mSpsParas(5)
        End If
        s &= " Zeit:"
        s &= mSpsParas(mSpsParas.Count - 1)
        s &= " [1/10Sek]"
        Return s
    End Function
    Public Function handlePulsSpsS(aRow As String) As Boolean
        Dim s As String
        getPulsParas(aRow)
        s = createPulsViewPart()
        ' Pulse S and M handlers match the comparison handlers, differing only in indent, marker
        ' and the PULS tag.
        mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VPULS %P 2:" & s & ", 3: PULS"
        createPulsTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handlePulsSpsM(aRow As String) As Boolean
        Dim s As String
        getPulsParas(aRow)
        s = createPulsViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & s & " ;%{E}%MKUKATPVW %CVW_SPS %VPULS %P 2:" & s & ", 3: PULS"
        createPulsTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handlePulsSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim para As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then
                Exit For
            End If
        Next
        para = aRow.Substring(i)
        getPulsParas(para)
        Dim s As String = createPulsViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VPULS %P 2:" & s & ",3:PULS"
        Return createPulsTrigRows()
    End Function
    ''' <summary>
    ''' Logic parameters are taken from after the first "=" found from index 5 onward. Slots 0 and 1
    ''' hold the fixed words FB and ONL, so the logic entries start at index 2.
    ''' </summary>
    Public Function getFbOnlParas(ByVal aRow As String) As Boolean
        Dim i As Integer
        mSpsParas.Clear()
        mSpsParas.Add("FB")
        mSpsParas.Add("ONL")
        For i = 5 To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
        Next
        getLogicParas(aRow.Substring(i + 1))
        Return True
    End Function
    ''' <summary>
    ''' The rows depend on mArchivType. Older archive types write $CYCFLAG[30], gated by
    ''' $CYCFLAG[31], plus a $CYC_DEF30 text line. Newer ones write a single row using flags 254 and
    ''' 255.
    ''' </summary>
    Public Function createFbOnlParaLines() As List(Of SrcUnitBase)
        Dim s As String
        Dim h As String
        Dim k As Integer
        Dim res As New List(Of SrcUnitBase)
        s = ""
        If mArchivType < Globals.ArchivTypes.zwanzigsechzigzwei Then
            s = "         TRIGGER WHEN DISTANCE=0 DELAY=0 DO $CYCFLAG[30]=("
            s &= getLogicTrigPart(2)
            ' The timer term ORs the condition with $TIMER[mCycTimer] being negative. This row
            ' starts with nine spaces, but the $CYC_DEF30 row has no indent.
            s &= ") AND $CYCFLAG[31] OR ($TIMER[" & mCycTimer & "]<0)"
            res.Add(New SrcUnit(s))
            k = 2
            h = getLogicViewPart(k)
            s = "TRIGGER WHEN DISTANCE=0 DELAY=0 DO $CYC_DEF30[]=" & Chr(34) & h & Chr(34)
            res.Add(New SrcUnit(s))
        Else
            s = "         TRIGGER WHEN DISTANCE=0 DELAY=0 DO $CYCFLAG[254]=("
            s &= getLogicTrigPart(2)
            s &= ") AND $CYCFLAG[255] OR ($TIMER[" & mCycTimer & "]<0)"
            res.Add(New SrcUnit(s))
        End If
        Return res
    End Function
    Public Function createFbOnlViewPart() As String
        Dim s As String
        s = "FB ONL = "
        s &= getLogicViewPart(2)
        Return s
    End Function
    Public Function handleFbOnlSps() As Boolean
        Return getFbOnlParas(getBackParaBlock())
    End Function
    ''' <summary>
    ''' This overload sets only the fold line and produces no trigger rows. The parameterless
    ''' overload instead re-parses from getBackParaBlock().
    ''' </summary>
    Public Function handleFbOnlSps(ByVal aRow As String) As Boolean
        Dim s As String
        getFbOnlParas(aRow)
        s = createFbOnlViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VFB %P 2:" & s & ",3:FB"
        Return True
    End Function
    Public Function getWarteOnlParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("WARTE")
        mSpsParas.Add("ONL")
        ' The logic expression is assumed to start at index 9 of the row. Slots 0 and 1 hold WARTE
        ' and ONL, so logic entries start at 2.
        getLogicParas(aRow.Substring(9))
        Return True
    End Function
    Public Function createWarteOnlParaLines() As List(Of SrcUnitBase)
        Dim res As New List(Of SrcUnitBase)
        Dim s As String = "         $LOOP_MSG[]="
        ' The loop message is the parameter block from index 10 onward, written between double
        ' quotes.
        s &= Chr(34) & getBackParaBlock.Substring(10) & Chr(34)
        Dim tr As New SrcUnit(s)
        res.Add(tr)
        tr = New SrcUnit("         $LOOP_CONT=TRUE")
        res.Add(tr)
        tr = New SrcUnit("         CONTINUE")
        res.Add(tr)
        s = "         WAIT FOR ("
        s &= getLogicTrigPart(2)
        ' The wait also ends once $LOOP_CONT is false while $MODE_OP is not #EX. The message set
        ' before the wait is blanked by the final row.
        s &= ") OR (NOT $LOOP_CONT AND ($MODE_OP<>#EX))"
        tr = New SrcUnit(s)
        res.Add(tr)
        tr = New SrcUnit("         $LOOP_MSG[]=" & Chr(34) & "                                                                                                                                " & Chr(34))
        res.Add(tr)
        Return res
    End Function
    Public Function createWarteOnlViewPart() As String
        Dim s As String
        s = "WARTE ONL "
        s &= getLogicViewPart(2)
        Return s
    End Function
    Public Function handleWarteOnlSps() As Boolean
        Return getWarteOnlParas(getBackParaBlock())
    End Function
    Public Function handleWarteOnlSps(ByRef aRow As String) As Boolean
        Dim i As Integer
        Dim para As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then
                Exit For
            End If
        Next
        para = aRow.Substring(i)
        getWarteOnlParas(para)
        Dim viewPart As String = createWarteOnlViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:" & viewPart & ",3:WBOASG"
        ' After setting the fold line, the result comes from the parameterless overload. That
        ' overload parses getBackParaBlock() again into mSpsParas, replacing what was just parsed
        ' from aRow.
        Return handleWarteOnlSps()
    End Function
    ''' <summary>
    ''' Resulting layout: WARTE, an optional "!", "(", the logic entries, ")", ZEIT, then the analog
    ''' entries. createWarteZeitTrigRows and createWarteZeitViewPart locate fields by this layout.
    ''' </summary>
    Public Function getWarteZeitParas(ByVal paraBlock As String) As Boolean
        Dim i As Integer
        Dim zeitPos As Integer
        Dim klStart As Integer
        Dim klEnde As Integer
        Dim s As String

        mSpsParas.Clear()
        mSpsParas.Add("WARTE")

        ' zeitPos is the first "zeit" in any letter case, so that word must not occur earlier, for
        ' example inside the bracketed flags.
        zeitPos = paraBlock.ToLower.IndexOf("zeit")
        If zeitPos = -1 Then
            Throw New Exception(SUBinNumExp)
        End If
        '1.Para => !/(
        For i = 5 To paraBlock.Length - 1
            If paraBlock(i) <> " " Then Exit For
        Next
        ' After WARTE, the first non-space character must be "!" or "(". After "!", more spaces
        ' may follow, but an opening bracket must then come.
        If paraBlock(i) <> "!" And paraBlock(i) <> "(" Then Throw New Exception(SUAusrKlExp)
        If paraBlock(i) = "!" Then
            mSpsParas.Add("!")
            i += 1
            For i = i To paraBlock.Length - 1
                If paraBlock(i) <> " " Then Exit For
            Next
            If paraBlock(i) <> "(" Then Throw New Exception(SUKlExp)
            i += 1
        ElseIf paraBlock(i) <> "(" Then
            Throw New Exception(SUKlExp)
        End If
        mSpsParas.Add("(")
        'Klammer oeffnen
        klStart = paraBlock.IndexOf("(")
        klEnde = paraBlock.LastIndexOf(")")
        '2.Para => Flaggen mit |, & und !
        '3.Para => ")" ? Es wird angenommen es gibt die schliessende Klammer
        getLogicParas(paraBlock.Substring(klStart + 1, klEnde - klStart - 1))
        mSpsParas.Add(")")
        '4.Para => ZEIT
        s = ""
        ' Reads the run of gZeichen characters from zeitPos. For example, if gZeichen stops at the
        ' space in "ZEIT 50 [1/10Sek]", s becomes "ZEIT" and " 50 " goes to getAnaParas.
        For i = zeitPos To paraBlock.Length - 1
            If Not gZeichen.Contains(paraBlock(i)) Then Exit For
            s &= paraBlock(i)
        Next
        s = s.ToUpper
        If s = "ZEIT" Then
            mSpsParas.Add(s)
        Else
            Throw New Exception(SUZeitExp)
        End If
        '5. => Analoger Ausdruck muss gefunden werden
        s = ""
        For i = i To paraBlock.Length - 1
            If paraBlock(i) = "[" Then Exit For
            s &= paraBlock(i)
        Next
        getAnaParas(s)

        '6.Para => [1/10Sek] !! Achtung Space davor !!!
        s = ""
        For i = i To paraBlock.Length - 1
            If paraBlock(i) = " " Then Exit For
            s &= paraBlock(i)
        Next
        ' The unit must follow "[" directly up to the next space and match exactly.
        If s <> "[1/10Sek]" Then Throw New Exception(SU10sExp)
        Call unerwarteteZeichen(i, paraBlock)
        Return True
    End Function
    ''' <summary>
    ''' Writes four rows: the "Wartezeit..." message, $LOOP_CONT=TRUE, one WAIT FOR row combining
    ''' condition, time limit and loop exit, then a row blanking the message.
    ''' </summary>
    Public Function createWarteZeitTrigRows() As Boolean
        Dim tr As SrcUnit
        Dim s As String
        Dim i As Integer
        Dim nichtZuEnde As Boolean
        Dim zustand As String
        Dim anzKlammerBefTA As Integer
        Dim saveIdx As Integer

        mSrcUnit.mTrigRows.Clear()
        tr = New SrcUnit(mGap1 & "$LOOP_MSG[]=" & Chr(34) & "Wartezeit..." & Chr(34))
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "$LOOP_CONT=TRUE")
        mSrcUnit.mTrigRows.Add(tr)

        '1.Trigger_Row als String aufbauen!
        s = mGap1 & "WAIT FOR ("
        ' The logic entries start at 2 after "(", or at 3 when slot 1 is "!" and slot 2 is "(".
        i = 2
        If mSpsParas(1) = "!" Then
            i = 3
        End If 'beginnt Solge mit 2.Para in ParaLine
        '2. Para => Flaggen mit |, & und !
        '3.Para => ")" ? Es wird angenommen es gibt die schliessende Klammer
        nichtZuEnde = False
        saveIdx = i
        zustand = getLogicTrigPart(i)
        ' A trailing ")" from the logic part is dropped. The surrounding brackets come from this
        ' row's own text.
        If zustand.EndsWith(")") Then
            zustand = zustand.Substring(0, zustand.Length - 1)
        End If
        ' This measures how far i moved past saveIdx during getLogicTrigPart, minus one. It is
        ' what the bracket test below compares with 4.
        anzKlammerBefTA = i - saveIdx - 1
        ' Without "!", a constant condition is inverted, so TRUE is written as FALSE and FALSE as
        ' TRUE.
        If zustand = "TRUE" And mSpsParas(1) <> "!" Then
            zustand = "FALSE"
        ElseIf zustand = "FALSE" And mSpsParas(1) <> "!" Then
            zustand = "TRUE"
        ElseIf mSpsParas(1) = "(" Then 'Klammer auf wurde gefunden
            ' With no "!" and fewer than 4 steps, the condition gets a "NOT " prefix, unless slot
            ' 2 is "!", in which case a leading "NOT " is removed instead. Longer conditions are
            ' wrapped whole as NOT ( … ).
            If anzKlammerBefTA < 4 Then 'und Klammer schliesst kurz hinter TA
                If mSpsParas(2) <> "!" Then
                    s &= "NOT "
                Else
                    If zustand.StartsWith("NOT ") Then
                        zustand = zustand.Substring(4, zustand.Length - 4)
                    End If
                End If
            Else
                s &= "NOT ("
                nichtZuEnde = True
            End If
        Else 'keine Klammer vor erstem Peripherie Ausdruck
            If anzKlammerBefTA < 4 Then
                If mSpsParas(3) <> "!" Then
                    'eigentlich /(
                Else
                    'eigentlich !/(
                End If
            End If
        End If
        s &= zustand
        If nichtZuEnde Then s &= ")"

        '4.Para => Zeit
        s &= " OR TIMER_LIMIT (("
        ' Steps over the ZEIT slot to reach the analog entries.
        i += 1
        s &= createAnalogTrigPart(i)
        ' The analog time is in tenths of a second and is scaled to seconds: a value of 50 becomes
        ' (50)*0.1, which is 5 seconds in TIMER_LIMIT.
        s &= ")*0.1) OR (NOT $LOOP_CONT AND ($MODE_OP<>#EX)))"
        tr = New SrcUnit(s)
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "$LOOP_MSG[]=" & Chr(34) & "                                                                                                                                " & Chr(34))
        mSrcUnit.mTrigRows.Add(tr)
        Return True
    End Function
    Public Function createWarteZeitViewPart() As String
        Dim s As String
        Dim i As Integer
        Dim j As Integer

        s = "WARTE "
        i = 1
        ' An optional "!" moves the start by one. The increment below then skips "(" so that i
        ' points at the first logic entry.
        If mSpsParas(i) = "!" Then
            s &= "! "
            i += 1
        End If
        s &= "( "

        i += 1
        For j = i To mSpsParas.Count - 1
            If mSpsParas(j) = "ZEIT" Then Exit For
        Next
        ' ZEIT is preceded by ")", so the last logic entry is two slots before it. For WARTE, (,
        ' a, b, ), ZEIT, x: i is 2, j is 3, and the analog part is read from 6.
        j -= 2
        s &= getLogicViewPart(i, j)
        s &= " ) ZEIT "
        s &= getAnaViewPart((j + 3)) & " [1/10Sek]"
        Return s
    End Function
    Public Function handleWarteZeitSpsS(ByVal aRow As String) As Boolean
        Dim s As String

        ' Timed wait with a condition is refused for archive types below zwanzigsechzigzwei.
        If mArchivType < Globals.ArchivTypes.zwanzigsechzigzwei Then Throw New Exception(SUWarteZeit)

        getWarteZeitParas(aRow)
        s = createWarteZeitViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" & s & ", 3: WTASG"
        createWarteZeitTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handleWarteZeitSpsM(ByVal aRow As String) As Boolean
        Dim s As String
        If mArchivType < Globals.ArchivTypes.zwanzigsechzigzwei Then Throw New Exception(SUWarteZeit)

        getWarteZeitParas(aRow)
        s = createWarteZeitViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & s & " ;%{E}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" & s & ", 3: WTASG"
        createWarteZeitTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Checks the archive type before stripping the numbering prefix, so an unsupported type throws
    ''' before any parsing.
    ''' </summary>
    Public Function handleWarteZeitSps(ByVal aRow As String) As Boolean
        If mArchivType < Globals.ArchivTypes.zwanzigsechzigzwei Then Throw New Exception(SUWarteZeit)
        Dim i As Integer
        Dim para As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then
                Exit For
            End If
        Next
        para = aRow.Substring(i)
        getWarteZeitParas(para)
        Dim s As String = createWarteZeitViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" & s & ",3:WTASG"
        Return createWarteZeitTrigRows()
    End Function
    ''' <summary>
    ''' Parses the plain WARTE ZEIT form: slot 0 is "WARTE ZEIT" and the analog entries start at
    ''' slot 1.
    ''' </summary>
    Public Function getWarteZeit3Paras(ByVal paraBlock As String) As Boolean
        Dim i As Integer
        Dim s As String

        mSpsParas.Clear()
        mSpsParas.Add("WARTE ZEIT")
        'analogen Ausdruck finden
        s = ""
        ' Index 10 is just past the ten characters of "WARTE ZEIT". Everything up to "[" is passed
        ' to getAnaParas.
        For i = 10 To paraBlock.Length - 1
            If paraBlock(i) = "[" Then Exit For
            s &= paraBlock(i)
        Next
        getAnaParas(s)

        '2.Para => Strings finden bis zum Leerzeichen; Dieses muss [1/10Sek] sein
        s = ""
        ' i already points at "[", so the token collected here starts with it and must be exactly
        ' "[1/10Sek]".
        For i = i To paraBlock.Length - 1
            If paraBlock(i) = " " Then Exit For
            s &= paraBlock(i)
        Next
        If s <> "[1/10Sek]" Then Throw New Exception(SU10sExp)
        Call unerwarteteZeichen(i, paraBlock)
        Return True
    End Function
    Public Function createWarteZeit3TrigRows() As Boolean
        Dim tr As SrcUnit
        Dim s As String
        Dim i As Integer

        mSrcUnit.mTrigRows.Clear()
        tr = New SrcUnit(mGap1 & "$LOOP_MSG[]=" & Chr(34) & "Wartezeit..." & Chr(34))
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "$LOOP_CONT=TRUE")
        mSrcUnit.mTrigRows.Add(tr)

        '1.Trigger_Row als String aufbauen!
        s = mGap1 & "WAIT SEC ("
        'analogen Ausdruck erzeugen:
        i = 1
        ' The analog expression starts at slot 1. WAIT SEC receives it in tenths of a second
        ' scaled by 0.1, so 30 waits 3 seconds.
        s &= createAnalogTrigPart(i)
        s &= ")*0.1"
        tr = New SrcUnit(s)
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "$LOOP_MSG[]=" & Chr(34) & "                                                                                                                                " & Chr(34))
        mSrcUnit.mTrigRows.Add(tr)
        Return True
    End Function
    Public Function createWarteZeit3ViewPart() As String
        Dim s As String
        Dim i As Integer

        s = "WARTE ZEIT "
        i = 1
        s &= getAnaViewPart(i) & "[1/10Sek]"
        Return s
    End Function
    Public Function handleWarteZeit3SpsS(ByVal aRow As String) As Boolean
        Dim s As String
        ' This form is only accepted up to archive type zwanzigzwei. For newer types it throws
        ' SUWarte3ZeitExp.
        If mArchivType > Globals.ArchivTypes.zwanzigzwei Then Throw New Exception(SUWarte3ZeitExp)
        getWarteZeit3Paras(aRow)
        s = createWarteZeit3ViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & s & " ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" & s & ", 3: WTASG"
        createWarteZeit3TrigRows()
        ' mSrcUnits is not cleared here, unlike the other S and M handlers, so the rows are
        ' appended after any entries already present.
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handleWarteZeit3SpsM(ByVal aRow As String) As Boolean
        Dim s As String
        If mArchivType > Globals.ArchivTypes.zwanzigzwei Then Throw New Exception(SUWarte3ZeitExp)

        getWarteZeit3Paras(aRow)
        s = createWarteZeit3ViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & s & " ;%{E}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" & s & ", 3: WTASG"
        createWarteZeit3TrigRows()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
End Class
