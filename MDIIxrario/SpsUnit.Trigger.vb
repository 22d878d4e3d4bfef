' Turns trigger-style rows ("VERR ... AUS", "IBG group . criterion", "Trigger n : Wenn ... dann",
' user macro rows) into fold start lines, generated trigger rows and child units on mSrcUnit. Each
' kind follows one pattern: a get...Paras method tokenises the row into mSpsParas, a
' create...ViewPart method rebuilds display text from those tokens, and a create...Trig method
' turns them into program text. The handle...S, handle...M and plain handle... variants differ in
' fold indentation, the %{SE}/%{E} marker, the "1: " prefix and whether mSrcUnit.mSrcUnits is
' replaced. mSpsParas is shared state: it is cleared and refilled by every parse, so the view and
' trigger builders must run right after the matching parse.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Collections.Generic
Imports System.Text

Partial Public Class SpsUnit


#Region "User Function"

    ''' <summary>
    ''' Hands the row to a UserSpsUnit83 or UserSpsUnit8, chosen by archive type, after storing it
    ''' as mSrcUnit's start line. The helper runs start line, then parameter line, then trigger
    ''' line, with the parameter line's result passed to the last step. The macro step and trigger
    ''' flags are copied across. If the matching ini setting is Nothing or not a UserIniFile,
    ''' FTBNoUserini is thrown.
    ''' </summary>
    Public Function handleUserSM(ByVal aRow As String) As Boolean
        If (mArchivType >= Globals.ArchivTypes.VKRC83) Then
            If TypeOf (mMainForm.mIoSettings.mMakroUserSIniFile83) Is UserIniFile Then
                mSrcUnit.mStartLine = aRow
                Dim lUserSpsUnit As New UserSpsUnit83(mSrcUnit, mMainForm, Globals.ArchivTypes.VKRC83, SpsTypes.users)
                lUserSpsUnit.mIsMakroStep = mIsMakroStep
                lUserSpsUnit.mIsMakroTrigger = mIsMakroTrigger
                lUserSpsUnit.mGap1 = "      "
                lUserSpsUnit.createStartLineM()
                Dim lMyNewValue As String = lUserSpsUnit.createParaLine()
                lUserSpsUnit.createUserTrigLineMS(lMyNewValue)
            Else
                Throw New Exception(MyLocals.FTBNoUserini)
            End If
        Else
            If TypeOf (mMainForm.mIoSettings.mMakroUserSIniFile8) Is UserIniFile Then
                mSrcUnit.mStartLine = aRow
                Dim lUserSpsUnit As New UserSpsUnit8(mSrcUnit, mMainForm, Globals.ArchivTypes.VKRC8, SpsTypes.users)
                lUserSpsUnit.mIsMakroStep = mIsMakroStep
                lUserSpsUnit.mIsMakroTrigger = mIsMakroTrigger
                lUserSpsUnit.mGap1 = "      "
                lUserSpsUnit.createStartLineM()
                Dim lMyNewValue As String = lUserSpsUnit.createParaLine()
                lUserSpsUnit.createUserTrigLineMS(lMyNewValue)
            Else
                Throw New Exception(MyLocals.FTBNoUserini)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same sequence as handleUserSM but for the R user variant: it reads the R ini settings,
    ''' builds SpsTypes.userr units and ends with createUserTrigLineMR. It does not copy the macro
    ''' step or trigger flags.
    ''' </summary>
    Public Function handleUserRM(ByVal aRow As String) As Boolean
        If (mArchivType >= Globals.ArchivTypes.VKRC83) Then
            If TypeOf (mMainForm.mIoSettings.mMakroUserRIniFile83) Is UserIniFile Then
                mSrcUnit.mStartLine = aRow
                Dim lUserSpsUnit As New UserSpsUnit83(mSrcUnit, mMainForm, Globals.ArchivTypes.VKRC83, SpsTypes.userr)
                lUserSpsUnit.mGap1 = "      "
                lUserSpsUnit.createStartLineM()
                Dim lMyNewValue As String = lUserSpsUnit.createParaLine()
                lUserSpsUnit.createUserTrigLineMR(lMyNewValue)
            Else
                Throw New Exception(MyLocals.FTBNoUserini)
            End If
        Else
            If TypeOf (mMainForm.mIoSettings.mMakroUserRIniFile8) Is UserIniFile Then
                mSrcUnit.mStartLine = aRow
                Dim lUserSpsUnit As New UserSpsUnit8(mSrcUnit, mMainForm, Globals.ArchivTypes.VKRC8, SpsTypes.userr)
                lUserSpsUnit.mGap1 = "      "
                lUserSpsUnit.createStartLineM()
                Dim lMyNewValue As String = lUserSpsUnit.createParaLine()
                lUserSpsUnit.createUserTrigLineMR(lMyNewValue)
            Else
                Throw New Exception(MyLocals.FTBNoUserini)
            End If
        End If
    End Function

#End Region

#Region "VERR AUS"

    ''' <summary>
    ''' Fills mSpsParas as ["VERR", number, criterion, "AUS"]. Parsing starts at index 6 of the
    ''' trimmed row, which is the length of "VERR. " as createVerrAusViewPart writes it. The
    ''' trailing keyword must read AUS in any letter case, else SUAusExp is thrown;
    ''' unerwarteteZeichen then checks whatever follows it.
    ''' </summary>
    Public Function getVerrAusSpsParas(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim lMyNewValue As String
        mSpsParas.Clear()
        aRow = aRow.Trim()
        mSpsParas.Add("VERR")

        i = 6
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        ' Only the single character found after the blanks is taken and range-checked to 1..8, so
        ' a two-digit number contributes just its first digit.
        lMyNewValue = aRow(i)
        lMyNewValue = parseInteger(lMyNewValue, 1, 8)
        mSpsParas.Add(lMyNewValue)

        ' Skip to the ':' and past it and its blanks. The criterion is the following run of
        ' non-blank characters.
        lMyNewValue = ""
        For i = i To aRow.Length - 1
            If aRow(i) = ":" Then Exit For
        Next
        i = i + 1

        'skip Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        'Das Kriterium
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            lMyNewValue = lMyNewValue & aRow(i)
        Next
        mSpsParas.Add(lMyNewValue)

        lMyNewValue = ""

        ' Jump to the first gZeichen character after the criterion and collect the run of gZeichen
        ' characters, which must spell AUS.
        For i = i To aRow.Length - 1
            If gZeichen.Contains(aRow(i)) Then Exit For
        Next

        For i = i To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then
                Exit For
            Else
                lMyNewValue = lMyNewValue & aRow(i)
            End If
        Next

        lMyNewValue = lMyNewValue.ToUpper()
        If lMyNewValue <> "AUS" Then
            Throw New Exception(MyLocals.SUAusExp)
        End If
        mSpsParas.Add(lMyNewValue)

        Me.unerwarteteZeichen(i, aRow)
        Return True
    End Function

    ''' <summary>
    ''' Builds the single trigger row from the number in mSpsParas(1). For example, number 3 gives
    ''' mGap1 &amp; "VW (#VERR_AUS, TRUE, 3)". Earlier trigger rows are discarded first.
    ''' </summary>
    Public Function createVerrAusTrigRow() As Boolean

        mSrcUnit.mTrigRows.Clear()

        Dim lMyNewRow As String = mGap1 & "VW (#VERR_AUS, TRUE, "

        lMyNewRow &= mSpsParas(1) & ")"

        Dim lNewUnit As New SrcUnit(lMyNewRow)
        mSrcUnit.mTrigRows.Add(lNewUnit)
        Return True
    End Function

    Public Function createVerrAusViewPart() As String
        ' Reproduces the accepted input form, e.g. "VERR. 3 : crit : AUS". That text is what
        ' getVerrAusSpsParas parses back, starting at index 6.
        Dim lMyNewValue = "VERR. " & mSpsParas(1) & " : " & mSpsParas(2)
        lMyNewValue = lMyNewValue & " : AUS"
        Return lMyNewValue
    End Function

    ''' <summary>
    ''' The deeper "S" variant uses six-blank indentation and the %{SE} marker. Like
    ''' handleVerrAusSpsM, it makes the generated trigger rows the fold's only children.
    ''' </summary>
    Public Function handleVerrAusSpsS(ByVal aRow As String) As Boolean
        Dim lViewPart As String

        getVerrAusSpsParas(aRow)

        lViewPart = createVerrAusViewPart()

        mSrcUnit.mStartLine = "      ;FOLD " & lViewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:" & lViewPart & ", 3: VERR"
        createVerrAusTrigRow()

        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function

    ''' <summary>
    ''' Same as handleVerrAusSpsS apart from three-blank indentation and the %{E} marker.
    ''' </summary>
    Public Function handleVerrAusSpsM(ByVal aRow As String) As Boolean
        Dim lViewPart As String

        getVerrAusSpsParas(aRow)

        lViewPart = createVerrAusViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & lViewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VVERR %P 2:" & lViewPart & ", 3: VERR"
        createVerrAusTrigRow()

        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True
    End Function

    ''' <summary>
    ''' Leading numbering characters are stripped before parsing. The fold line gets mGap0 and a "1:
    ''' " prefix. Unlike the S/M variants, mSrcUnit.mSrcUnits is left untouched, so the new row
    ''' exists only in mTrigRows.
    ''' </summary>
    Public Function handleVerrAusSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim lCreateRow As String
        Dim lViewPart As String

        'trennen in Nummerierung und eliminieren Leerzeichen
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        ' If every character is a numbering character, i equals the length and Substring yields an
        ' empty string.
        lCreateRow = aRow.Substring(i)

        getVerrAusSpsParas(lCreateRow)

        lViewPart = createVerrAusViewPart()

        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & lViewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VVERR %P 2:" & lViewPart & ",3:VERR"
        Return createVerrAusTrigRow()
    End Function

#End Region

#Region "Ibus A"
    ''' <summary>
    ''' Fills mSpsParas as ["IBG", group, criterion, logic tokens...]. The leading gZeichen run must
    ''' read IBG in any case (SUIgbExp otherwise), and a '.' must separate group and criterion
    ''' (SUPointExp otherwise). The group is checked to 1..255 and the criterion to 0..512.
    ''' getLogicPara appends the logic tokens from the current position, so they start at index 3.
    ''' </summary>
    Public Function getIbusASpsParas(ByVal aRow As String) As Boolean
        Dim lMyNewValue As String = ""
        Dim i As Integer

        mSpsParas.Clear()

        'IBUS
        For i = 0 To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then
                Exit For
            Else
                lMyNewValue = lMyNewValue & aRow(i)
            End If
        Next
        lMyNewValue = lMyNewValue.ToUpper()
        If lMyNewValue <> "IBG" Then
            Throw New Exception(MyLocals.SUIgbExp)
        End If
        mSpsParas.Add(lMyNewValue)

        'Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        'Groupe
        lMyNewValue = ""

        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then
                Exit For
            Else
                lMyNewValue = lMyNewValue & aRow(i)
            End If
        Next
        parseInteger(lMyNewValue, 1, 255)
        mSpsParas.Add(lMyNewValue)

        'Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        If aRow(i) <> "." Then Throw New Exception(MyLocals.SUPointExp)

        'Blank
        For i = i + 1 To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next

        'Das Kriterium
        lMyNewValue = ""

        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then
                Exit For
            Else
                lMyNewValue = lMyNewValue & aRow(i)
            End If
        Next
        ' Unlike the group check above, the criterion is replaced by parseInteger's return value
        ' before being stored.
        lMyNewValue = parseInteger(lMyNewValue, 0, 512)
        mSpsParas.Add(lMyNewValue)

        Me.getLogicPara(i, aRow)

        Me.unerwarteteZeichen(i, aRow)
        Return True
    End Function

    ''' <summary>
    ''' Example: with group 2, criterion 17 and logic tokens that getLogicTrigPart renders as X, the
    ''' row is mGap1 &amp; "VW (#IBS_CHANGE,TRUE,2,17,,,X)". The three commas leave the middle
    ''' arguments empty.
    ''' </summary>
    Public Function createIbusATrigRows() As Boolean

        mSrcUnit.mTrigRows.Clear()

        Dim lMyNewRow As String = mGap1 & "VW (#IBS_CHANGE,TRUE,"

        lMyNewRow &= mSpsParas(1) & ","
        lMyNewRow &= mSpsParas(2) & ",,,"

        ' Logic tokens begin at index 3 because indices 0 to 2 hold "IBG", the group and the
        ' criterion.
        lMyNewRow &= getLogicTrigPart(3) & ")"

        Dim lNewUnit As New SrcUnit(lMyNewRow)
        mSrcUnit.mTrigRows.Add(lNewUnit)

        Return True
    End Function
    ''' <summary>
    ''' Produces e.g. "IBG 2 . 17 " followed by the logic tokens, with spaces added around '&amp;'
    ''' and '+'.
    ''' </summary>
    Public Function createIbusAViewPart() As String
        Dim lMyNewValue As String
        lMyNewValue = mSpsParas(0) & " " & mSpsParas(1)
        lMyNewValue &= " . "
        lMyNewValue &= mSpsParas(2) & " "

        lMyNewValue &= getLogicViewPart(3)

        Return lMyNewValue
    End Function

    ''' <summary>
    ''' Six-blank, %{SE} form. The trigger rows replace the fold's children, as in handleIbusASpsM.
    ''' </summary>
    Public Function handleIbusASpsS(ByVal aRow As String) As Boolean
        Dim lMyNewRow As String

        getIbusASpsParas(aRow)

        lMyNewRow = createIbusAViewPart()

        mSrcUnit.mStartLine = "      ;FOLD " & lMyNewRow & " ;%{SE}%MKUKATPVW %CVW_SPS %VIBG  %P 2:" & lMyNewRow & ", 3: IBG "

        createIbusATrigRows()

        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True

    End Function
    Public Function handleIbusASpsM(ByVal aRow As String) As Boolean
        Dim lMyNewRow As String

        getIbusASpsParas(aRow)

        lMyNewRow = createIbusAViewPart()

        mSrcUnit.mStartLine = "   ;FOLD " & lMyNewRow & " ;%{E}%MKUKATPVW %CVW_SPS %VIBG  %P 2:" & lMyNewRow & ", 3: IBG "

        createIbusATrigRows()

        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)

        Return True

    End Function

    ''' <summary>
    ''' Numbered-row form: strips the numbering, uses mGap0 and the "1: " prefix, and leaves
    ''' mSrcUnit.mSrcUnits as it was.
    ''' </summary>
    Public Function handleIbusASps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim lCreateRow As String
        Dim lViewPart As String

        'trennen in Nummerierung und eliminieren Leerzeichen
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        lCreateRow = aRow.Substring(i)

        getIbusASpsParas(lCreateRow)

        lViewPart = createIbusAViewPart()

        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & lViewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VIBG  %P 2:" & lViewPart & ",3:IBG "

        Return createIbusATrigRows()
    End Function

#End Region

#Region "Trigger Separates File"

    ''' <summary>
    ''' Keeps only units whose getSpsType result is -1, 41 or 35, and replaces the caller's list
    ''' through ByRef. Every element must be a SrcUnit, because the For Each variable is typed
    ''' SrcUnit and any other SrcUnitBase fails the cast.
    ''' </summary>
    Public Function clearTriggerSps(ByRef aSrcUnits As List(Of SrcUnitBase)) As Boolean
        Dim lFiltertUnits As New List(Of SrcUnitBase)

        For Each lSrcUnit As SrcUnit In aSrcUnits
            Dim lMyNewValue As Integer = getSpsType(lSrcUnit.mStartLine)
            If lMyNewValue = -1 Or lMyNewValue = 41 Or lMyNewValue = 35 Then
                lFiltertUnits.Add(lSrcUnit)
            End If
        Next
        aSrcUnits = lFiltertUnits

    End Function

    ''' <summary>
    ''' Searches three levels deep: a top unit mentioning "Makro Schrittkette", then a child whose
    ''' start line has "{H}", then a grandchild containing "SWITCH". Results from several matches
    ''' are concatenated; with no match the result is "".
    ''' </summary>
    Public Function getSchwitchCon(ByVal allSrcUnits As List(Of SrcUnitBase)) As String
        Dim lMyNewValue As String = ""
        For Each lSrcUnit As SrcUnit In allSrcUnits
            If lSrcUnit.mStartLine.Contains("Makro Schrittkette") Then
                For Each lSrcUnit2 As SrcUnit In lSrcUnit.mSrcUnits
                    If lSrcUnit2.mStartLine.Contains("{H}") Then
                        For Each lSrcUnit3 As SrcUnit In lSrcUnit2.mSrcUnits
                            If lSrcUnit3.mStartLine.Contains("SWITCH") Then

                                Dim i = lSrcUnit3.mStartLine.IndexOf("SWITCH")

                                If i <> -1 Then
                                    ' Skips the six letters of SWITCH plus one separator, then
                                    ' keeps every later non-blank character. For example, "
                                    ' SWITCH nStep" gives IndexOf 3, starts at 10 and returns
                                    ' "nStep".
                                    i = i + 7

                                    For i = i To lSrcUnit3.mStartLine.Length - 1

                                        If lSrcUnit3.mStartLine(i) <> " "c Then
                                            lMyNewValue = lMyNewValue & lSrcUnit3.mStartLine(i)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next
        Return lMyNewValue
    End Function

#End Region

#Region "Trigger"

    ''' <summary>
    ''' The trigger number in the row must equal aNextTriggerNo as text, so "05" does not match "5".
    ''' Parsing fills mSpsParas and getDefaultTriggerRow then rebuilds mSrcUnit from it.
    ''' </summary>
    Public Function handleTriggerRow(ByVal aRow As String, ByVal aNextTriggerNo As String) As Boolean
        getTriggerParas(aRow, aNextTriggerNo)
        getDefaultTriggerRow()
    End Function

    ''' <summary>
    ''' Rebuilds mSrcUnit as a TRIGGER fold holding one hidden "{H}" sub-fold. The sub-fold has an
    ''' interrupt declaration, an INTERRUPT ON or OFF line and a "CASE 2; Action" line. The
    ''' interrupt number is "3" followed by the trigger number: trigger 5 gives "GLOBAL INTERRUPT
    ''' DECL 35 WHEN ... DO MAKROTRIGGER(2,5)".
    ''' </summary>
    Private Function getDefaultTriggerRow() As Boolean
        mSrcUnit.mSrcUnits.Clear()

        Dim lViewPart = createTriggerViewPart()

        mSrcUnit.mStartLine = "   ;FOLD " & lViewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VTRIGGER %P 2:" & lViewPart & ", 3: TRIGGER"
        mSrcUnit.mEndLine = "   ;ENDFOLD"

        Dim lSubUnit As New SrcUnit("      ;FOLD ;%{H}")
        lSubUnit.mEndLine = "      ;ENDFOLD"

        Dim lLogicPart As String = getLogicTrigPart(3)
        ' getLogicTrigPart starts at index 3, right after "Trigger", the number and "Wenn". It
        ' stops at the first unrecognised token, so the trailing "dann" is not emitted.
        lSubUnit.mSrcUnits.Add(New SrcUnit("         GLOBAL INTERRUPT DECL 3" & mSpsParas(1) & " WHEN " & lLogicPart & " DO MAKROTRIGGER(2," & mSpsParas(1) & ")"))
        ' If the first condition token is EIN or AUS, the interrupt is declared but switched off;
        ' otherwise it is switched on.
        If mSpsParas(3) = "EIN" Or mSpsParas(3) = "AUS" Then
            lSubUnit.mSrcUnits.Add(New SrcUnit("         INTERRUPT OFF 3" & mSpsParas(1)))
        Else
            lSubUnit.mSrcUnits.Add(New SrcUnit("         INTERRUPT ON 3" & mSpsParas(1)))
        End If

        lSubUnit.mSrcUnits.Add(New SrcUnit("         CASE 2; Action"))

        mSrcUnit.mSrcUnits.Add(lSubUnit)

        Return True
    End Function

    ''' <summary>
    ''' Shows only the first condition operand. For example, mSpsParas(3) "!" with (4) "E" and (5)
    ''' "12" gives "Trigger 5 : Wenn !E12 dann    "; without "!", only (3) and (4) are shown.
    ''' </summary>
    Private Function createTriggerViewPart() As String
        Dim lViewPart = "Trigger " & mSpsParas(1)
        lViewPart = lViewPart & " : Wenn " & mSpsParas(3) & mSpsParas(4)
        If mSpsParas(3) = "!" Then lViewPart += mSpsParas(5)

        lViewPart = lViewPart & " dann    "

        Return lViewPart
    End Function

    ''' <summary>
    ''' Expects "Trigger &lt;n&gt; : Wenn &lt;logic&gt; dann" and leaves mSpsParas as ["Trigger", n,
    ''' "Wenn", logic tokens..., "dann"]. Each missing piece throws an exception naming what was
    ''' expected.
    ''' </summary>
    Private Sub getTriggerParas(ByVal aRow As String, ByVal aNextTrigNo As String)
        Dim i As Integer
        Dim lZiffern As String
        mSpsParas.Clear()
        i = 0

        i = aRow.IndexOf("Trigger")
        If i = -1 Then Throw New Exception("'Trigger' erwartet")
        ' Moves past the seven letters of "Trigger" and one separator.
        i = i + 8
        mSpsParas.Add("Trigger")

        'skip Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        'Nummer
        lZiffern = "0123456789"
        Dim lMyNewValue As String = ""
        For i = i To aRow.Length - 1
            If Not lZiffern.Contains(aRow(i)) Then Exit For
            lMyNewValue = lMyNewValue & (aRow(i))
        Next
        If lMyNewValue <> aNextTrigNo Then Throw New Exception("Trigger " & aNextTrigNo & " erwartet")
        mSpsParas.Add(lMyNewValue)

        'skip Blank
        For i = i To aRow.Length - 1
            If (aRow(i) <> " ") Then Exit For
        Next

        'check ":"
        If aRow(i) <> ":" Then Throw New Exception("':' erwartet")
        i = i + 1

        'skip Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        ' Characters are accumulated and compared with "Wenn" after each step. The text must
        ' therefore begin exactly with "Wenn", case-sensitive; otherwise the accumulation never
        ' matches and the exception below is thrown.
        lMyNewValue = ""
        Dim lFounded = False
        For i = i To aRow.Length - 1
            lMyNewValue = lMyNewValue & aRow(i)
            If lMyNewValue = "Wenn" Then
                lFounded = True
                mSpsParas.Add(lMyNewValue)
                Exit For
            End If
        Next
        If Not lFounded Then Throw New Exception("'Wenn' erwartet")

        i = i + 1

        ' getLogicPara starts just past "Wenn". The search for "dann" then continues from whatever
        ' i holds afterwards.
        getLogicPara(i, aRow)

        lMyNewValue = ""
        lFounded = False
        'skip Blank
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next

        ' Same exact-prefix matching as for "Wenn".
        For i = i To aRow.Length - 1
            lMyNewValue = lMyNewValue & aRow(i)
            If lMyNewValue = "dann" Then
                lFounded = True
                mSpsParas.Add("dann")
                Exit For
            End If
        Next

        If Not lFounded Then Throw New Exception("'dann' erwartet")

    End Sub
#End Region

#Region "Get Parts"

#Region "Analog Parts"

    ''' <summary>
    ''' Reads operand groups from mSpsParas starting at i: a type, a value and an optional operator.
    ''' Each group advances i by 3, counting the 2 added below plus the loop step. When the entry
    ''' after a value is not an rZeichen operator, i is left on that entry and the text built so far
    ''' is returned. Because i is ByRef, the caller continues from there.
    ''' </summary>
    Public Function createAnalogTrigPart(ByRef i As Integer) As String
        Dim lMyNewValue As String = ""
        Dim lOperators As String = "+-*"
        For i = i To mSpsParas.Count - 1
            If mSpsParas(i) = AnalogTypes(0) Then
                If mArchivType < Globals.ArchivTypes.VKRC8 Then
                    ' For archive types below VKRC8, a negative constant is wrapped in brackets:
                    ' "-5" becomes "(-5)".
                    If mSpsParas(i + 1)(0) = "-" Then
                        lMyNewValue = lMyNewValue & "(" & mSpsParas(i + 1) & ")"
                    Else
                        lMyNewValue = lMyNewValue & mSpsParas(i + 1)
                    End If
                Else
                    lMyNewValue = lMyNewValue & mSpsParas(i + 1)
                End If
            Else
                For k = 1 To AnalogVariable.Length - 1
                    If mSpsParas(i) = AnalogTypes(k) Then
                        lMyNewValue = lMyNewValue & String.Format(AnalogVariable(k), mSpsParas(i + 1))
                        Exit For
                    End If
                Next
            End If
            ' Operators in "+-*" get a space on each side; other rZeichen operators are appended
            ' directly.
            If i + 2 < mSpsParas.Count Then
                If rZeichen.Contains(mSpsParas(i + 2)) Then
                    Dim lSpace = False
                    If lOperators.Contains(mSpsParas(i + 2)) Then
                        lMyNewValue = lMyNewValue & " "
                        lSpace = True
                    End If
                    lMyNewValue = lMyNewValue & mSpsParas(i + 2)
                    If lSpace Then lMyNewValue = lMyNewValue & " "
                Else
                    i = i + 2
                    Return lMyNewValue
                End If
            End If
            i = i + 2
        Next
        Return lMyNewValue
    End Function
#End Region

#Region "Logic Parts"

    ''' <summary>
    ''' Renders an optional "!" as "NOT ", then formats one type/number pair with LogicVariable and
    ''' advances i past both. If no type matches, i stays after the "!" and only "NOT " or "" is
    ''' returned.
    ''' </summary>
    Public Function getLogicPart(ByRef i As Integer) As String
        Dim lMyNewValue As String = ""
        If mSpsParas(i) = "!" Then
            lMyNewValue = lMyNewValue + "NOT "
            i = i + 1
        End If

        For k = 0 To LogicTypes.Length - 1
            If mSpsParas(i) = LogicTypes(k) Then
                lMyNewValue = lMyNewValue & String.Format(LogicVariable(k), mSpsParas(i + 1))
                i = i + 2
                Exit For
            End If
        Next
        Return lMyNewValue
    End Function

    ''' <summary>
    ''' Translates tokens from i onward: "&amp;" becomes AND, "+" becomes OR, "!" becomes NOT,
    ''' brackets pass through, and each type/number pair is formatted with LogicVariable. It stops
    ''' at the first unrecognised token, leaving i on it; if every token is recognised, i ends at
    ''' Count.
    ''' </summary>
    Public Function getLogicTrigPart(ByRef i As Integer) As String
        Dim lMyNewValue = ""
        Dim lFound As Boolean
        For i = i To mSpsParas.Count - 1
            lFound = False
            If mSpsParas(i) = "&" Then
                lMyNewValue = lMyNewValue & " AND "
                lFound = True
            ElseIf mSpsParas(i) = "+" Then
                lMyNewValue = lMyNewValue & " OR "
                lFound = True
            ElseIf mSpsParas(i) = "(" Then
                lMyNewValue = lMyNewValue & "("
                lFound = True
            ElseIf mSpsParas(i) = "!" Then
                lMyNewValue = lMyNewValue & "NOT "
                lFound = True
            ElseIf mSpsParas(i) = ")" Then
                lMyNewValue = lMyNewValue & ")"
                lFound = True
            Else
                For k = 0 To LogicTypes.Length - 1
                    If mSpsParas(i) = LogicTypes(k) Then
                        lMyNewValue = lMyNewValue & String.Format(LogicVariable(k), mSpsParas(i + 1))
                        ' Together with the loop step, this skips both the type and its number.
                        i = i + 1
                        lFound = True
                        Exit For
                    End If
                Next
            End If
            If Not lFound Then Exit For
        Next
        Return lMyNewValue
    End Function

#End Region

    ''' <summary>
    ''' Joins tokens from paraIndex to endIndex without separators, padding '&amp;' and '+' with
    ''' spaces. For example, "E","5","&amp;","A","3" gives "E5 &amp; A3". An endIndex of 0 means the
    ''' last entry, so 0 cannot be requested as an explicit end.
    ''' </summary>
    Public Function getLogicViewPart(ByRef paraIndex As Integer, Optional ByVal endIndex As Integer = 0) As String
        Dim lOperators = "&+"
        Dim lMyNewValue = ""
        If endIndex = 0 Then endIndex = mSpsParas.Count - 1
        For paraIndex = paraIndex To endIndex
            Dim lIsOperator = False
            ' The length test is needed because String.Contains("") is true, so without it an
            ' empty token would be padded like an operator.
            If mSpsParas(paraIndex).Length > 0 And lOperators.Contains(mSpsParas(paraIndex)) Then
                lIsOperator = True
                lMyNewValue = lMyNewValue & " "
            End If
            lMyNewValue = lMyNewValue & mSpsParas(paraIndex)
            If lIsOperator Then
                lMyNewValue = lMyNewValue & " "
            End If
        Next
        Return lMyNewValue
    End Function
    ''' <summary>
    ''' Analog counterpart of getLogicViewPart: pads "+", "-", "/" and "*" with spaces. The "" test
    ''' serves the same purpose as the length test there.
    ''' </summary>
    Public Function getAnaViewPart(ByRef paraIndex As Integer, Optional ByVal endIndex As Integer = 0) As String
        Dim lOperators = "+-/*"
        Dim lMyNewValue = ""
        If endIndex = 0 Then endIndex = mSpsParas.Count - 1
        For paraIndex = paraIndex To endIndex
            Dim lIsOperator = False
            If mSpsParas(paraIndex) <> "" And lOperators.Contains(mSpsParas(paraIndex)) Then
                lIsOperator = True
                lMyNewValue = lMyNewValue & " "
            End If
            lMyNewValue = lMyNewValue & mSpsParas(paraIndex)
            If lIsOperator Then
                lMyNewValue = lMyNewValue & " "
            End If
        Next
        Return lMyNewValue
    End Function
#End Region

#Region "Para Analyse"

    ''' <summary>
    ''' Runs the same scan as getAnaPara, but i is ByVal and nothing is added to mSpsParas. This
    ''' lets a caller probe for an analog operand without moving its position.
    ''' </summary>
    Public Function isAnaPara(ByVal i As Integer, ByVal aParaBlock As String) As Boolean
        Dim lAnalogVarNumber As New StringBuilder(10)
        Dim lAnalogVarType As String = ""

        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next

        For i = i To aParaBlock.Length - 1
            If Not kZeichen.Contains(aParaBlock(i)) Then Exit For
            lAnalogVarType = lAnalogVarType & aParaBlock(i)
        Next

        'skip Blank
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next

        'Das Anologsignal
        For i = i To aParaBlock.Length - 1
            If Not aziffern.Contains(aParaBlock(i)) Then Exit For
            lAnalogVarNumber.Append(aParaBlock(i))
        Next

        ' A validation failure becomes False instead of an exception.
        Try
            validateAnaParas(lAnalogVarNumber.ToString(), lAnalogVarType.ToLower())
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Reads optional blanks, a kZeichen type and an aziffern number, advancing the caller's i past
    ''' them. It appends the lower-cased type and the number to mSpsParas; validateAnaParas
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function getAnaPara(ByRef i As Integer, ByVal aParaBlock As String) As Boolean
        Dim lAnalogVarNumber As New StringBuilder(10)
        Dim lAnalogVarType As String = ""

        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next

        For i = i To aParaBlock.Length - 1
            If Not kZeichen.Contains(aParaBlock(i)) Then Exit For
            lAnalogVarType = lAnalogVarType & aParaBlock(i)
        Next

        ' The type is stored before validation, and the number only after it passes.
        mSpsParas.Add(lAnalogVarType.ToLower())

        'skip Blank
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) <> " " Then Exit For
        Next

        'Das Anologsignal
        For i = i To aParaBlock.Length - 1
            If Not aziffern.Contains(aParaBlock(i)) Then Exit For
            lAnalogVarNumber.Append(aParaBlock(i))
        Next

        validateAnaParas(lAnalogVarNumber.ToString(), lAnalogVarType.ToLower())

        mSpsParas.Add(lAnalogVarNumber.ToString())
        Return True
    End Function

#End Region

End Class
