' Builds the generated code lines for one motion statement and parses "GOTO Label n = logic" jump
' rows, overriding the line builders of MovUnit8. updateFooter is the central path: it clears
' mFooter, then appends the marker and parameter lines, the trigger lines, the PTP/LIN/CIRC move
' line with its point names and approximation suffix, then advance, wait, user and interlock
' lines, in exactly the order of its calls. It then writes the point numbers and flag letters back
' into mSrcUnit.mParas. The point and trigger counters are passed ByRef, so numbering carries on
' from one statement to the next. All methods share mSrcUnit, mSpsUnit, mFooter, mMovType and
' mArchivType from the base class.
Imports System.IO
Public Class MovUnit83
    Inherits MovUnit8

    ''' <summary>
    ''' Passes all arguments unchanged to the MovUnit8 constructor.
    ''' </summary>
    Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes)
        MyBase.New(aSrcUnit, aMainForm, aArchivType)
    End Sub

    ''' <summary>
    ''' 20120221: GOTO Label" + value + " = " + value + " + Logikbehandlung auf value
    ''' </summary>
    Public Overrides Function parseSprungValues(ByVal aRow As String) As List(Of String)
        ' Returns four entries: the literal "GOTO Label", the label number, "=", and the display
        ' text of the logic part. For example, "GOTO Label 12 = ..." gives "GOTO Label", the
        ' result for "12", "=", and the rendered logic.
        Dim lArrList As New List(Of String)
        ' Wort GOTO Label suchen:
        Dim lIndex As Integer
        Dim lStrZahl As String
        Dim lNextChar As String

        Const lcZiffern As String = "0123456789"

        ' --- "GOTO Label" GOTO Label" + value + " = " + value + " + Logikbehandlung
        lIndex = aRow.ToUpper.IndexOf("GOTO LABEL")
        ' The search is case-insensitive; a row without the phrase throws the localized message.
        If lIndex = -1 Then Throw New Exception(MyLocals.MUGoLabExp)
        lArrList.Add("GOTO Label")

        ' --- Gib nach "LABEL" alle Blanks weg
        lStrZahl = ""
        ' Adding 10 skips the length of "GOTO LABEL", and the loop then skips any blanks after it.
        For lIndex = lIndex + 10 To aRow.Length - 1
            If aRow(lIndex) <> " " Then Exit For
        Next

        ' --- nimm alle Zahlen (0 - 9) vor dem = 
        For lIndex = lIndex To aRow.Length - 1
            ' Collects only digits that follow one another; the first other character ends the
            ' number.
            lNextChar = aRow(lIndex)
            If Not lcZiffern.Contains(lNextChar) Then Exit For
            lStrZahl = lStrZahl + lNextChar
        Next
        ' The digits go through mSpsUnit.parseInteger with the range 1 to 32000, and its result is
        ' what gets stored.
        lStrZahl = mSpsUnit.parseInteger(lStrZahl, 1, 32000)
        lArrList.Add(lStrZahl)

        ' --- Gleichheitszeichen suchen:
        For lIndex = lIndex To aRow.Length - 1
            ' Moves to the first "=" after the number, ignoring any text in between.
            If aRow(lIndex) = "=" Then Exit For
        Next


        ' When no "=" exists the loop ends with lIndex equal to the length, so the bounds test
        ' must come first to avoid indexing past the end.
        If lIndex < aRow.Length AndAlso aRow(lIndex) = "=" Then
            lArrList.Add("=")
        Else
            Throw New Exception(MyLocals.MUIsExp)
        End If

        ' --- Logikteil beginnt nach dem Gleichheitszeichen. Blanks weg
        For lIndex = lIndex + 1 To aRow.Length - 1
            If aRow(lIndex) <> " " Then Exit For
        Next
        ' Clears earlier parameters so that results from a previous row do not mix with this row's
        ' logic.
        mSpsUnit.mSpsParas.Clear()
        mSpsUnit.getLogicParas(aRow.Substring(lIndex))

        ' --- Baue String für Anzeige zusammen
        lArrList.Add(mSpsUnit.getLogicViewPart(0, 0))

        ' Ergebnis Ablegen:
        Return lArrList
    End Function
    ''' <summary>
    ''' Uses the logic parameters mSpsUnit currently holds, so the text reflects its last
    ''' getLogicParas call.
    ''' </summary>
    Public Overrides Function createSprungViewPart() As String
        Return "GOTO Label " + mSrcUnit.mParas(1) + " = " + mSpsUnit.getLogicViewPart(0, 0)

    End Function

    ''' <summary>
    ''' Appends five lines to the existing footer without clearing it: CONTINUE, "IF &lt;trigger&gt;
    ''' THEN", CONTINUE, "GOTO Label n" and ENDIF. The condition comes from parsing mParas(3) as
    ''' logic.
    ''' </summary>
    Public Overrides Sub updateSprungFooter()
        Dim lSrcUnit As New SrcUnit("         CONTINUE")
        mFooter.mSrcUnits.Add(lSrcUnit)

        Dim lStartString As String = "         IF "
        mSpsUnit.getLogicParas(mSrcUnit.mParas(3))

        lStartString = lStartString + mSpsUnit.getLogicTrigPart(0)
        lStartString = lStartString + " THEN"

        lSrcUnit = New SrcUnit(lStartString)

        mFooter.mSrcUnits.Add(lSrcUnit)

        lSrcUnit = New SrcUnit("            CONTINUE")
        mFooter.mSrcUnits.Add(lSrcUnit)

        lStartString = "            GOTO Label" + mSrcUnit.mParas(1)
        lSrcUnit = New SrcUnit(lStartString)
        mFooter.mSrcUnits.Add(lSrcUnit)

        lSrcUnit = New SrcUnit("         ENDIF")
        mFooter.mSrcUnits.Add(lSrcUnit)

    End Sub

    ''' <summary>
    ''' Returns False and changes nothing when the unit has no parameters. Otherwise ptCounter
    ''' advances by the points this move uses. From 5, a circular move uses P5 and P6 and leaves 7,
    ''' while other moves use P5 and leave 6.
    ''' </summary>
    Public Overrides Function updateFooter(ByRef ptCounter As Integer, ByRef spsCallCounter As Integer, ByVal userIniFile As UserIniFile) As Boolean
        If mSrcUnit.mParas.Count = 0 Then Return False

        ' Renumbers the trigger and call counters before any trigger lines are built from
        ' spsCallCounter.
        spsAndCallRenum(spsCallCounter)

        Dim lLastPtNr As Integer = ptCounter
        Dim lActPtNr As Integer
        Dim lFTRows As String = "P" + ptCounter.ToString

        ' Matched by substring on the start line, and CIR is tested before "LIN SUCHEN".
        If mSrcUnit.mStartLine.Contains("CIR") Then
            lActPtNr = ptCounter + 1
            lFTRows = lFTRows + ",P" + lActPtNr.ToString
            ptCounter = ptCounter + 2
        ElseIf mSrcUnit.mStartLine.Contains("LIN SUCHEN") Then
            ' The search move uses the current position instead of a point name, but it still
            ' takes one number from the counter.
            lFTRows = "$POS_ACT"

            lActPtNr = ptCounter
            ptCounter = ptCounter + 1
        Else
            lActPtNr = ptCounter
            lFTRows = "P" + ptCounter.ToString
            ptCounter = ptCounter + 1
        End If

        ' The approximation suffix is added only when mParas(5) is nonzero and there is no repeat
        ' macro. Type 1 gets C_PTP, plus C_VEL from archive type 128 up. Types 16 and 32 get
        ' C_DIS, type 8 gets C_DIS C_VEL, type 64 gets none and every other type gets C_VEL. For
        ' example, type 2 gives "P5 C_VEL".
        If mSrcUnit.mParas(5) <> 0 And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
            If mMovType = 1 Then
                If mArchivType >= 128 Then
                    lFTRows = lFTRows + " C_PTP C_VEL"
                Else
                    lFTRows = lFTRows + " C_PTP"
                End If
            ElseIf mMovType = 16 Or mMovType = 32 Then
                lFTRows = lFTRows + " C_DIS"
            ElseIf mMovType = 8 Then
                lFTRows = lFTRows + " C_DIS C_VEL"
            ElseIf mMovType <> 64 Then
                lFTRows = lFTRows + " C_VEL"
            End If
        End If

        ' The footer is rebuilt from scratch on every call, so calling twice does not duplicate
        ' lines.
        mFooter.mSrcUnits.Clear()
        ' When the counter was 0 on entry this is the first point, so the lines from
        ' getFirstFooterLines go in front; the comparison relies on implicit conversion of "0".
        If lLastPtNr = "0" Then
            Dim lListWithFirstRows As List(Of SrcUnitBase) = getFirstFooterLines()
            mFooter.mSrcUnits.AddRange(lListWithFirstRows)
        End If

        Dim lSrcUnit As New SrcUnit("         VW_MPARA_ACT=P" + lLastPtNr.ToString + "_D")
        mFooter.mSrcUnits.Add(lSrcUnit)

        ' For a single-point move Act_P1 and Act_P2 name the same point; for a circular move they
        ' name the auxiliary point and the end point.
        If mArchivType <> Globals.ArchivTypes.VKRC3 Then
            lSrcUnit = New SrcUnit("         Act_P1 = P" + lLastPtNr.ToString)
            mFooter.mSrcUnits.Add(lSrcUnit)
            lSrcUnit = New SrcUnit("         Act_P2 = P" + lActPtNr.ToString)
            mFooter.mSrcUnits.Add(lSrcUnit)
        End If

        lSrcUnit = New SrcUnit("         VW(#MPARA,TRUE)")
        mFooter.mSrcUnits.Add(lSrcUnit)

        ' Each handler appends to mFooter, so the order of these calls is the order of the
        ' generated lines.
        handleMakroParaRow()

        handleSpsFertigRow()
        handleSpsFertigAnaRow()

        handleSpsTrigCallRow(spsCallCounter)
        handleSpsTrigCallAnaDelayRow(spsCallCounter)
        handleFbOnlParaRow()

        handleBsParaRows()


        handleUsrAdvRows(userIniFile)
        handleInterrupt12Row()

        handleLinSuchenTrigCall(spsCallCounter)

        Dim lFTStrings As String = ""

        ' Types 1 and 8 give PTP, types 2, 16 and 64 give LIN, and types 4 and 32 give CIRC. Any
        ' other type throws after the earlier lines were already appended.
        If mMovType = 1 Then
            lFTStrings = "         PTP "
        ElseIf mMovType = 8 Then
            lFTStrings = "         PTP "
        ElseIf mMovType = 2 Then
            lFTStrings = "         LIN "
        ElseIf mMovType = 4 Then
            lFTStrings = "         CIRC "
        ElseIf mMovType = 16 Then
            lFTStrings = "         LIN "
        ElseIf mMovType = 32 Then
            lFTStrings = "         CIRC "
        ElseIf mMovType = 64 Then
            lFTStrings = "         LIN "
        Else
            Throw New Exception("Pointlist in {H} - for Movetype not handled")
        End If

        lSrcUnit = New SrcUnit(lFTStrings + lFTRows)
        mFooter.mSrcUnits.Add(lSrcUnit)

        ' The search rows for type 64 must follow the move line.
        If mMovType = 64 Then
            handleLinSuchenRows(lLastPtNr)
        End If

        handleAdvanceUesResLine()

        If mArchivType <> Globals.ArchivTypes.VKRC3 Then

            ' Archive types above 256 use DEF_ADVANCE, and the others set the value to 1.
            If mArchivType > 256 Then
                lSrcUnit = New SrcUnit("        $ADVANCE=DEF_ADVANCE")
            Else
                lSrcUnit = New SrcUnit("         $ADVANCE=1")
            End If
            mFooter.mSrcUnits.Add(lSrcUnit)
        End If

        handlePendelnParaRows()
        handleContinueRow()
        handleWaitSpsFertigRow()

        handleWaitSpsFertigAnaRow()

        handleUsrMainRows(userIniFile)
        handleWarteOnlRows()
        handleVerriegelungEinRows()
        handleUpRows()

        handleIbgnRows(lLastPtNr)

        'Setzen des Sps-Unit für die ptp Zeile:

        Dim lStrSpsFlags As String = ""

        ' The flag letters are joined in the fixed order F, P, U, I, so F together with Ibgn gives
        ' "FI".
        If mSrcUnit.mSpsFlags.mHasF Then lStrSpsFlags = "F"
        If mSrcUnit.mSpsFlags.mHasP Then lStrSpsFlags = lStrSpsFlags + "P"
        If mSrcUnit.mSpsFlags.mHasU Then lStrSpsFlags = lStrSpsFlags + "U"
        If mSrcUnit.mSpsFlags.mHasIbgn Then lStrSpsFlags = lStrSpsFlags + "I"
        ' The flags go into slot 15, or slot 17 from archive type 128 up. Type 64 shifts every
        ' slot by one and puts a blank in the first. A value of "-1" marks a move whose last and
        ' current point numbers are equal. For example, archive 128 and type 2 with points 5 and 5
        ' give mParas(17) = flags, mParas(18) = "5" and mParas(19) = "-1".
        Dim lMovIndex As Integer = 15
        If mArchivType >= 128 Then lMovIndex = 17

        If mMovType = 64 Then
            mSrcUnit.mParas(lMovIndex) = " "
            mSrcUnit.mParas(lMovIndex + 1) = lStrSpsFlags
            mSrcUnit.mParas(lMovIndex + 2) = lLastPtNr.ToString
            If lLastPtNr = lActPtNr Then
                mSrcUnit.mParas(lMovIndex + 3) = "-1"
            Else
                mSrcUnit.mParas(lMovIndex + 3) = lActPtNr.ToString
            End If
        Else
            mSrcUnit.mParas(lMovIndex) = lStrSpsFlags
            mSrcUnit.mParas(lMovIndex + 1) = lLastPtNr.ToString
            If lLastPtNr = lActPtNr Then
                mSrcUnit.mParas(lMovIndex + 2) = "-1"
            Else
                mSrcUnit.mParas(lMovIndex + 2) = lActPtNr.ToString
            End If
        End If

        ' Runs after the slots are written, so the values and the view text see the new point
        ' numbers.
        setMovValuesOfSrcUnit()

        createViewPart()
        Return True
    End Function

    Public Overrides Function setSpsCallCounterPara(ByRef spsCallCounter As Integer) As Boolean

        ' Type 64 moves the counter slot from 20 to 21, matching the one-slot shift in
        ' updateFooter.
        Dim lOffset As Integer = 0
        If mMovType = 64 Then lOffset = 1

        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            spsCallCounter = spsCallCounter + 1
            If mSrcUnit.mSpsFlags.mHasAnaDelay Then
                Dim lCounterStr As String = "0"
                ' Pads the counter with zeros to five characters and puts the next counter in
                ' front. Counter 7 gives "00007" and "800007"; counter 12 gives "00012" and
                ' "1300012".
                While (lCounterStr.Length + spsCallCounter.ToString.Length < 5)
                    lCounterStr = lCounterStr + "0"
                End While
                lCounterStr = lCounterStr + spsCallCounter.ToString
                Dim lSpsCounter As Integer = spsCallCounter + 1

                mSrcUnit.mParas(20 + lOffset) = lSpsCounter.ToString + lCounterStr

            Else
                mSrcUnit.mParas(20 + lOffset) = spsCallCounter.ToString
            End If
        Else
            ' "-1" in the slot means the statement has no trigger call.
            mSrcUnit.mParas(20 + lOffset) = "-1"
        End If

    End Function

    Function handleSpsFertigAnaRow() As Boolean

        ' Two different flags are tested, mSpsFlags.mHasAnaDelay and mSrcUnit.mHasAnaDelay, so
        ' either line, both or neither may be emitted.
        If mSrcUnit.mSpsFlags.mHasAnaDelay Then
            Dim lSrcUnit As New SrcUnit("         SPS_FERTIG_ANA=FALSE")
            mFooter.mSrcUnits.Add(lSrcUnit)
        End If

        If mSrcUnit.mHasAnaDelay Then
            Dim lSrcUnit As New SrcUnit("         ANA_DEL_AKTIV2=FALSE")
            mFooter.mSrcUnits.Add(lSrcUnit)
        End If

        Return True
    End Function

    Public Overrides Function handleSpsTrigCallRow(ByVal spsCallCounter As Integer) As Boolean

        ' No trigger line is built for type 64; handleLinSuchenTrigCall is called separately in
        ' updateFooter.
        If mSrcUnit.mSpsFlags.mHasSpsTrig AndAlso mMovType <> 64 Then
            Dim lStrCounter As String
            Dim lAdditional As String = ""

            If mSrcUnit.mSpsFlags.mHasAnaDelay = False Then
                ' With the VE flag, a macro and no repeat macro, the counter is the expression
                ' "n+10000*UES_RES". With the VE flag alone it is 10000+n, so n = 3 gives
                ' SPS_TRIG(10003) plus the timeout. In every other case, including an analog
                ' delay, it is n.
                If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
                    lStrCounter = spsCallCounter & "+10000*UES_RES"
                ElseIf mSrcUnit.mSpsFlags.mVeFlag Then
                    lStrCounter = (10000 + spsCallCounter).ToString
                    lAdditional = " UP_TIME_OUT=SPS_TIMEOUT"
                Else
                    lStrCounter = spsCallCounter.ToString
                End If

            Else
                lStrCounter = spsCallCounter.ToString
            End If


            Dim lDelayStr As String = "0"
            ' A nonzero mParas(15) becomes a negative delay with a "0" appended, so "25" gives
            ' DELAY=-250.
            If mSrcUnit.mParas(15) <> 0 Then
                lDelayStr = "-" + mSrcUnit.mParas(15) + "0"
            End If

            Dim lSpsCallRow As String = "         TRIGGER WHEN DISTANCE=1 DELAY=" + lDelayStr + " DO SPS_TRIG(" + lStrCounter + ") PRIO=-1" + lAdditional
            Dim lSrcUnit As New SrcUnit(lSpsCallRow)
            mFooter.mSrcUnits.Add(lSrcUnit)


        End If
        Return True
    End Function

    Function handleSpsTrigCallAnaDelayRow(ByVal spsCallCounter As Integer) As Boolean

        If Not mSrcUnit.mSpsFlags.mHasAnaDelay Then Return True

        If mSrcUnit.mSpsFlags.mHasSpsTrig AndAlso mMovType <> 64 Then
            ' Uses counter n+1, the second number that setSpsCallCounterPara places in front for
            ' analog delays.
            Dim lSpsCounter As Integer = spsCallCounter + 1

            Dim lAnazCall As Boolean = mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro
            Dim lStrCounter As String
            Dim lAddToSpsCall As Integer = 0

            ' Past the guard mHasAnaDelay is True, so only the 20000 case (no VE flag) or the
            ' 30000 case (VE flag) can apply. For example, n = 3 without the VE flag gives
            ' SPS_TRIG(20004).
            If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasAnaDelay = False Then
                lAddToSpsCall = 10000
            ElseIf mSrcUnit.mSpsFlags.mVeFlag = False And mSrcUnit.mSpsFlags.mHasAnaDelay Then
                lAddToSpsCall = 20000
            ElseIf mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasAnaDelay Then
                lAddToSpsCall = 30000
            End If

            If lAnazCall Then
                lStrCounter = lSpsCounter & "+" + lAddToSpsCall.ToString + "*UES_RES"
            Else
                lStrCounter = (lAddToSpsCall + lSpsCounter).ToString
            End If

            Dim lDelayStr As String = "0"
            If mSrcUnit.mParas(15) <> 0 Then
                lDelayStr = "-" + mSrcUnit.mParas(15) + "0"
            End If

            Dim lSpsCallRow As String = "         TRIGGER WHEN DISTANCE=1 DELAY=0" + " DO SPS_TRIG(" + lStrCounter + ") PRIO=-1"
            Dim lSrcUnit As New SrcUnit(lSpsCallRow)
            mFooter.mSrcUnits.Add(lSrcUnit)

        End If

        Return True
    End Function

    Function handleWaitSpsFertigAnaRow() As Boolean
        With mSrcUnit.mSpsFlags
            Dim lAddSpsAnaDelay As Boolean = False
            ' A wait line is needed only with an analog delay, and only when the VE flag is off,
            ' the type is 64, or a macro or repeat macro is present.
            If .mVeFlag = False Or mMovType = 64 Or .mHasMakro = True Or .mHasRepeatMakro Then
                lAddSpsAnaDelay = True
            End If

            Dim lSrcUnit As SrcUnit = Nothing
            If lAddSpsAnaDelay AndAlso .mHasAnaDelay Then
                ' Without a trigger there is nothing to wait for, so WAIT FOR TRUE is emitted
                ' instead.
                If .mHasSpsTrig Then
                    lSrcUnit = New SrcUnit("         WAIT FOR SPS_FERTIG_ANA")
                Else
                    lSrcUnit = New SrcUnit("         WAIT FOR TRUE")
                End If
                mFooter.mSrcUnits.Add(lSrcUnit)
            End If
        End With
        Return True

    End Function

    Overrides Function handleUsrAdvRows(ByVal aUserIniFile As UserIniFile) As Boolean

        If mSrcUnit.mSpsFlags.mHasUsr Then
            ' Each child line classified as user type adds its own lines, in child order.
            For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(lSrcUnit.mStartLine) = SpsUnit.SpsTypes.userType Then
                    'Statt file auf existenz zu prüfen aufrufen und das Ergebnis verarbeiten
                    If TypeOf aUserIniFile Is UserIniFile Then
                        ' The VKRC83 archive type is fixed here, whatever mArchivType holds.
                        Dim lUserSpsUnit As New UserSpsUnit83(lSrcUnit, mMainForm, Globals.ArchivTypes.VKRC83, SpsUnit.SpsTypes.userType)
                        Dim lParaLine As String = lUserSpsUnit.createParaLine()

                        Dim lFooterLines As List(Of SrcUnitBase) = lUserSpsUnit.getUserAdvLines(lParaLine)
                        mFooter.mSrcUnits.AddRange(lFooterLines)
                    Else
                        Throw New Exception("Missing vw_User.Ini File")

                    End If
                End If
            Next

        End If
        Return True
    End Function

    Public Overrides Function handleUsrMainRows(ByVal aUserIniFile As UserIniFile) As Boolean

        If mSrcUnit.mSpsFlags.mHasUsr Then
            ' Unlike handleUsrAdvRows, this throws as soon as the user flag is set and no ini
            ' object was passed, even if no child is of user type.
            If aUserIniFile Is Nothing Then Throw New Exception("Missing vw_User.ini")

            For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(lSrcUnit.mStartLine) = SpsUnit.SpsTypes.userType AndAlso TypeOf aUserIniFile Is UserIniFile Then
                    'Statt file auf existenz zu prüfen aufrufen und das Ergebnis verarbeiten

                    Dim lUserSpsUnit As New UserSpsUnit83(lSrcUnit, mMainForm, Globals.ArchivTypes.VKRC83, SpsUnit.SpsTypes.userType)
                    Dim lParaLine As String = lUserSpsUnit.createParaLine()
                    Dim lFooterLines As List(Of SrcUnitBase) = lUserSpsUnit.getUserMainLines(lParaLine)

                    mFooter.mSrcUnits.AddRange(lFooterLines)
                End If
            Next
        End If
        Return True
    End Function

    Overrides Function handleBsParaRows() As Boolean
        If mSrcUnit.mSpsFlags.mHasBs Then

            ' Only res and sAna child lines add rows; other types are skipped. Each one gets a new
            ' SpsUnit built from the child line, separate from mSpsUnit.
            For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                Dim lSpsType As Integer = mSpsUnit.getSpsType(lSrcUnit.mStartLine)

                If lSpsType = SpsUnit.SpsTypes.resType Then
                    Dim lSpsUnit As New SpsUnit(lSrcUnit, mMainForm, mArchivType)
                    ' Übergeben ob geswitcht werden muss
                    lSpsUnit.handleBsSps(mSrcUnit.mSpsFlags.mSchaltpktErlaubt)
                    Dim lBsSrcUnit As SrcUnit = lSpsUnit.createBsParaRow83()
                    mFooter.mSrcUnits.Add(lBsSrcUnit)
                ElseIf lSpsType = SpsUnit.SpsTypes.sAnaType Then

                    Dim lSpsUnit As New SpsUnit(lSrcUnit, mMainForm, mArchivType)
                    lSpsUnit.handleBsAnaSps(mSrcUnit.mSpsFlags.mSchaltpktErlaubt)  'Muss bereits zuvor Zeile gesplittet werden
                    ' An sAna line can produce several rows, so these are added as a range.
                    Dim lBsLines As List(Of SrcUnitBase) = lSpsUnit.createBsAnaParaRows83

                    mFooter.mSrcUnits.AddRange(lBsLines)
                End If
            Next

        End If
        Return True
    End Function



End Class
