' Parses "BS" switching-action rows into the shared mSpsParas list and turns that list back into
' controller trigger rows and display text, in a digital family (A/F output driven by a logic
' expression) and an analog family (ana, ana_offs, bin, ana_vprop). A getBs*Paras call must run
' first: it clears and refills mSpsParas, and every create* and view method then reads it by fixed
' positions, with the switch point always at Count-2 and the delay at Count-1. Each "83" builder
' always emits PATH=, while its counterpart emits DISTANCE=1 when the switch point is "0". The
' handle* overloads either parse the block from getBackParaBlock or parse a given row and also
' write the fold start line into mSrcUnit.
Partial Public Class SpsUnit

#Region "Declarations"

#End Region

#Region "Bs Sps"

    ''' <summary>
    ''' Fills mSpsParas as "BS", the letter at index 3, the output number, the logic entries from
    ''' getLogicPara/getLogicParas, then switch point and delay. It returns True or throws. Example:
    ''' with "Schaltpkt: 20 [mm]: 50 [ms]", flag 2 adds "20" and "50"; flag 1 throws because 20 &gt;
    ''' 0; flag 0 throws because only "0" passes.
    ''' </summary>
    Public Function getBsSpsParas(ByVal aRow As String, ByVal schaltpktErlaubt As Integer) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("BS")
        Dim akt As Integer = 3
        Dim part As String = ""

        ' The letter is read at fixed index 3, so the row must have at least four characters
        ' before any check runs.
        If aRow(akt) = "A" Or aRow(akt) = "F" Then
            mSpsParas.Add(aRow(akt))
        Else
            Throw New Exception(MyLocals.SUAfExp)
        End If

        akt += 1

        ' Each scan reuses akt as its loop variable. When no character stops the loop, akt ends at
        ' aRow.Length, and later scans then do nothing.
        For akt = akt To aRow.Length - 1
            If Not ziffern.Contains(aRow(akt)) Then
                Exit For
            Else
                part += aRow(akt)
            End If
        Next akt
        ' The output number must fall between 1 and LogicLimits(3). The string returned by
        ' parseInteger is stored, not the raw digits.
        part = parseInteger(part, 1, LogicLimits(3))
        mSpsParas.Add(part)

        ' Moves akt onto "(" and then one past it, so getLogicPara starts on the first non-blank
        ' character inside the brackets.
        For akt = akt To aRow.Length - 1
            If aRow(akt) = "(" Then Exit For
        Next akt
        akt += 1

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt

        getLogicPara(akt, aRow)

        ' The "=" search starts wherever akt stands after getLogicPara.
        For akt = akt To aRow.Length - 1
            If aRow(akt) = "=" Then Exit For
        Next akt
        akt += 1

        Dim schKP As Integer
        ' Lowercasing the row accepts any casing of the keyword. Its index marks the end of the
        ' logic expression.
        schKP = aRow.ToLower().IndexOf("schaltpkt:")
        If schKP = -1 Then
            Throw New Exception(MyLocals.SUSchaltExp)
        End If

        ' Only the text between "=" and the keyword is parsed here. akt is not moved, so the next
        ' colon scan starts right after "=".
        getLogicParas(aRow.Substring(akt, schKP - akt))

        For akt = akt To aRow.Length - 1
            If aRow(akt) = ":" Then Exit For
        Next akt
        akt += 1
        part = ""

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt

        For akt = akt To aRow.Length - 1
            If Not aziffern.Contains(aRow(akt)) Then
                Exit For
            Else
                part += aRow(akt)
            End If
        Next akt
        part = parseInteger(part, -9999, 9999)

        ' Flag 0 allows only a zero switch point, flag 1 allows zero or negative values, and flag
        ' 2 allows any value in -9999..9999. Any other flag throws.
        If schaltpktErlaubt = 0 Then
            If part <> "0" Then Throw New Exception(MyLocals.SUkeinSchaltPkt0)
        ElseIf schaltpktErlaubt = 1 Then
            If Integer.Parse(part) > 0 Then Throw New Exception(MyLocals.SUkeinSchaltPkt1)
        ElseIf schaltpktErlaubt <> 2 Then
            Throw New Exception("ungültiges Schaltpunktflag")
        End If

        mSpsParas.Add(part)
        part = ""

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt

        ' The unit is collected up to the colon and must equal "[mm]" exactly, so "[mm] :" fails
        ' because of the trailing blank.
        For akt = akt To aRow.Length - 1
            If aRow(akt) = ":" Then Exit For
            part += aRow(akt)
        Next akt
        If part <> "[mm]" Then
            Throw New Exception(MyLocals.MUmmExp)
        End If

        akt += 1

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        part = ""

        ' The delay uses the same -9999..9999 range as the switch point. It is stored last, at
        ' Count-1.
        For akt = akt To aRow.Length - 1
            If Not aziffern.Contains(aRow(akt)) Then
                Exit For
            Else
                part += aRow(akt)
            End If
        Next akt
        part = parseInteger(part, -9999, 9999)
        mSpsParas.Add(part)
        part = ""

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt

        ' The unit runs to the next blank or to the end of the row and must read exactly "[ms]".
        For akt = akt To aRow.Length - 1
            If aRow(akt) = " " Then Exit For
            part += aRow(akt)
        Next akt
        If part <> "[ms]" Then
            Throw New Exception(MyLocals.SUmsExp)
        End If

        ' akt now points just after "[ms]", and the rest of the row is handed on from there.
        unerwarteteZeichen(akt, aRow)
        Return True
    End Function

    ''' <summary>
    ''' Builds "TRIGGER WHEN  PATH=&lt;switch&gt; DELAY=&lt;delay&gt; DO
    ''' &lt;output&gt;=(&lt;condition&gt;)", appending EXEC with the start part unless mSpsParas(3)
    ''' is "EIN". A zero switch point stays PATH=0 here.
    ''' </summary>
    Public Function createBsParaRow83() As SrcUnit
        Dim a As String = ""

        a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO "
        Dim akt As Integer = 1
        ' Matches mSpsParas(1) (A or F) against LogicTypes from index 2 upward and formats the
        ' output number into the first matching LogicVariable template. With no match, nothing is
        ' appended and the row continues with "=(".
        For i = 2 To LogicVariable.Length - 1
            If mSpsParas(akt) = LogicTypes(i) Then
                a &= String.Format(LogicVariable(i), mSpsParas(akt + 1))
                Exit For
            End If
        Next i

        akt = 3
        ' getLogicPart is evaluated before getLogicTrigPart, both starting at index 3. Its text is
        ' only used for the EXEC suffix.
        Dim sTemp As String = getLogicPart(akt)
        a &= "=("
        a &= getLogicTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    ''' <summary>
    ''' Same as createBsParaRow83, except for the zero switch point case.
    ''' </summary>
    Public Function createBsParaRow() As SrcUnit
        Dim a As String = ""

        ' Example: switch "0" and delay "50" give "TRIGGER WHEN  DISTANCE=1 DELAY=50 DO ...",
        ' while switch "-20" gives "PATH=-20 DELAY=50".
        If mSpsParas(mSpsParas.Count - 2) = "0" Then
            a = "         TRIGGER WHEN  DISTANCE=1 DELAY="
        Else
            a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        End If
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO "
        Dim akt As Integer = 1
        For i = 2 To LogicVariable.Length - 1
            If mSpsParas(akt) = LogicTypes(i) Then
                a &= String.Format(LogicVariable(i), mSpsParas(akt + 1))
                Exit For
            End If
        Next i

        akt = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= "=("
        a &= getLogicTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    ''' <summary>
    ''' Rebuilds the row text, e.g. "BS A5 ( ... ) = ... Schaltpkt: -20[mm]: 50[ms]". The logic part
    ''' spans from akt up to Count-3, the slot before the switch point.
    ''' </summary>
    Public Function createBsViewPart() As String

        Dim view As String = "BS "
        view = view & mSpsParas(1) & mSpsParas(2)
        view = view & " ( " & mSpsParas(3) & mSpsParas(4)
        Dim akt As Integer = 5
        ' A leading "!" in slot 3 takes one extra slot, so the expression view starts one position
        ' later.
        If mSpsParas(3) = "!" Then
            view &= mSpsParas(akt)
            akt += 1
        End If
        view = view & " ) = " & getLogicViewPart(akt, mSpsParas.Count - 3)
        view = view & " Schaltpkt: " & mSpsParas(mSpsParas.Count - 2)
        view = view & "[mm]: " & mSpsParas(mSpsParas.Count - 1)
        view &= "[ms]"

        Return view
    End Function

    ''' <summary>
    ''' Parses the block from getBackParaBlock without touching mSrcUnit's start line.
    ''' </summary>
    Public Function handleBsSps(ByVal schaltpktErlaubt As Integer) As Boolean
        Return getBsSpsParas(getBackParaBlock, schaltpktErlaubt)
    End Function

    ''' <summary>
    ''' The Boolean from parsing is ignored because parsing either returns True or throws. The fold
    ''' line carries the view text twice.
    ''' </summary>
    Public Function handleBsSps(ByVal aRow As String, ByVal schaltpktErlaubt As Integer) As Boolean
        getBsSpsParas(aRow, schaltpktErlaubt)
        Dim view As String = createBsViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & view & " ;%{SE}%MKUKATPVW %CVW_SPS %VBSBO %P 2:" & view & ",3:BSBO"
        Return True
    End Function

#End Region

#Region "Bs Sps Analog"

    ''' <summary>
    ''' Starts at index 2 and skips blanks, then passes everything up to "schaltpkt:" to
    ''' getAnaLogicAnaParas. The create* methods below expect slot 1 to name the kind and slot 2 to
    ''' hold the channel number.
    ''' </summary>
    Public Function getBsAnaParas(ByVal aRow As String, ByVal schaltpktErlaubt As Integer) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("BS")
        Dim akt As Integer = 2
        Dim part As String
        Dim schKP As Integer

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        schKP = aRow.ToLower().IndexOf("schaltpkt:")
        If schKP = -1 Then
            Throw New Exception(MyLocals.SUSchaltExp)
        End If

        getAnaLogicAnaParas(aRow.Substring(akt, schKP - akt))

        ' akt was not moved by the expression parse, so this finds the first colon after the
        ' skipped blanks.
        For akt = akt To aRow.Length - 1
            If aRow(akt) = ":" Then Exit For
        Next akt
        akt += 1
        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        part = ""

        For akt = akt To aRow.Length - 1
            If Not aziffern.Contains(aRow(akt)) Then
                Exit For
            Else
                part += aRow(akt)
            End If
        Next akt
        part = parseInteger(part, -9999, 9999)

        ' The flag has the same meaning as in getBsSpsParas: 0 allows only zero, 1 allows zero or
        ' negative values, 2 allows any value.
        If schaltpktErlaubt = 0 Then
            If part <> "0" Then Throw New Exception(MyLocals.SUkeinSchaltPkt0)
        ElseIf schaltpktErlaubt = 1 Then
            If Integer.Parse(part) > 0 Then Throw New Exception(MyLocals.SUkeinSchaltPkt1)
        ElseIf schaltpktErlaubt <> 2 Then
            Throw New Exception("ungültiges Schaltpunktflag")
        End If

        mSpsParas.Add(part)

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        part = ""

        ' The check runs before each character is appended, so the loop stops with akt just past
        ' "[mm]:". A mismatch keeps consuming to the end of the row, and the check below throws.
        For akt = akt To aRow.Length - 1
            If part = "[mm]:" Then Exit For
            part += aRow(akt)
        Next akt
        If part <> "[mm]:" Then
            Throw New Exception(MyLocals.MUmmExp)
        End If

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        part = ""

        For akt = akt To aRow.Length - 1
            If Not aziffern.Contains(aRow(akt)) Then
                Exit For
            Else
                part += aRow(akt)
            End If
        Next akt
        part = parseInteger(part, -9999, 9999)
        mSpsParas.Add(part)

        For akt = akt To aRow.Length - 1
            If aRow(akt) <> " " Then Exit For
        Next akt
        part = ""

        For akt = akt To aRow.Length - 1
            If aRow(akt) = " " Then Exit For
            part += aRow(akt)
        Next akt
        If part <> "[ms]" Then
            Throw New Exception(MyLocals.SUmsExp)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Emits "DO OFS&lt;channel&gt;=1E-04*(&lt;expr&gt;)", so an expression value of 5000 yields
    ''' 0.5. PATH= is always used, even for "0".
    ''' </summary>
    Public Function createBsOfsParaRow83() As SrcUnit
        Dim a As String = ""

        a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO OFS"
        a &= mSpsParas(2)
        a &= "=1E-04*("
        a &= createAnalogTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    ''' <summary>
    ''' Same as createBsOfsParaRow83, but a "0" switch point becomes DISTANCE=1.
    ''' </summary>
    Public Function createBsOfsParaRow() As SrcUnit
        Dim a As String = ""

        If mSpsParas(mSpsParas.Count - 2) = "0" Then
            a = "         TRIGGER WHEN  DISTANCE=1 DELAY="
        Else
            a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        End If
        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO OFS"
        a &= mSpsParas(2)
        a &= "=1E-04*("
        a &= createAnalogTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    Public Function createBsBinParaRow83() As SrcUnit
        Dim a As String = ""

        a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        a &= mSpsParas(mSpsParas.Count - 1)
        ' Writes the analog expression directly into the binary output $B_OUT indexed by slot 2,
        ' with no scaling.
        a &= " DO $B_OUT["
        a &= mSpsParas(2)
        a &= "]=("

        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= createAnalogTrigPart(akt) & ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    Public Function createBsBinParaRow() As SrcUnit
        Dim a As String = ""

        If mSpsParas(mSpsParas.Count - 2) = "0" Then
            a = "         TRIGGER WHEN  DISTANCE=1 DELAY="
        Else
            a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        End If
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO $B_OUT["
        a &= mSpsParas(2)
        a &= "]=("


        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= createAnalogTrigPart(akt) & ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    ''' <summary>
    ''' Returns two units in fixed order: first the VW(#ANAOUT,...) line holding the analog
    ''' expression, then the trigger that sets FAC&lt;channel&gt; to V_PROP. The EXEC start part is
    ''' attached only to the trigger.
    ''' </summary>
    Public Function createBsVpropParaRows83() As List(Of SrcUnitBase)
        Dim erg As New List(Of SrcUnitBase)

        Dim sTemp As String = "         VW(#ANAOUT,TRUE,4,0,("
        Dim akt As Integer = 3
        Dim condStart As String = getLogicPart(akt)
        sTemp &= createAnalogTrigPart(akt)
        sTemp &= "),0)"
        Dim vwUnit As New SrcUnit(sTemp)
        erg.Add(vwUnit)

        sTemp = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="

        sTemp &= mSpsParas(mSpsParas.Count - 1)
        sTemp &= " DO FAC"
        sTemp &= mSpsParas(2)
        sTemp &= "=(V_PROP*1)"

        If mSpsParas(3) <> "EIN" Then
            sTemp &= " EXEC "
            sTemp &= condStart
        End If

        Dim trigUnit As New SrcUnit(sTemp)
        erg.Add(trigUnit)

        Return erg
    End Function

    ''' <summary>
    ''' Same as createBsVpropParaRows83, but the trigger switches to DISTANCE=1 when the switch
    ''' point is "0".
    ''' </summary>
    Public Function createBsVpropParaRows() As List(Of SrcUnitBase)
        Dim erg As New List(Of SrcUnitBase)

        Dim sTemp As String = "         VW(#ANAOUT,TRUE,4,0,("
        Dim akt As Integer = 3
        Dim condStart As String = getLogicPart(akt)
        sTemp &= createAnalogTrigPart(akt)
        sTemp &= "),0)"
        Dim vwUnit As New SrcUnit(sTemp)
        erg.Add(vwUnit)

        If mSpsParas(mSpsParas.Count - 2) = "0" Then
            sTemp = "         TRIGGER WHEN  DISTANCE=1 DELAY="
        Else
            sTemp = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        End If

        sTemp &= mSpsParas(mSpsParas.Count - 1)
        sTemp &= " DO FAC"
        sTemp &= mSpsParas(2)
        sTemp &= "=(V_PROP*1)"

        If mSpsParas(3) <> "EIN" Then
            sTemp &= " EXEC "
            sTemp &= condStart
        End If

        Dim trigUnit As New SrcUnit(sTemp)
        erg.Add(trigUnit)

        Return erg
    End Function

    ''' <summary>
    ''' Scales by 0.0001 like the offset row, so an expression value of 10000 sets $ANOUT[channel]
    ''' to 1.
    ''' </summary>
    Public Function createBsAnaRow83() As SrcUnit
        Dim a As String = ""

        a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO $ANOUT["
        a &= mSpsParas(2)
        a &= "]=0.0001*("
        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= createAnalogTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    Public Function createBsAnaRow() As SrcUnit
        Dim a As String = ""

        If mSpsParas(mSpsParas.Count - 2) = "0" Then
            a = "         TRIGGER WHEN  DISTANCE=1 DELAY="
        Else
            a = "         TRIGGER WHEN  PATH=" & mSpsParas(mSpsParas.Count - 2) & " DELAY="
        End If
        a &= mSpsParas(mSpsParas.Count - 1)
        a &= " DO $ANOUT["
        a &= mSpsParas(2)
        a &= "]=0.0001*("
        Dim akt As Integer = 3
        Dim sTemp As String = getLogicPart(akt)
        a &= createAnalogTrigPart(akt)
        a &= ")"

        If mSpsParas(3) <> "EIN" Then
            a &= " EXEC "
            a &= sTemp
        End If

        Return New SrcUnit(a)
    End Function

    ''' <summary>
    ''' Replaces mSrcUnit.mTrigRows2 with two rows: the ANA_DELAY assignment and a VW(#ANAOUT,...)
    ''' line. It requires mSpsParas to contain the markers DELAY, VPROP and OFFS, each followed by
    ''' its expression.
    ''' </summary>
    Public Function createAnaVpropDelayTrigRows() As Boolean
        mSrcUnit.mTrigRows2.Clear()

        Dim sTemp As String = "ANA_DELAY" & mSpsParas(1) & "=("
        Dim akt As Integer = 0

        ' Finds the "DELAY" marker, and the expression after it is divided by 1000.0.
        For akt = 0 To mSpsParas.Count - 1
            If mSpsParas(akt) = "DELAY" Then Exit For
        Next akt
        akt += 1

        sTemp &= createAnalogTrigPart(akt) & "/1000.0)"
        mSrcUnit.mTrigRows2.Add(New SrcUnit(sTemp))

        ' Slot 2 is handed to getLogicTrigPart for the condition. Slot 1 supplies both the
        ' ANA_DELAY suffix and the fourth VW argument.
        sTemp = "VW(#ANAOUT," & getLogicTrigPart(2)
        sTemp &= ",2,"
        sTemp &= mSpsParas(1) & ","
        For akt = 0 To mSpsParas.Count - 1
            If mSpsParas(akt) = "VPROP" Then Exit For
        Next akt
        akt += 1
        sTemp &= createAnalogTrigPart(akt) & ","
        ' The OFFS search continues after VPROP, so OFFS must come after VPROP in the list.
        For akt = akt To mSpsParas.Count - 1
            If mSpsParas(akt) = "OFFS" Then Exit For
        Next akt
        akt += 1
        sTemp &= createAnalogTrigPart(akt) & ")"
        mSrcUnit.mTrigRows2.Add(New SrcUnit(sTemp))

        Return True
    End Function


    ''' <summary>
    ''' Builds the same two rows as createAnaVpropDelayTrigRows but returns them without changing
    ''' mSrcUnit.
    ''' </summary>
    Public Function createAnaVpropDelayParaRows() As List(Of SrcUnitBase)
        Dim erg As New List(Of SrcUnitBase)

        Dim sTemp As String = "ANA_DELAY" & mSpsParas(1) & "=("
        Dim akt As Integer = 0

        For akt = 0 To mSpsParas.Count - 1
            If mSpsParas(akt) = "DELAY" Then Exit For
        Next akt
        akt += 1

        sTemp &= createAnalogTrigPart(akt) & "/1000.0)"
        erg.Add(New SrcUnit(sTemp))

        sTemp = "VW(#ANAOUT," & getLogicTrigPart(2)
        sTemp &= ",2,"
        sTemp &= mSpsParas(1) & ","
        For akt = 0 To mSpsParas.Count - 1
            If mSpsParas(akt) = "VPROP" Then Exit For
        Next akt
        akt += 1
        sTemp &= createAnalogTrigPart(akt) & ","
        For akt = akt To mSpsParas.Count - 1
            If mSpsParas(akt) = "OFFS" Then Exit For
        Next akt
        akt += 1
        sTemp &= createAnalogTrigPart(akt) & ")"
        erg.Add(New SrcUnit(sTemp))

        Return erg
    End Function

    ''' <summary>
    ''' Chooses the builder by the kind in slot 1. ana_vprop gives two units, the other kinds give
    ''' one, and any other value throws.
    ''' </summary>
    Public Function createBsAnaParaRows83() As List(Of SrcUnitBase)
        Dim erg As New List(Of SrcUnitBase)

        Select Case mSpsParas(1)
            Case "ana_offs"
                erg.Add(createBsOfsParaRow83)
                Return erg
            Case "bin"
                erg.Add(createBsBinParaRow83)
                Return erg
            Case "ana_vprop"
                Return createBsVpropParaRows83()
            Case "ana"
                erg.Add(createBsAnaRow83)
                Return erg
            Case Else
                Throw New Exception("'ana_offs', 'bin', 'ana_vprop', oder 'ana' erwartet")
        End Select

    End Function

    ''' <summary>
    ''' Non-83 dispatcher, with the same kinds and results as createBsAnaParaRows83.
    ''' </summary>
    Public Function createBsAnaParaRows() As List(Of SrcUnitBase)
        Dim erg As New List(Of SrcUnitBase)

        Select Case mSpsParas(1)
            Case "ana_offs"
                erg.Add(createBsOfsParaRow)
                Return erg
            Case "bin"
                erg.Add(createBsBinParaRow)
                Return erg
            Case "ana_vprop"
                Return createBsVpropParaRows()
            Case "ana"
                erg.Add(createBsAnaRow)
                Return erg
            Case Else
                Throw New Exception("'ana_offs', 'bin', 'ana_vprop', oder 'ana' erwartet")
        End Select
    End Function

    ''' <summary>
    ''' Unlike createBsViewPart, it leaves no blank after "Schaltpkt:" or "[mm]:", e.g.
    ''' "Schaltpkt:-20[mm]:50[ms]".
    ''' </summary>
    Public Function createBsAnaViewPart() As String
        Dim view As String = "BS "
        view &= mSpsParas(1) & mSpsParas(2) & " ( "
        view &= mSpsParas(3) & mSpsParas(4)
        Dim akt As Integer = 5
        If mSpsParas(3) = "!" Then
            view &= mSpsParas(akt)
            akt += 1
        End If
        view &= " ) = "
        view &= getAnaViewPart(akt, mSpsParas.Count - 3)
        view &= " Schaltpkt:" & mSpsParas(mSpsParas.Count - 2)
        view &= "[mm]:" & mSpsParas(mSpsParas.Count - 1)
        view &= "[ms]"
        Return view
    End Function

    Public Function handleBsAnaSps(ByVal schaltpktErlaubt As Integer) As Boolean
        Return getBsAnaParas(getBackParaBlock, schaltpktErlaubt)
    End Function

    ''' <summary>
    ''' Parses the row, then writes a fold start line carrying the analog view text twice.
    ''' </summary>
    Public Function handleBsAnaSps(ByVal aRow As String, ByVal schaltpktErlaubt As Integer) As Boolean
        getBsAnaParas(aRow, schaltpktErlaubt)
        Dim view As String = createBsAnaViewPart
        mSrcUnit.mStartLine = "      ;FOLD " & view & " ;%{SE}%MKUKATPVW %CVW_SPS %VBSARI %P 2:" & view & ",3:BSARI"

        Return True
    End Function

#End Region

End Class
