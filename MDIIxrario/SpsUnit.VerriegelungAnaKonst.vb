' Parses single text rows describing wait-time, interlock (VERR ... EIN) and analog output (KONST,
' VPROP) instructions, checks their keywords and number ranges, and rebuilds them as a FOLD header
' line plus VW(...) call rows on mSrcUnit. Each handler first runs a get...Paras parser that
' clears and refills the shared list mSpsParas, then calls create... builders that read that list
' by fixed index, so a builder must never run before its parser. Any input error is reported by
' throwing an exception, leaving mSpsParas partly filled and mSrcUnit unchanged for that call.
Imports MDIIxrario.Globals

Partial Public Class SpsUnit

    Public Function handleWarteZeit3Sps(ByVal aRow As String) As Boolean
        ' Archive types above 32 are rejected before anything is parsed, so mSrcUnit is left
        ' untouched.
        If CInt(mArchivType) > 32 Then Throw New Exception(MyLocals.SUWarte3ZeitExp)
        ' Nummerierung abspalten, wenn vorhanden
        Dim i As Integer
        Dim aSts As String
        ' Leading numbering characters are skipped; if the whole row is numbering, i ends at
        ' aRow.Length and Substring returns an empty string.
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        aSts = aRow.Substring(i)
        getWarteZeit3Paras(aSts)
        Dim aViewPart As String = createWarteZeit3ViewPart()
        ' The same view text is written twice into the header, once after FOLD and once as
        ' parameter 2 of the %P block.
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + aViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VWTASG %P 2:" + aViewPart + ",3:WTASG"
        Return createWarteZeit3TrigRows()
    End Function

    ''' <summary>
    ''' Fills mSpsParas as 0 "VERR", 1 interlock number, 2 name, 3 "EIN", 4 "E", 5 input address, 6
    ''' "A", 7 output address, 8 priority; the fixed skips of 5, 11 and 6 characters match the
    ''' literal texts "VERR.", " Warte bis " and " dann " that createVerriegelungEinViewPart writes,
    ''' so the parser reads back that format.
    ''' </summary>
    Function getVerriegelungEinParas(ByVal aRow As String) As Boolean

        mSpsParas.Clear()
        mSpsParas.Add("VERR")
        Dim aWord As String
        Dim i As Integer
        For i = 5 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        ' Only one character is taken as the number, so it must be a single digit from 1 to 8; any
        ' further digits are skipped by the search for ':' that follows.
        aWord = aRow(i)
        aWord = parseInteger(aWord, 1, 8)
        mSpsParas.Add(aWord)
        aWord = ""
        For i = i + 1 To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            ' The name ends at the first space or colon and may be empty if ':' is followed
            ' directly by another ':'.
            If " :".Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        mSpsParas.Add(aWord)
        aWord = ""
        For i = i To aRow.Length - 1
            If gZeichen.Contains(aRow(i)) Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        If aWord <> "EIN" Then Throw New Exception(MyLocals.SUVerEinExp)
        mSpsParas.Add(aWord)

        ' After the EIN word the skipped 11 characters are not checked; if the row ends before
        ' this position, the index access throws.
        i = i + 11
        If Not "eE".Contains(aRow(i)) Then Throw New Exception(MyLocals.SUEPara)
        mSpsParas.Add("E")
        i = i + 1
        aWord = ""
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        ' The upper limit of the address comes from LogicLimits(2), so the allowed input range
        ' depends on that shared table.
        aWord = parseInteger(aWord, 1, LogicLimits(2))
        mSpsParas.Add(aWord) ' Zieladresse

        ' Six characters after the last input digit must be 'A' or 'a'; the text in between is not
        ' checked.
        i = i + 6
        If Not "aA".Contains(aRow(i)) Then Throw New Exception(MyLocals.SUAPara)
        mSpsParas.Add("A")

        i = i + 1
        aWord = ""
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        aWord = parseInteger(aWord, 1, LogicLimits(3))
        mSpsParas.Add(aWord) ' Quelladresse

        For i = i To aRow.Length - 1
            If gZeichen.Contains(aRow(i)) Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        ' AUS is only checked, not stored, because it is fixed in the generated call.
        If aWord <> "AUS" Then Throw New Exception(MyLocals.SUAusPrio)
        aWord = ""
        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow(i)) Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        ' Only priority 1 or 2 is accepted; "12" or "02" are read as one digit run and rejected.
        If aWord = "1" Or aWord = "2" Then
            mSpsParas.Add(aWord)
        Else
            Throw New Exception(MyLocals.SU12)
        End If
        ' Whatever remains after the priority may be spaces only.
        unerwarteteZeichen(i, aRow)
        Return True
    End Function

    ''' <summary>
    ''' Example: number 3, input 12, output 7, priority 2 gives "VW (#VERR_EIN, TRUE, 3, 12, 7, 2)";
    ''' entry 3 is always "EIN" because the parser rejects anything else.
    ''' </summary>
    Function createVerriegelungEinParaRow() As SrcUnit
        Dim aRow As String = "         VW (#VERR_"
        aRow += mSpsParas(3) + ", TRUE, "
        aRow += mSpsParas(1) + ", "
        aRow += mSpsParas(5) + ", "
        aRow += mSpsParas(7) + ", "
        aRow += mSpsParas(8) + ")"
        Return New SrcUnit(aRow)
    End Function

    Function createVerriegelungEinViewPart() As String
        ' Example: "VERR. 3 : Tor : EIN Warte bis E12 dann A7= AUS Prio: 2", the text that
        ' getVerriegelungEinParas can read back.
        Dim aViewPart As String = "VERR. " + mSpsParas(1) + " : " + mSpsParas(2) + " : " + mSpsParas(3) + " Warte bis " + mSpsParas(4) + mSpsParas(5) + " dann " + mSpsParas(6) + mSpsParas(7) + "= AUS Prio: " + mSpsParas(8)
        Return aViewPart
    End Function

    Function handleVerriegelungSps() As Boolean
        ' The parsed values stay in mSpsParas; the Boolean result of the parser is not used.
        getVerriegelungEinParas(getBackParaBlock)
        Return True
    End Function

    Function handleVerriegelungSpsS(ByVal aRow As String) As Boolean
        getVerriegelungEinParas(aRow)
        Dim aViewPart As String = createVerriegelungEinViewPart()
        ' The S and M variants differ only in indentation (six or three spaces) and the %{SE} or
        ' %{E} marker, and both replace all child units with the one VW row.
        mSrcUnit.mStartLine = "      ;FOLD " + aViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:" + aViewPart + ", 3: VERR"
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.Add(createVerriegelungEinParaRow)
        Return True
    End Function

    Function handleVerriegelungSpsM(ByVal aRow As String) As Boolean
        getVerriegelungEinParas(aRow)
        Dim aViewPart As String = createVerriegelungEinViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + aViewPart + " ;%{E}%MKUKATPVW %CVW_SPS %VVERR %P 2:" + aViewPart + ", 3: VERR"
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.Add(createVerriegelungEinParaRow)
        Return True
    End Function

    Function handleVerriegelungSps(ByVal aRow As String) As Boolean
        getVerriegelungEinParas(aRow)
        Dim aViewPart As String = createVerriegelungEinViewPart()
        ' Unlike the S and M variants, only the header line is set; mSrcUnit.mSrcUnits keeps
        ' whatever it held before.
        mSrcUnit.mStartLine = "      ;FOLD " + aViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:" + aViewPart + ",3:VERR"
        Return True
    End Function

    ''' <summary>
    ''' The analog number and the logic condition are read by getAnaPara and getLogicPara; this
    ''' method only locates '(', '=' and the KONST: value and checks the unit.
    ''' </summary>
    Public Function getAnaKonstParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer = 0
        getAnaPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "(" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        getLogicPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        Dim aWord As String = ""
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
            aWord += aRow(i)
        Next
        ' This comparison is case-sensitive, unlike the VPROP and OFFS checks, which upper-case
        ' the word first; KONST is not stored in mSpsParas.
        If aWord <> "KONST" Then Throw New Exception("KONST erwartet")
        i = i + 1
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "[" Then Exit For
            aWord += aRow(i)
        Next
        ' The value is everything between "KONST:" and '[', spaces included, and is handed to
        ' getAnaParas unchanged.
        getAnaParas(aWord)
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aWord += aRow(i)
        Next
        ' The unit must follow without a space break, so "[ mV]" or "[mv]" fails here.
        If aWord <> "[mV]" Then Throw New Exception(MyLocals.SUmVExp)
        unerwarteteZeichen(i, aRow)
        Return True
    End Function

    ''' <summary>
    ''' i is passed ByVal, so the scan does not move the caller's position; an index at or past the
    ''' end passes without error.
    ''' </summary>
    Public Sub unerwarteteZeichen(ByVal i As Integer, ByVal aRow As String)
        Dim reStr As String = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                reStr += aRow(i)
            End If
        Next
        If reStr <> "" Then Throw New Exception(MyLocals.SUUnexpChar)
    End Sub

    Function createAnaKonstTrigRow() As Boolean
        mSrcUnit.mTrigRows.Clear()
        ' Both helpers receive the same variable i starting at entry 2, the first entry after the
        ' analog number in entry 1.
        Dim aRow As String = mGap1 + "VW(#ANAOUT,"
        Dim i As Integer = 2
        aRow += getLogicTrigPart(i)
        aRow += ",1," + mSpsParas(1) + ","
        aRow += createAnalogTrigPart(i)
        ' Example shape: gap, then "VW(#ANAOUT," logic part ",1," analog number "," analog part
        ' ",0)".
        aRow += ",0)"
        Dim aSrcUnit As New SrcUnit(aRow)
        mSrcUnit.mTrigRows.Add(aSrcUnit)
        Return True
    End Function

    Function createAnaKonstViewPart() As String
        Dim reStr As String = "ana"
        reStr += mSpsParas(1) + " ( "
        reStr += mSpsParas(2) + mSpsParas(3)
        Dim i As Integer = 4
        ' A "!" in entry 2 means the logic part uses one more entry, so the analog value starts at
        ' entry 5 instead of 4.
        If mSpsParas(2) = "!" Then
            reStr += mSpsParas(i)
            i += 1
        End If
        reStr += " ) = KONST: "
        reStr += getAnaViewPart(i, 0) + "[mV]"
        Return reStr
    End Function

    Function handleAnaKonstSpsS(ByVal aRow As String) As Boolean
        getAnaKonstParas(aRow)
        Dim aViewPart As String = createAnaKonstViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + aViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VANAKONST %P 2:" + aViewPart + ", 3: ANAKONST"
        createAnaKonstTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        ' The trigger row list is copied into the child units, so both lists hold the same SrcUnit
        ' row.
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    Function handleAnaKonstSpsM(ByVal aRow As String) As Boolean
        getAnaKonstParas(aRow)
        Dim aViewPart As String = createAnaKonstViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + aViewPart + " ;%{E}%MKUKATPVW %CVW_SPS %VANAKONST %P 2:" + aViewPart + ", 3: ANAKONST"
        createAnaKonstTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    Function handleAnaKonstSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        ' Numbering characters at the start are dropped and the rest is trimmed before parsing, so
        ' leading spaces after the number are also allowed.
        Dim aSts As String = aRow.Substring(i)
        getAnaKonstParas(aSts.Trim)
        Dim aViewPart As String = createAnaKonstViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + aViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VANAKONST %P 2:" + aViewPart + ",3:ANAKONST"
        ' The trigger row is only left in mTrigRows here; mSrcUnits is not changed.
        Return createAnaKonstTrigRow()
    End Function

    ''' <summary>
    ''' Stores the markers "VPROP", "[mm/Sek]" and "OFFS" in mSpsParas, so they sit on either side
    ''' of anything getAnaParas appends for the speed and offset values.
    ''' </summary>
    Public Function getAnaVpropParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer = 0
        getAnaPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "(" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        getLogicPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        Dim aWord As String = ""
        For i = i To aRow.Length - 1
            ' The keyword is the run of gZeichen characters after '=', upper-cased, so "vprop" is
            ' accepted.
            If Not gZeichen.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        If aWord <> "VPROP" Then Throw New Exception("VPROP erwartet")
        mSpsParas.Add(aWord)
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
        Next
        i = i + 1
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "[" Then Exit For
            aWord += aRow(i)
        Next
        getAnaParas(aWord)
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aWord += aRow(i)
        Next
        ' Unlike [mV], the speed unit is compared without trimming and case-sensitively.
        If aWord <> "[mm/Sek]" Then Throw New Exception("'[mm/Sek]' erwartet")
        mSpsParas.Add(aWord)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        If aWord <> "OFFS" Then Throw New Exception("OFFS erwartet")
        mSpsParas.Add(aWord)
        i = i + 1
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "[" Then Exit For
            aWord += aRow(i)
        Next
        getAnaParas(aWord)
        aWord = ""
        ' Everything after the offset value is taken, and after Trim it must be exactly "[mV]", so
        ' trailing spaces are accepted and no unerwarteteZeichen call is needed.
        For i = i To aRow.Length - 1
            aWord += aRow(i)
        Next
        aWord = aWord.Trim
        If aWord <> "[mV]" Then Throw New Exception("[mV] erwartet")
        Return True
    End Function

    ''' <summary>
    ''' Follows getAnaVpropParas up to the offset, then additionally stores "[mV]" and "DELAY" and
    ''' requires a delay value in milliseconds.
    ''' </summary>
    Public Function getAnaVpropDelayParas(ByVal aRow As String) As Boolean
        ' analog Eingang -> analog Ausgang + DELAY
        mSpsParas.Clear()
        Dim i As Integer = 0
        getAnaPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "(" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        getLogicPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
        Next
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        Dim aWord As String = ""
        For i = i To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        If aWord <> "VPROP" Then Throw New Exception("VPROP erwartet")
        mSpsParas.Add(aWord)
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
        Next
        i = i + 1
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "[" Then Exit For
            aWord += aRow(i)
        Next
        getAnaParas(aWord)
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aWord += aRow(i)
        Next
        If aWord <> "[mm/Sek]" Then Throw New Exception("'[mm/Sek]' erwartet")
        mSpsParas.Add(aWord)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.ToUpper
        If aWord <> "OFFS" Then Throw New Exception("OFFS erwartet")
        mSpsParas.Add(aWord)
        i = i + 1
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "[" Then Exit For
            aWord += aRow(i)
        Next
        getAnaParas(aWord)
        aWord = ""
        ' Here [mV] ends at the next space, so the DELAY part may follow on the same row.
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            aWord += aRow(i)
        Next
        aWord = aWord.Trim
        If aWord <> "[mV]" Then Throw New Exception("[mV] erwartet")
        mSpsParas.Add(aWord)
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        aWord = ""
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
            aWord += aRow(i)
        Next
        ' The word before ':' is trimmed, so spaces between DELAY and the colon are allowed; a
        ' missing DELAY part throws instead of being optional.
        aWord = aWord.ToUpper.Trim
        If aWord = "DELAY" Then
            mSpsParas.Add(aWord)
            i = i + 1
            For i = i To aRow.Length - 1
                If aRow(i) <> " " Then Exit For
            Next
            aWord = ""
            For i = i To aRow.Length - 1
                If aRow(i) = "[" Then Exit For
                aWord += aRow(i)
            Next
            getAnaParas(aWord)
            aWord = ""
            ' The rest of the row after the delay value must be exactly "[ms]" once trimmed; this
            ' unit is checked but not stored.
            For i = i To aRow.Length - 1
                aWord += aRow(i)
            Next
            aWord = aWord.Trim
            If aWord <> "[ms]" Then Throw New Exception("'[ms] erwartet")
        Else
            Throw New Exception("'DELAY:' erwartet")
        End If
        Return True
    End Function

End Class
