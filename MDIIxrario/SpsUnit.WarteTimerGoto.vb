' Turns one textual SPS statement (FB, WARTE BIS, timer, REPEAT UP, UP, bin output or GOTO) into
' the KRL fold lines of mSrcUnit. Each kind follows the same order: a get...Paras method (or
' getAnaLogicAnaParas) parses the row into the shared mSpsParas list, a create...ViewPart method
' builds the display text from fixed indexes of that list, and a create...TrigRows or ...ParaLine
' method builds the KRL lines. The handle methods run these steps in that order, so the view and
' trigger builders are only valid after the parse has filled mSpsParas. The plain handle methods
' first skip leading numbering characters and use mGap0 with ";FOLD 1:", the S variants use a
' six-space fold marked %{SE}, and the M variants use a three-space fold marked %{E}. mArchivType
' picks between KRL forms by comparing ArchivTypes enum values, so the order of that enum matters.
Partial Public Class SpsUnit
    '


    Public mArchivType As Globals.ArchivTypes

    '=========================================================================================
    '=================================================================================================
    Public Function handleFbSps(ByVal aRow As String) As Boolean
        ' ix stops at the first character not in nummerierungsZeichen; if every character is in
        ' it, the loop ends with ix equal to aRow.Length and the Substring below yields an empty
        ' string rather than throwing.
        Dim ix As Integer
        For ix = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
        Next
        Dim afterPointRow As String = aRow.Substring(ix)
        getFbParas(afterPointRow)
        Dim anaViewPart As String = createFbViewPart()
        ' The view part appears twice: once as the visible fold text and once as parameter 2 of
        ' the %P list, so both must come from the same createFbViewPart call.
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VFBPSPS %P 2:" + anaViewPart + ",3:FBPSPS"
        ' The enum comparison picks the trigger builder: archive types ordered after VKRC2 use
        ' createFbTrigRows, VKRC2 and earlier use createFbTrigRows3.
        If mArchivType > Globals.ArchivTypes.VKRC2 Then
            Return createFbTrigRows()
        Else
            Return createFbTrigRows3()
        End If

    End Function
    '=======================================================================================================
    Public Function getWarteParas(ByVal aParaBlock As String) As Boolean
        ' The two fixed words take indexes 0 and 1, so the logic parameters start at index 2,
        ' which is where getLogicTrigPart(2) and getLogicViewPart(2, 0) read them.
        mSpsParas.Clear()
        mSpsParas.Add("WARTE")
        mSpsParas.Add("BIS")
        ' The first ten characters are skipped, the length of "WARTE BIS "; a block shorter than
        ' ten characters makes Substring throw ArgumentOutOfRangeException.
        Return getLogicParas(aParaBlock.Substring(10))


    End Function
    '============================================================================================================
    Public Function createWarteSpsTrigRows() As Boolean


        ' Clearing first keeps a repeated call from adding a second set of rows; the four rows
        ' below are added in a fixed order: set message, set $LOOP_CONT, wait, blank message.
        mSrcUnit.mTrigRows.Clear()



        Dim trigLine As String
        trigLine = mGap1 + "$LOOP_MSG[]="""
        ' The message text is the back parameter block after its first ten characters, placed
        ' between double quotes as it stands.
        trigLine = trigLine + getBackParaBlock.Substring(10)
        trigLine = trigLine + """"

        Dim newUnit As SrcUnit = New SrcUnit(trigLine)
        mSrcUnit.mTrigRows.Add(newUnit)
        newUnit = New SrcUnit(mGap1 + "$LOOP_CONT=TRUE")
        mSrcUnit.mTrigRows.Add(newUnit)

        trigLine = mGap1 + "WAIT FOR ("

        trigLine = trigLine + getLogicTrigPart(2)
        ' The WAIT ends when the parsed condition holds, or when $LOOP_CONT has become FALSE while
        ' $MODE_OP is not #EX.
        trigLine = trigLine + ") OR (NOT $LOOP_CONT AND ($MODE_OP<>#EX))"
        newUnit = New SrcUnit(trigLine)
        mSrcUnit.mTrigRows.Add(newUnit)
        ' The message is overwritten with a string of spaces instead of being emptied, so the text
        ' set by the first row disappears after the wait.
        newUnit = New SrcUnit(mGap1 + "$LOOP_MSG[]=""                                                                                                                                """)
        mSrcUnit.mTrigRows.Add(newUnit)

        Return True
    End Function
    'Zorgen dat deze public wordt zonder ook alle andere methoden in SPS.vb op public te zetten
    Public Function createWarteViewPart() As String
        Dim retVal As String

        ' mWarteBis supplies the leading words; the condition text comes from the parameters from
        ' index 2 on, as stored by getWarteParas.
        retVal = mWarteBis

        retVal = retVal + getLogicViewPart(2, 0)

        Return retVal

    End Function
    '==============================================================================================================
    Public Function handleWarteSpsS(ByVal aRow As String) As Boolean

        ' The return value of getWarteParas is not checked; the view part and trigger rows are
        ' built from whatever mSpsParas holds afterwards.
        getWarteParas(aRow)

        Dim anaViewPart As String = createWarteViewPart()
        ' Six spaces and %{SE} mark the S form; handleWarteSpsM differs only in three spaces and
        ' %{E}.
        mSrcUnit.mStartLine = "      ;FOLD " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:" + anaViewPart + ", 3: WBOASG"
        createWarteSpsTrigRows()
        ' mSrcUnits is emptied and then filled with the same SrcUnit objects that mTrigRows holds,
        ' so the trigger rows become the body of the fold and both lists refer to the same rows.
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function
    '==============================================================================================================
    Public Function handleWarteSpsM(ByVal aRow As String) As Boolean

        getWarteParas(aRow)

        Dim anaViewPart As String = createWarteViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + anaViewPart + " ;%{E}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:" + anaViewPart + ", 3: WBOASG"
        createWarteSpsTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function

    '==============================================================================================================
    Public Function handleWarteSps(ByVal aRow As String) As Boolean
        Dim ix As Integer
        For ix = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
        Next
        Dim afterPointRow As String = aRow.Substring(ix)
        getWarteParas(afterPointRow)
        Dim anaViewPart As String = createWarteViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VWBOASG %P 2:" + anaViewPart + ",3:WBOASG"
        ' createWarteSpsTrigRows returns True in every case, so this method does too.
        Return createWarteSpsTrigRows()

    End Function
    '=========================================================================================
    Public Function createTimerTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        ' The start index 2 is passed as a string here, while createBinTrigRows passes the same
        ' index as an Integer.
        Dim varnum As String = CStr(2)
        ' The resulting line has the form VW(#SET_TIME,<condition>,<timer number>,0,<value>).
        Dim trigLine As String = mGap1 + "VW(#SET_TIME,"
        trigLine = trigLine + getLogicTrigPart(varnum)
        trigLine = trigLine + "," + mSpsParas(1)
        trigLine = trigLine + ",0,"

        Dim secondPart As String = createAnalogTrigPart(varnum)
        ' Before Rc6_40Z a value that starts with a minus is bracketed: "-5" gives "...,0,(-5))";
        ' from Rc6_40Z on it gives "...,0,-5)".
        If mArchivType < Globals.ArchivTypes.Rc6_40Z Then
            If secondPart.StartsWith("-") Then
                trigLine = trigLine + "(" + secondPart + "))"
            Else
                trigLine = trigLine + secondPart + ")"
            End If
        Else
            trigLine = trigLine + secondPart + ")"
        End If

        Dim newUnit As SrcUnit = New SrcUnit(trigLine)

        mSrcUnit.mTrigRows.Add(newUnit)
        Return True

    End Function
    '=========================================================================================
    Public Function createTimerViewPart() As String
        Dim retVal As String
        ' Index 0 holds the leading word and index 1 the number, and the logic operand starts at
        ' index 2.
        retVal = mSpsParas(0)
        retVal = retVal + mSpsParas(1) + " ( "

        Dim paraZaehler As Integer = 4
        retVal = retVal + mSpsParas(2) + mSpsParas(3)
        ' A "!" at index 2 marks a negated operand that takes one more entry, so the analog part
        ' starts at index 5 instead of 4.
        If mSpsParas(2) = "!" Then
            retVal = retVal + mSpsParas(paraZaehler)
            paraZaehler = paraZaehler + 1
        End If


        retVal = retVal + " ) = "


        retVal = retVal + getAnaViewPart(paraZaehler, 0)

        ' The unit suffix is the same token that getTimerParas requires in the input row.
        retVal = retVal + "[1/10Sek]"
        Return retVal
    End Function
    '=========================================================================================
    Public Function getTimerParas(ByVal aRow As String) As Boolean

        ' The row is split at its first "["; without one IndexOf gives -1 and Substring(0, -1)
        ' throws ArgumentOutOfRangeException.
        Dim klamIx As Integer = aRow.IndexOf("[")

        mSpsParas.Clear()


        getAnaLogicAnaParas(aRow.Substring(0, klamIx))

        Dim Wert10s As String = ""

        Dim ix As Integer
        ' The token runs from the "[" up to the first space or the end of the row, and it must be
        ' exactly "[1/10Sek]"; "[1/10sek]" or "[1/10Sek]x" throws with SU10sExp.
        For ix = klamIx To aRow.Length - 1
            If aRow.Chars(ix) = Chr(32) Then
                Exit For
            End If
            Wert10s = Wert10s + aRow.Chars(ix)
        Next

        If Wert10s <> "[1/10Sek]" Then
            Throw New Exception(MyLocals.SU10sExp)
        End If

        ' ix now points at the space after the unit token, or at the end of the row, and the rest
        ' from there is passed to unerwarteteZeichen.
        unerwarteteZeichen(ix, aRow)

        Return True
    End Function
    '=======================================================================================================
    Public Function handleTimerSpsS(ByVal aRow As String) As Boolean

        ' Unlike getTimerParas, the S and M forms only parse the part before "[" and do not test
        ' the unit token; a row without "[" still throws in Substring.
        Dim klamIx As Integer = aRow.IndexOf("[")

        mSpsParas.Clear()


        getAnaLogicAnaParas(aRow.Substring(0, klamIx))
        Dim longLine As String = createTimerViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + longLine + " ;%{SE}%MKUKATPVW %CVW_SPS %VTASG %P 2:" + longLine + ", 3: TASG"
        createTimerTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function
    '=======================================================================================================
    Public Function handleTimerSpsM(ByVal aRow As String) As Boolean

        Dim klamIx As Integer = aRow.IndexOf("[")

        mSpsParas.Clear()


        getAnaLogicAnaParas(aRow.Substring(0, klamIx))
        Dim longLine As String = createTimerViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + longLine + " ;%{E}%MKUKATPVW %CVW_SPS %VTASG %P 2:" + longLine + ", 3: TASG"
        createTimerTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function
    '=======================================================================================================
    Public Function handleTimerSps(ByVal aRow As String) As Boolean
        Dim ix As Integer
        For ix = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
        Next
        Dim afterPointRow As String = aRow.Substring(ix)
        getTimerParas(afterPointRow)
        Dim anaViewPart As String = createTimerViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VTASG %P 2:" + anaViewPart + ",3:TASG"
        Return createTimerTrigRows()

    End Function
    ''' <summary>
    ''' Fills mSpsParas as: 0 "REPEAT", 1 "UP", 2 the UP number, 3 the type characters, 4 the value
    ''' if validateAnaParas accepts it, and then the logic parameters.
    ''' </summary>
    Public Function getRepeatUpParas(ByVal aParaBlock As String) As Boolean
        'UP1-2 Z W : Count=(DI1|4#C4 | #P4|#I1|#I3[D4|4#C4])

        mSpsParas.Clear()


        Dim ix As Integer

        mSpsParas.Add("REPEAT")
        mSpsParas.Add("UP")

        Dim varField As String = ""
        Dim kField As String = ""



        ' Reading starts at index 9, the length of "REPEAT UP", so for "REPEAT UP12 ..." the
        ' digits "12" are collected.
        For ix = 9 To aParaBlock.Length - 1
            If ziffern.Contains(aParaBlock.Chars(ix)) = False Then
                Exit For
            End If
            varField = varField + aParaBlock.Chars(ix)
        Next
        ' The digit run is checked against the range 1 to 999 by parseInteger and stored as text.
        varField = parseInteger(varField, 1, 999)
        mSpsParas.Add(varField)

        varField = ""

        ' Characters that are neither type characters nor digits are skipped, so spaces or "N="
        ' before the type are passed over.
        For ix = ix To aParaBlock.Length - 1
            If kZeichen.Contains(aParaBlock.Chars(ix)) Or ziffern.Contains(aParaBlock.Chars(ix)) Then
                Exit For
            End If

        Next

        ' The run of kZeichen characters that follows becomes the type entry, which may be empty.
        For ix = ix To aParaBlock.Length - 1
            If kZeichen.Contains(aParaBlock.Chars(ix)) = False Then
                Exit For
            End If
            kField += aParaBlock.Chars(ix)
        Next
        mSpsParas.Add(kField)

        ' varField was reset after the UP number, so it now collects only the digits directly
        ' after the type characters.
        For ix = ix To aParaBlock.Length - 1
            If ziffern.Contains(aParaBlock.Chars(ix)) = False Then
                Exit For
            End If
            varField = varField + aParaBlock.Chars(ix)
        Next
        ' Only a value that validateAnaParas accepts gets its own entry; otherwise the logic
        ' parameters move up by one index.
        If validateAnaParas(varField, kField) Then
            mSpsParas.Add(varField)
        End If

        ' The search goes on from the current position, so the first "=" after the value counts.
        For ix = ix To aParaBlock.Length - 1
            If aParaBlock.Chars(ix) = "=" Then
                Exit For
            End If
        Next

        ' If no "=" follows, ix already equals aParaBlock.Length, so the increment is skipped and
        ' an empty block is passed on, as in getUpParas and getGotoParas.
        If ix < aParaBlock.Length Then
            ix = ix + 1
        End If

        getLogicParas(aParaBlock.Substring(ix))

        Return True
    End Function
    '================================================================================================

    Public Function createRepeatParaLine() As String
        Dim neueZeile As String

        ' Kept in the same order as AnalogTypes, since the index of a match there picks the KRL
        ' constant here.
        Dim Analogglieder() As String = {"#NUM", "#COUNT", "#BIN" _
                                          , "#TIMER", "#ANA", "#ANAIN", "#BININ", "#PROCPAR"}
        neueZeile = ""
        ' Index 2 holds the REPEAT UP number, which opens the SELECT arguments followed by
        ' ",TRUE,".
        Dim iy As Integer = 2

        neueZeile = neueZeile + mSpsParas(iy) + ",TRUE,"  'replace (
        iy = iy + 1


        Dim prozPar As Boolean
        prozPar = False
        Dim ix As Integer
        ' When mSpsParas(3) matches an entry of AnalogTypes, its constant is written and iy moves
        ' past the type; without a match ix ends at 8 and iy stays at 3.
        For ix = 0 To Analogglieder.Length - 1
            If mSpsParas(iy) = AnalogTypes(ix) Then
                neueZeile = neueZeile + Analogglieder(ix)
                iy = iy + 1
                prozPar = True
                Exit For
            End If
        Next
        If prozPar = True Then
            neueZeile = neueZeile + ","
        End If


        ' After a "binin" type the value is placed into the AnalogVariable(ix) format string; any
        ' other value is written as it stands.
        If mSpsParas(iy - 1) = "binin" Then

            neueZeile = neueZeile + String.Format(AnalogVariable(ix), mSpsParas(iy))

        Else
            neueZeile = neueZeile + mSpsParas(iy)
        End If
        iy = iy + 1
        ' The logic part is written as "#" plus the type name, with "NOT_" in front when a "!"
        ' entry precedes it.
        neueZeile = neueZeile + ",#"
        If mSpsParas(iy) = "!" Then
            neueZeile = neueZeile + "NOT_"
            iy = iy + 1
        End If
        neueZeile = neueZeile + mSpsParas(iy)
        neueZeile = neueZeile + ","
        ' The first two logic types take "0" as their number; every other type takes the entry
        ' after the type name.
        If mSpsParas(iy) = LogicTypes(0) Or mSpsParas(iy) = LogicTypes(1) Then
            neueZeile = neueZeile + "0"
        Else
            neueZeile = neueZeile + mSpsParas(iy + 1)
        End If

        ' Archives before Rc6_40Z close the call directly; later ones add a FALSE argument before
        ' the bracket.
        If mArchivType < Globals.ArchivTypes.Rc6_40Z Then
            neueZeile = neueZeile + ")"
        Else
            neueZeile = neueZeile + ",FALSE)"
        End If
        Return neueZeile

    End Function
    '================================================================================================
    Public Function createRepeatUpParaLine() As SrcUnit
        Dim neueZeile As String

        ' From Rc6_40Z on the result of SELECT is assigned to SEL_RES; older archives get "
        ' SELECT(#CYC_UP," as a plain statement.
        neueZeile = "         SEL_RES=SELECT(#CYC_UP,"

        If mArchivType < Globals.ArchivTypes.Rc6_40Z Then
            neueZeile = "         SELECT(#CYC_UP,"
        End If

        neueZeile = neueZeile + createRepeatParaLine()


        Dim newUnit As SrcUnit = New SrcUnit(neueZeile)
        Return (newUnit)
    End Function
    '======================================================================================================
    Public Function createRepeatUpViewPart() As String
        Dim retVal As String

        ' For number "3", type "#C" and value "4" this starts "REPEAT UP3 N= #C4 STOP= ", followed
        ' by the condition read from index 5.
        retVal = "REPEAT UP" + mSpsParas(2) + " N= " + mSpsParas(3) + mSpsParas(4) + " STOP= "
        retVal = retVal + getLogicViewPart(5, 0)

        Return retVal
    End Function
    '========================================================================================================================
    Public Function handleRepeatUpSps() As Boolean
        ' This overload parses the block returned by getBackParaBlock and builds no fold line.
        Return getRepeatUpParas(getBackParaBlock())
    End Function
    '=================================================================================================
    Public Function handleRepeatUpSps(ByVal aRow As String) As Boolean
        getRepeatUpParas(aRow)
        Dim repeatViewPart As String = createRepeatUpViewPart()
        ' The fold text is used both as display text and as parameter 2, with CYCUP as parameter
        ' 3.
        mSrcUnit.mStartLine = "      ;FOLD " + repeatViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:" + repeatViewPart + ",3:CYCUP"

    End Function
    '========================================================================================================================
    Public Function getUpParas(ByVal aParaBlock As String) As Boolean

        'UP1-27 I3000 = WA2(I3001+1000)
        mSpsParas.Clear()


        Dim ix As Integer

        ' Fills mSpsParas as: 0 "UP", 1 the UP number, then the logic parameters from index 2.
        mSpsParas.Add("UP")

        Dim tmpParaText As String = "0123456789"
        Dim varField As String = ""

        ' Reading starts after "UP"; for "UP1-27 I3000 = ..." the digit run stops at "-", so the
        ' number is "1".
        For ix = 2 To aParaBlock.Length - 1
            If tmpParaText.Contains(aParaBlock.Chars(ix)) = False Then
                Exit For
            End If
            varField = varField + aParaBlock.Chars(ix)
        Next
        varField = parseInteger(varField, 1, 999)


        mSpsParas.Add(varField)
        ' ix is moved past the "=" before leaving the loop; without an "=" it ends at the row
        ' length and an empty block is parsed.
        For ix = ix To aParaBlock.Length - 1
            If aParaBlock.Chars(ix) = "=" Then
                ix = ix + 1
                Exit For
            End If
        Next

        ' Leading spaces after "=" are skipped, but the rest of the block keeps any trailing
        ' spaces.
        For ix = ix To aParaBlock.Length - 1
            If aParaBlock.Chars(ix) <> " " Then
                Exit For
            End If
        Next

        Dim notTrimmedBackParablock As String = aParaBlock.Substring(ix)
        getLogicParas(notTrimmedBackParablock)


        Return True
    End Function
    '=========================================================================================
    Public Function createUpParaLine() As SrcUnit

        Dim neueZeile As String

        ' The same SEL_RES rule as createRepeatUpParaLine applies: before Rc6_40Z SELECT is a
        ' plain statement.
        neueZeile = "         SEL_RES=SELECT(#UP,"
        If mArchivType < Globals.ArchivTypes.Rc6_40Z Then
            neueZeile = "         SELECT(#UP,"
        End If

        ' Gives "SELECT(#UP,<number>,<condition>)", with the condition built from index 2 on.
        neueZeile = neueZeile + mSpsParas(1) + ","


        neueZeile = neueZeile + getLogicTrigPart(2)

        neueZeile = neueZeile + ")"

        Dim newUnit As SrcUnit = New SrcUnit(neueZeile)

        Return newUnit
    End Function
    '=======================================================================================
    Public Function createUpViewPart() As String
        Dim retVal As String

        ' For number "1" this gives "UP1 = " followed by the condition text from index 2.
        retVal = "UP" + mSpsParas(1) + " = " + getLogicViewPart(2, 0)

        Return retVal
    End Function
    '=========================================================================================
    Public Function handleUpSps() As Boolean
        Return getUpParas(getBackParaBlock())
    End Function
    '================================================================================================
    Public Function handleUpSps(ByVal aRow As String) As Boolean

        getUpParas(aRow)
        Dim upViewPart As String = createUpViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + upViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VUP %P 2:" + upViewPart + ",3:UP"

        Return True

    End Function
    '================================================================================================
    Public Function createBinTrigRows() As Boolean

        mSrcUnit.mTrigRows.Clear()

        Dim trigLine As String
        Dim varnum As Integer

        varnum = 2

        ' The resulting line has the form VW(#BINOUT,<condition>,<output number>,<value>), with
        ' both parts read from index 2 on.
        trigLine = mGap1 + "VW(#BINOUT,"
        trigLine = trigLine + getLogicTrigPart(varnum)
        trigLine = trigLine + "," + mSpsParas(1)
        trigLine = trigLine + ","
        trigLine = trigLine + createAnalogTrigPart(varnum) + ")"

        Dim newUnit As SrcUnit = New SrcUnit(trigLine)
        mSrcUnit.mTrigRows.Add(newUnit)

        Return True

    End Function
    '======================================================================================================
    Public Function createBinViewPart() As String
        Dim retVal As String
        retVal = "bin"
        ' The number at index 1 follows "bin" directly, so number 4 gives "bin4 ( ".
        retVal = retVal + mSpsParas(1) + " ( "

        Dim paraZaehler As Integer = 4

        retVal = retVal + mSpsParas(2) + mSpsParas(3)
        ' As in createTimerViewPart, a "!" at index 2 makes the operand one entry longer and moves
        ' the value part to index 5.
        If mSpsParas(2) = "!" Then
            retVal = retVal + mSpsParas(paraZaehler)
            paraZaehler = paraZaehler + 1
        End If

        retVal = retVal + " ) = "


        retVal = retVal + getAnaViewPart(paraZaehler, 0)

        Return retVal
    End Function
    '=========================================================================================================================
    Public Function handleBinSpsS(ByVal aRow As String) As Boolean

        ' mSpsParas is cleared here before getAnaLogicAnaParas fills it, as in the timer handlers.
        mSpsParas.Clear()


        ' The S and M forms parse the whole row without skipping numbering characters, unlike
        ' handleBinSps.
        getAnaLogicAnaParas(aRow)
        Dim anaViewPart As String = createBinViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" + anaViewPart + ", 3: ARIASG"
        createBinTrigRows()
        ' The trigger row becomes the only child of the fold; handleBinSpsM differs only in
        ' indentation and the %{E} marker.
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function
    '=========================================================================================================================
    Public Function handleBinSpsM(ByVal aRow As String) As Boolean

        mSpsParas.Clear()


        getAnaLogicAnaParas(aRow)
        Dim anaViewPart As String = createBinViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + anaViewPart + " ;%{E}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" + anaViewPart + ", 3: ARIASG"
        createBinTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function
    '=========================================================================================================================
    Public Function handleBinSps(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim ix As Integer
        For ix = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
        Next
        Dim afterPointRow As String = aRow.Substring(ix)
        getAnaLogicAnaParas(afterPointRow)
        Dim anaViewPart As String = createBinViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + anaViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" + anaViewPart + ",3:ARIASG"
        Return createBinTrigRows()
    End Function
    '================================================================================================
    Public Function createGotoTrigRows(ByVal aSpsTrigNo As String) As Boolean

        ' Builds three rows: IF <condition> THEN, the GOTO to a trigger label, and ENDIF.
        mSrcUnit.mTrigRows.Clear()

        Dim trigLine As String
        trigLine = mGap1 + "IF "
        ' The first two logic types map to a fixed variable text; every other type fills its
        ' LogicVariable format string with the operand at index 4.
        If mSpsParas(3) = LogicTypes(0) Then
            trigLine = trigLine + LogicVariable(0)
        ElseIf mSpsParas(3) = LogicTypes(1) Then
            trigLine = trigLine + LogicVariable(1)
        Else
            For ix As Integer = 2 To LogicVariable.Length - 1
                If mSpsParas(3) = LogicTypes(ix) Then
                    trigLine = trigLine + String.Format(LogicVariable(ix), mSpsParas(4))
                    Exit For
                End If
            Next
        End If

        trigLine = trigLine + " THEN"

        Dim newUnit As SrcUnit = New SrcUnit(trigLine)
        mSrcUnit.mTrigRows.Add(newUnit)


        ' The label joins the number and the trigger number: number "5" and aSpsTrigNo "2" give
        ' "GOTO SPSLabel5_C2".
        trigLine = "               GOTO SPSLabel"
        trigLine = trigLine + mSpsParas(1) + "_C"
        trigLine = trigLine + aSpsTrigNo
        newUnit = New SrcUnit(trigLine)

        mSrcUnit.mTrigRows.Add(newUnit)

        newUnit = New SrcUnit("            ENDIF")
        mSrcUnit.mTrigRows.Add(newUnit)


        Return True
    End Function
    '================================================================================================
    Public Function createGotoTrigRowsM() As Boolean

        ' Replaces all children of mSrcUnit with one hidden fold (%{H}) that holds CONTINUE, IF
        ' <condition> THEN, CONTINUE, GOTO Label<number> and ENDIF.
        mSrcUnit.mSrcUnits.Clear()

        Dim newUnit As SrcUnit = New SrcUnit("      ;FOLD  ;%{H}")
        newUnit.mEndLine = "      ;ENDFOLD"
        Dim tmpSrcUnit As SrcUnit
        tmpSrcUnit = New SrcUnit("         CONTINUE")
        newUnit.mSrcUnits.Add(tmpSrcUnit)

        Dim trigLine As String
        trigLine = "         IF "
        Dim tmpTrigPart As String
        ' The condition starts at index 3, because getGotoParas stores the keyword, the number and
        ' "=" at indexes 0 to 2.
        tmpTrigPart = getLogicTrigPart(3)
        trigLine = trigLine + tmpTrigPart

        trigLine = trigLine + " THEN"

        tmpSrcUnit = New SrcUnit(trigLine)
        newUnit.mSrcUnits.Add(tmpSrcUnit)


        tmpSrcUnit = New SrcUnit("            CONTINUE")
        newUnit.mSrcUnits.Add(tmpSrcUnit)

        trigLine = "            GOTO Label"
        trigLine = trigLine + mSpsParas(1)

        tmpSrcUnit = New SrcUnit(trigLine)
        newUnit.mSrcUnits.Add(tmpSrcUnit)


        tmpSrcUnit = New SrcUnit("         ENDIF")
        newUnit.mSrcUnits.Add(tmpSrcUnit)

        mSrcUnit.mSrcUnits.Add(newUnit)

        Return True
    End Function
    '================================================================================================
    Public Function createGotoViewPart() As String
        ' With five entries the operand is set off by a space, "= X 7"; with six it follows the
        ' type directly and the last entry gets the space, "= X7 Y".
        Dim retVal As String = "GOTO SPSLabel "

        retVal = retVal + mSpsParas(1) + " = "
        retVal = retVal + mSpsParas(3)
        If mSpsParas.Count = 5 Then
            retVal = retVal + " "
        End If
        If mSpsParas.Count >= 5 Then
            retVal = retVal + mSpsParas(4)
        End If
        If mSpsParas.Count = 6 Then
            retVal = retVal + " " + mSpsParas(5)
        End If

        Return retVal

    End Function
    '================================================================================================
    Public Function createGotoViewPartM83() As String
        ' The whole condition text comes from getLogicViewPart starting at index 3.
        Dim retVal As String = "GOTO Label " + mSpsParas(1) + " = " + getLogicViewPart(3, 0)

        Return retVal
    End Function
    '================================================================================================
    Public Function createGotoViewPartM() As String
        Dim retVal As String = "GOTO Label "

        retVal = retVal + mSpsParas(1) + " = "
        retVal = retVal + mSpsParas(3)
        If mSpsParas.Count = 5 Then
            retVal = retVal + " "
        End If
        If mSpsParas.Count >= 5 Then
            retVal = retVal + mSpsParas(4)
        End If
        If mSpsParas.Count = 6 Then
            retVal = retVal + " " + mSpsParas(5)
        End If

        Return retVal

    End Function
    '=============================================================================================
    Public Function getGotoParas(ByVal aRow As String) As Boolean

        ' Fills mSpsParas as: 0 the text before the first digit, trimmed, 1 the number, 2 a
        ' literal "=", then the logic parameters from index 3.
        mSpsParas.Clear()

        Dim ix As Integer
        Dim bevore As String = ""
        Dim ab As String
        ' For a row such as "GOTO SPSLabel 12 = ..." entry 0 becomes "GOTO SPSLabel" once trimmed.
        For ix = 0 To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(ix)) = True Then
                Exit For
            End If
            bevore = bevore + aRow.Chars(ix)
        Next

        bevore = bevore.Trim
        mSpsParas.Add(bevore)

        bevore = ""

        For ix = ix To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
            bevore = bevore + aRow.Chars(ix)
        Next
        ' Label numbers are checked against the range 1 to 32000, a wider range than the UP
        ' numbers use.
        bevore = parseInteger(bevore, 1, 32000)
        mSpsParas.Add(bevore)

        ' The "=" entry is added even when the row has no "=", so the logic parameters always
        ' start at index 3.
        mSpsParas.Add("=")

        For ix = ix To aRow.Length - 1
            If aRow.Chars(ix) = "=" Then
                ' ix is moved past the "=" before leaving the loop; without an "=" it stays at the
                ' row length and Substring gives an empty block.
                ix = ix + 1
                Exit For
            End If
        Next


        For ix = ix To aRow.Length - 1
            If aRow.Chars(ix) <> " " Then
                Exit For
            End If
        Next

        ab = aRow.Substring(ix)

        getLogicParas(ab)


        Return True

    End Function
    '================================================================================================
    Public Function handleGotoSps() As Boolean
        Dim backParaBlock As String
        backParaBlock = getBackParaBlock()
        Return getGotoParas(backParaBlock)

    End Function
    ''=================================================================================================
    Public Function setGotoValuesOfSrcUnit83() As Boolean
        ' Without parsed parameters the start line stays as it is.
        If mSpsParas.Count = 0 Then
            Return True
        End If
        Dim ix As Integer
        ' IndexOf finds the first "1:", so everything after it, including any earlier parameter
        ' text, is replaced by the rebuilt list.
        ix = mSrcUnit.mStartLine.IndexOf("1:")
        If ix = -1 Then
            Throw New Exception("Goto Paras not found")
        End If
        mSrcUnit.mStartLine = mSrcUnit.mStartLine.Substring(0, ix + 2)
        ' For number "12" the list becomes "1:GOTO Label, 2:12", and then ", 3:=, 4:" with the
        ' condition text.
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + "GOTO Label, 2:"
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + mSpsParas(1)

        If mSpsParas.Count < 3 Then
            Return True
        End If
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + ", 3:=, 4:"
        Dim logicViewPart As String
        logicViewPart = getLogicViewPart(3, 0)
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + logicViewPart


        Return True
    End Function
    ''=================================================================================================
    Public Function setGotoValuesOfSrcUnit() As Boolean
        ' Without parsed parameters the start line stays as it is; otherwise the text after the
        ' first "1:" is rebuilt from mSpsParas.
        If mSpsParas.Count = 0 Then
            Return True
        End If
        Dim ix As Integer
        ix = mSrcUnit.mStartLine.IndexOf("1:")
        If ix = -1 Then
            Throw New Exception("1: Para not found")
        End If
        mSrcUnit.mStartLine = mSrcUnit.mStartLine.Substring(0, ix + 2)
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + mSpsParas(0) + ", "
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + "2:"
        ' "Label " goes before the number only when the archive is VKRC8 and mSpsType is
        ' UPauto_Goto_Comfort.
        If mArchivType = Globals.ArchivTypes.VKRC8 And mSpsType = Globals.SpsTypen.UPauto_Goto_Comfort Then
            mSrcUnit.mStartLine = mSrcUnit.mStartLine + "Label "
        End If

        mSrcUnit.mStartLine = mSrcUnit.mStartLine + mSpsParas(1)
        If mSpsParas.Count < 3 Then
            Return True
        End If
        mSrcUnit.mStartLine = mSrcUnit.mStartLine + ", 3:=, 4:"
        Dim valueString As String
        valueString = mSpsParas(2)
        Dim typeIx As Integer
        ' The logic type at index 3 selects its SprungTypeBackValues entry for parameter 4; if no
        ' type matches, the line ends after "4:".
        For typeIx = 0 To LogicTypes.Length - 1
            If mSpsParas(3) = LogicTypes(typeIx) Then
                valueString = SprungTypeBackValues(typeIx)
                mSrcUnit.mStartLine = mSrcUnit.mStartLine + valueString
                mSrcUnit.mStartLine = mSrcUnit.mStartLine + ", 5:"
                ' When the back value is "1" or "2", parameter 5 is the constant 1; otherwise it
                ' is the operand at index 4.
                If valueString = "1" Or valueString = "2" Then
                    mSrcUnit.mStartLine = mSrcUnit.mStartLine + "1"

                Else
                    mSrcUnit.mStartLine = mSrcUnit.mStartLine + mSpsParas(4)
                End If
                Exit For

            End If

        Next

        Return True
    End Function
    '=============================================================================================================================
    Public Function handleGotoSpsS(ByVal aRow As String) As Boolean

        ' The start line must end in "%P 1:" before setGotoValuesOfSrcUnit runs, since that method
        ' looks for "1:" and throws when it is missing.
        getGotoParas(aRow)

        Dim anaViewPart As String = createGotoViewPartM()
        mSrcUnit.mStartLine = "      ;FOLD " + anaViewPart + " ;%{SE}%MKUKATPVW,%CCONTROL,%VJUMP,%P 1:"
        setGotoValuesOfSrcUnit()
        ' The hidden fold built here replaces every child of mSrcUnit.
        createGotoTrigRowsM()

    End Function
    '=============================================================================================================================
    Public Function handleGotoSpsM(ByVal aRow As String) As Boolean
        ' VKRC8 and later archives use the condition text of getLogicViewPart and
        ' setGotoValuesOfSrcUnit83; older ones use the same steps as handleGotoSpsS with
        ' three-space indentation and %{E}.
        If mArchivType >= Globals.ArchivTypes.VKRC8 Then
            getGotoParas(aRow)
            Dim gotoViewPart As String = createGotoViewPartM83()
            mSrcUnit.mStartLine = "   ;FOLD " + gotoViewPart + " ;%{E}%MKUKATPVW,%CCONTROL,%VJUMP,%P 1:"

            setGotoValuesOfSrcUnit83()
            createGotoTrigRowsM()
        Else


            getGotoParas(aRow)

            Dim anaViewPart As String = createGotoViewPartM()
            mSrcUnit.mStartLine = "   ;FOLD " + anaViewPart + " ;%{E}%MKUKATPVW,%CCONTROL,%VJUMP,%P 1:"

            setGotoValuesOfSrcUnit()
            createGotoTrigRowsM()
        End If

    End Function
    '================================================================================================
    Public Function handleGotoSps(ByVal aRow As String) As Boolean
        Dim ix As Integer
        For ix = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow.Chars(ix)) = False Then
                Exit For
            End If
        Next

        ' The numbering prefix is skipped before parsing, as in the other plain handlers.
        Dim afterPointRow As String = aRow.Substring(ix)
        getGotoParas(afterPointRow)
        Dim gotoViewPart As String = createGotoViewPart()
        ' Only the start line is set here: the jump text appears as the fold text and as parameter
        ' 2, with JUMP as parameter 3, and no trigger rows are built.
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + gotoViewPart + " ;%{SE}%MKUKATPVW %CCONTROL %VJUMP %P 2:" + gotoViewPart + ",3:JUMP"

    End Function


End Class
