' Parses SPS instruction rows for the IBGN, ZANGE, SERVOZANGE PRG., position-flag and comparison
' commands into the shared list mSpsParas, then turns that list into display text and output rows.
' Each command runs in the same order. A get...Paras method clears mSpsParas, fills it token by
' token while moving one index forward through the row, and throws an Exception with a message at
' the first unexpected token. The create methods then read the entries back by fixed position, so
' they must run only after the matching parser has filled mSpsParas from the same row. The handle
' methods chain these steps and write the fold header into mSrcUnit.mStartLine, and some also
' write generated rows into mSrcUnit.mTrigRows and mSrcUnit.mSrcUnits.
Partial Public Class SpsUnit

    '#####################################

    '#IBGN
    Public Function getIbgnParas(ByVal aRow As String) As Boolean
        Dim index As Integer
        ' On success mSpsParas holds IBGN, ANFANG or ENDE, DateiNr, "=" and the file number. An
        ' ANFANG row adds AUSFUEHRUNG, "=", its logic parameter, AUFZEICHNUNG, "=" and its logic
        ' parameter. The returned erg is never assigned here.
        mSpsParas.Clear()
        mSpsParas.Add("IBGN")
        Dim erg As Boolean
        ' IndexOf finds "IBGN" anywhere in the row, so leading indentation is passed over, and
        ' adding 4 moves past the keyword.
        index = aRow.IndexOf("IBGN")
        If index = -1 Then
            Throw New Exception("'IBGN' erwartet")
        Else
            index += 4
        End If


        Dim strHelp As String = ""
        ' Skip blanks, then read the next word up to a blank; "IBGN  ANFANG DateiNr=3" yields
        ' "ANFANG".
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = " " Then
                Exit For
            End If
            strHelp += aRow(index)
        Next
        If strHelp <> "ANFANG" AndAlso strHelp <> "ENDE" Then
            Throw New Exception("'ANFANG' oder 'ENDE' erwartet")
        End If
        mSpsParas.Add(strHelp)

        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'DateiNummer
        strHelp = ""
        Dim flag As Boolean = False
        ' Characters are collected one at a time until the text equals "DateiNr", so that keyword
        ' must come next with nothing before it. Otherwise the loop runs to the row end and flag
        ' stays False. Exit For leaves index on the final "r".
        For index = index To aRow.Length - 1 Step 1
            strHelp += aRow(index)
            If strHelp = "DateiNr" Then
                flag = True
                mSpsParas.Add(strHelp)
                Exit For
            End If
        Next
        If flag = False Then
            Throw New Exception("'DateiNr' erwartet")
        End If
        '"="  
        flag = False
        strHelp = ""
        ' The search for "=" starts at that "r" and skips anything in between; index then steps
        ' past the "=".
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = "=" Then
                mSpsParas.Add("=")
                flag = True
                Exit For
            End If
        Next
        If flag = False Then
            Throw New Exception("'=' erwartet")
        End If
        index += 1

        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'DateiZahl
        strHelp = ""
        ' Only a run of ziffern characters is taken, and checkInteger limits it to 1..16. The raw
        ' digits are stored, so "= 12 AUSFUEHRUNG" stores "12".
        For index = index To aRow.Length - 1 Step 1
            If ziffern.Contains(aRow(index)) = False Then Exit For
            strHelp += aRow(index)
        Next
        checkInteger(strHelp, 1, 16)
        mSpsParas.Add(strHelp)

        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        ' Only ANFANG rows carry the two further assignments; an ENDE row must end after the file
        ' number.
        If mSpsParas(1) = "ANFANG" Then
            strHelp = ""
            flag = False
            For index = index To aRow.Length - 1 Step 1
                strHelp += aRow(index)
                If strHelp = "AUSFUEHRUNG" Then
                    flag = True
                    mSpsParas.Add(strHelp)
                    Exit For
                End If
            Next
            If flag = False Then
                Throw New Exception("'AUSFUEHRUNG' erwartet")
            End If

            'Ausführung "="
            index += 1
            ' index was left on the last letter of AUSFUEHRUNG, so it is advanced once before
            ' blanks are skipped, and the next character must be "=".
            For index = index To aRow.Length - 1 Step 1
                If aRow(index) <> " " Then
                    Exit For
                End If
            Next
            If aRow(index) = "=" Then
                mSpsParas.Add("=")
            Else
                Throw New Exception("'=' erwartet")
            End If

            index += 1
            ' The blank skip and the AUFZEICHNUNG match that follow start from whatever index
            ' getLogicPara leaves.
            getLogicPara(index, aRow)

            For index = index To aRow.Length - 1 Step 1
                If aRow(index) <> " " Then
                    Exit For
                End If
            Next
            'Aufzeichnung
            flag = False
            strHelp = ""
            For index = index To aRow.Length - 1 Step 1
                strHelp += aRow(index)
                If strHelp = "AUFZEICHNUNG" Then
                    flag = True
                    mSpsParas.Add(strHelp)
                    Exit For
                End If
            Next
            If flag = False Then
                Throw New Exception("'AUFZEICHNUNG' erwartet")
            End If
            ' '=' 
            index += 1
            For index = index To aRow.Length - 1 Step 1
                If aRow(index) <> " " Then
                    Exit For
                End If
            Next

            If aRow(index) = "=" Then
                mSpsParas.Add("=")
            Else
                Throw New Exception("'=' erwartet")
            End If

            index += 1
            getLogicPara(index, aRow)
        End If


        ' Any text after the last token must be blank; otherwise the localized PUUnexp message is
        ' thrown.
        strHelp = ""
        For index = index To aRow.Length - 1 Step 1
            strHelp += aRow(index)
        Next
        If strHelp.Trim() <> "" Then
            Throw New Exception(MyLocals.PUUnexp)
        End If

        Return erg
    End Function

    Public Function createIbgnViewPart() As String
        ' Entry 3 is the "=", so the base text uses entries 1, 2 and 4, for example "IBGN ANFANG
        ' DateiNr = 5".
        Dim strHelp As String = "IBGN " + mSpsParas(1) + " " + mSpsParas(2) + " = " + mSpsParas(4) 'base view part
        Dim index As Integer
        ' More than five entries means an ANFANG row. Each logic parameter takes two entries, and
        ' the "=" entries are skipped. Entries AUSFUEHRUNG, =, a, b, AUFZEICHNUNG, =, c, d add "
        ' AUSFUEHRUNG = ab AUFZEICHNUNG = cd".
        If mSpsParas.Count > 5 Then
            index = 5
            strHelp += " " + mSpsParas(index) + " = "
            index += 2
            strHelp += mSpsParas(index)
            index += 1
            strHelp += mSpsParas(index)
            ' When a parameter's first entry is "!", a third entry belongs to it, so that entry is
            ' appended and index moves once more. This keeps the next lookup on AUFZEICHNUNG.
            If mSpsParas(index - 1) = "!" Then
                strHelp += mSpsParas(index + 1)
                index += 1
            End If
            index += 1
            strHelp += " " + mSpsParas(index) + " = "
            index += 2
            strHelp += mSpsParas(index)
            index += 1
            strHelp += mSpsParas(index)
            If mSpsParas(index - 1) = "!" Then
                strHelp += mSpsParas(index + 1)
            End If
        End If
        Return strHelp
    End Function

    Public Function handleIbgnSps() As Boolean
        Return getIbgnParas(getBackParaBlock)
    End Function

    Public Function handleIbgnSps(ByVal aRow As String) As Boolean
        Dim erg As Boolean
        getIbgnParas(aRow)
        Dim strViewPart As String = createIbgnViewPart()
        ' The view text appears twice: as the visible fold title and again after "%P 2:", followed
        ' by the tag "3:IBGN". mGap0 supplies the indentation.
        mSrcUnit.mStartLine = mGap0 + ";FOLD " + strViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VIBGN %P 2:" + strViewPart + ",3:IBGN"
        Return erg
    End Function

    '#ZANGE
    Public Function getZangeParas(ByVal aParaBlock As String) As Boolean
        Dim index As Integer
        ' Parsing starts at position 5, just past the five letters of "ZANGE", so the block must
        ' begin with that keyword. The entries become ZANGE, the number, AUF or ZU, then whatever
        ' getLogicParas adds.
        mSpsParas.Clear()
        mSpsParas.Add("ZANGE")
        Dim strHelp As String = ""
        Dim erg As Boolean
        For index = 5 To aParaBlock.Length - 1 Step 1
            If ziffern.Contains(aParaBlock(index)) = False Then
                Exit For
            End If
            strHelp += aParaBlock(index)
        Next
        ' The gun number must lie in 1..32; the value returned by parseInteger is stored, not the
        ' raw digits.
        strHelp = parseInteger(strHelp, 1, 32)
        mSpsParas.Add(strHelp)

        ' Skip to the first gZeichen character and read the whole run. The upper-cased word must
        ' be AUF or ZU, so "auf" is accepted and stored as "AUF".
        For index = index To aParaBlock.Length - 1 Step 1
            If gZeichen.Contains(aParaBlock(index)) Then
                Exit For
            End If
        Next

        strHelp = ""
        For index = index To aParaBlock.Length - 1 Step 1
            If gZeichen.Contains(aParaBlock(index)) = False Then
                Exit For
            End If
            strHelp += aParaBlock(index)
        Next
        strHelp = strHelp.ToUpper
        If strHelp = "AUF" Or strHelp = "ZU" Then
            mSpsParas.Add(strHelp)
        Else
            Throw New Exception(MyLocals.SUAufZuExp)
        End If

        For index = index To aParaBlock.Length - 1 Step 1
            If aParaBlock(index) = "=" Then Exit For
        Next

        ' Everything after the next "=" goes to getLogicParas as a single substring.
        getLogicParas(aParaBlock.Substring(index + 1))
        Return erg
    End Function

    Public Function createZangeTrigRows() As Boolean
        ' Any earlier trigger rows are replaced by one row, with the logic parameter rendered from
        ' entry 3 on. AUF maps to 1 and ZU to 0, so ZANGE 2 ZU gives "VW(#GUN,<logic>,2,0)" after
        ' mGap1.
        mSrcUnit.mTrigRows.Clear()
        Dim erg As Boolean
        Dim strHelp As String = mGap1 + "VW(#GUN,"
        Dim index As Integer = 3
        strHelp += getLogicTrigPart(index)
        strHelp += "," + mSpsParas(1) + ","
        If mSpsParas(2) = "AUF" Then
            strHelp += "1)"
        ElseIf mSpsParas(2) = "ZU" Then
            strHelp += "0)"
        Else
            ' getZangeParas stores only AUF or ZU, so this branch is reached only if mSpsParas was
            ' filled some other way.
            Throw New Exception("Wrong Toolpara")
        End If
        Dim aSrcUnit As New SrcUnit(strHelp)
        mSrcUnit.mTrigRows.Add(aSrcUnit)
        Return erg
    End Function

    Public Function createZangeViewPart() As String
        ' The number joins ZANGE with no blank, as in "ZANGE2 AUF = ", followed by
        ' getLogicViewPart's text from entry 3.
        Dim strHelp As String = "ZANGE" + mSpsParas(1) + " " + mSpsParas(2) + " = "
        Dim index As Integer = 3
        strHelp += getLogicViewPart(index, 0)
        Return strHelp
    End Function

    Public Function handleZangeSpsS(ByVal aRow As String) As Boolean
        getZangeParas(aRow)
        ' The header uses six spaces of indentation and the %{SE} flags. Because mSrcUnits is
        ' cleared first, the generated trigger row becomes the only child of mSrcUnit.
        Dim strViewPart As String = createZangeViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + strViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VZASG %P 2:" + _
                                strViewPart + ", 3: ZASG"

        createZangeTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    Public Function handleZangeSpsM(ByVal aRow As String) As Boolean
        getZangeParas(aRow)
        ' This matches handleZangeSpsS except for three spaces of indentation and the %{E} flag.
        Dim strViewPart As String = createZangeViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + strViewPart + " ;%{E}%MKUKATPVW %CVW_SPS %VZASG %P 2:" + _
                                strViewPart + ", 3: ZASG"
        createZangeTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    'enthaelt numerierung
    Public Function handleZangeSps(ByVal aRow As String) As Boolean
        Dim index As Integer
        Dim ParaBlock As String
        ' Leading nummerierungsZeichen characters are stripped so ParaBlock starts at the keyword,
        ' as getZangeParas expects. The header then uses mGap0 and a "1: " prefix, and the row
        ' stays only in mTrigRows.
        For index = 0 To aRow.Length - 1 Step 1
            If nummerierungsZeichen.Contains(aRow(index)) = False Then
                Exit For
            End If
        Next
        ParaBlock = aRow.Substring(index)
        getZangeParas(ParaBlock)
        Dim strViewPart As String = createZangeViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + strViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VZASG %P 2:" + _
                                strViewPart + ",3:ZASG"
        Return createZangeTrigRows()
    End Function

    '########################################

    '#SERVOZANGE PRG.
    Public Function getServozangeParas(ByVal aRow As String) As Boolean
        Dim index As Integer
        mSpsParas.Clear()
        mSpsParas.Add("SERVOZANGE PRG.")
        ' Scanning starts at 15, the length of "SERVOZANGE PRG.". Two forms are accepted: "bin<n>
        ' = <value>" gives prefix, bin, n, value, and a bare value gives prefix, value.
        For index = 15 To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then Exit For
        Next
        Dim strHelp As String = ""
        ' A run of kZeichen letters is read here; if there are none, the row is the bare-value
        ' form and the bin branch is skipped.
        For index = index To aRow.Length - 1 Step 1
            If kZeichen.Contains(aRow(index)) = False Then
                Exit For
            End If
            strHelp += aRow(index)
        Next

        Dim flag As Boolean
        If strHelp <> "" Then
            If strHelp <> "bin" Then
                Throw New Exception(MyLocals.SUBinNumExp)
            Else
                mSpsParas.Add(strHelp)
                strHelp = ""
                ' The digits after "bin" are checked against 0..AnalogLimits(2), but the raw digit
                ' string is what gets stored.
                For index = index To aRow.Length - 1 Step 1
                    If ziffern.Contains(aRow(index)) = False Then
                        Exit For
                    End If
                    strHelp += aRow(index)
                Next
                parseInteger(strHelp, 0, AnalogLimits(2))
                mSpsParas.Add(strHelp)

                flag = False
                ' Anything between the number and "=" is skipped. A missing "=" throws MUIsExp,
                ' and index then steps past it.
                For index = index To aRow.Length - 1 Step 1
                    If aRow(index) = "=" Then
                        flag = True
                        Exit For
                    End If
                Next
                If flag = False Then
                    Throw New Exception(MyLocals.MUIsExp)
                End If
                index += 1
            End If
        End If

        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next


        strHelp = ""
        ' The value is the text up to the next blank. parseInteger limits it to -3..254 and its
        ' result is stored, then unerwarteteZeichen checks the rest of the row.
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = " " Then
                Exit For
            End If
            strHelp += aRow(index)
        Next
        strHelp = parseInteger(strHelp, -3, 254)
        mSpsParas.Add(strHelp)

        unerwarteteZeichen(index, aRow)
        Return True
    End Function

    Public Function createServozangeParaRow(ByVal aPoint As Integer) As SrcUnit
        ' The bin form uses mode 1 and writes value before bin number: bin 4 = 10 at point 7 gives
        ' "VW(#SERVOGUN,TRUE,1,10,4,0,TRUE,P7)". A bare 12 uses mode 3 and gives
        ' "VW(#SERVOGUN,TRUE,3,12,0,0,TRUE,P7)".
        Dim strHelp As String = "         VW(#SERVOGUN,TRUE,"
        If mSpsParas(1) = "bin" Then
            strHelp += "1,"
            strHelp += mSpsParas(3) + "," + mSpsParas(2)
            strHelp += ",0,TRUE,"
        Else
            strHelp += "3,"
            strHelp += mSpsParas(1) + ",0,0,TRUE,"
        End If
        strHelp += "P" + aPoint.ToString + ")"
        Return New SrcUnit(strHelp)
    End Function

    Public Function createServozangeViewPart() As String
        ' The two forms render as "SERVOZANGE PRG. bin4 = 10" and "SERVOZANGE PRG. 12", with no
        ' blank between "bin" and its number.
        Dim strHelp As String = "SERVOZANGE PRG. "
        strHelp += mSpsParas(1)
        If mSpsParas(1) = "bin" Then
            strHelp += mSpsParas(2) + " = "
            strHelp += mSpsParas(3)
        End If
        Return strHelp
    End Function

    Public Function handleServozangeSpsS(ByVal aRow As String) As Boolean
        Dim erg As Boolean
        ' Only the fold header is set and no rows are generated. handleServozangeSpsM differs only
        ' in indentation and the %{S} flag.
        getServozangeParas(aRow)
        Dim strViewPart As String = createServozangeViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + strViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VSERVOGUN %P 2:" + strViewPart + ", 3: SERVOGUN"
        Return erg
    End Function

    Public Function handleServozangeSpsM(ByVal aRow As String) As Boolean
        Dim erg As Boolean
        getServozangeParas(aRow)
        Dim strViewPart As String = createServozangeViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + strViewPart + " ;%{S}%MKUKATPVW %CVW_SPS %VSERVOGUN %P 2:" + strViewPart + ", 3: SERVOGUN"
        Return erg
    End Function

    Public Function handleServozangeSps() As Boolean
        Return getServozangeParas(getBackParaBlock)
    End Function

    Public Function handleServozangeSps(ByVal aRow As String) As Boolean
        Dim index As Integer
        Dim ParaBlock As String
        ' Numbering characters are stripped so the block's keyword sits where getServozangeParas
        ' starts reading at index 15.
        For index = 0 To aRow.Length - 1 Step 1
            If nummerierungsZeichen.Contains(aRow(index)) = False Then
                Exit For
            End If
        Next
        ParaBlock = aRow.Substring(index)
        getServozangeParas(ParaBlock)
        Dim strViewPart As String = createServozangeViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + strViewPart + " ;%{SE}%MKUKATPVW %CVW_SPS %VSERVOGUN %P 2:" + strViewPart + ",3:SERVOGUN"
        Return True
    End Function

    '#########################################

    '#positionsflag
    '$FLAG[x]=$AXIS_ACT.A[y]==123.22 #####
    Public Function getPosFlagParas(ByVal aRow As String) As Boolean
        ' The list is filled in this order: getLogicPara's entries (entry 1 is read later as the
        ' flag number), AXIS_ or EXAX_, the axis number, the operator, the lower-cased value type,
        ' and the value. The local ziffern hides the member of the same name.
        Dim oper As String = "<>=!"
        Dim ziffern As String = "0123456789"
        Dim index As Integer

        mSpsParas.Clear()

        'get x 
        Dim strHelp As String = ""
        ' index starts at 0, so the flag reference is read from the row start, and the "=" search
        ' continues where getLogicPara leaves index.
        getLogicPara(index, aRow)

        'get y equal symbol
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = "=" Then
                Exit For
            End If
        Next
        index += 1


        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'check for "$AXIS_ACT."
        For index = index To aRow.Length - 1 Step 1
            ' Text is collected up to and including the first "_". Only AXIS_ or EXAX_ pass, so
            ' one of these words must follow the "=" and any blanks.
            If aRow(index) = "_" Then
                strHelp += "_"
                Exit For
            End If
            strHelp += aRow(index)
        Next

        If strHelp <> "AXIS_" And strHelp <> "EXAX_" Then
            Throw New Exception("'AXIS_' or 'EXAX_' expected")
        End If
        mSpsParas.Add(strHelp)

        'get $AXIS_ACT.A[XX]
        ' is 1 - 6
        Dim paraAsp As String = ""
        ' Step past "_" and read the digits right after it as the axis number, checked for 1..6.
        ' The raw string is stored.
        index += 1
        For index = index To aRow.Length - 1 Step 1
            If ziffern.Contains(aRow(index)) = False Then
                Exit For
            End If
            paraAsp += aRow(index)
        Next
        parseInteger(paraAsp, 1, 6)
        mSpsParas.Add(paraAsp)

        'get $AXIS_ACT.A[XX]==?.?? 
        ' check for "<>=!" 
        For index = index To aRow.Length - 1 Step 1
            ' Skip to the first operator character and store the whole run as written, such as
            ' "==", "<>", "=" or "!".
            If oper.Contains(aRow(index)) Then
                Exit For
            End If
        Next
        Dim operHelp As String = ""
        For index = index To aRow.Length - 1 Step 1
            If oper.Contains(aRow(index)) = False Then
                Exit For
            End If
            operHelp += aRow(index)
        Next
        mSpsParas.Add(operHelp)

        Dim paraType As String = ""
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next
        ' The type is the run of kZeichen letters before the number and may be empty. The number
        ' is the following run of aziffern characters.
        For index = index To aRow.Length - 1 Step 1
            If kZeichen.Contains(aRow(index)) = False Then
                Exit For
            End If
            paraType += aRow(index)
        Next
        mSpsParas.Add(paraType.ToLower)

        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'check PosNr
        strHelp = ""
        For index = index To aRow.Length - 1 Step 1
            If aziffern.Contains(aRow(index)) = False Then
                Exit For
            End If
            strHelp += aRow(index)
        Next
        ' With no type letters the value is a plain constant, so AnalogLimits(0) is raised to
        ' 2000000000 for this one validation. Finally restores the old limit even if
        ' validateAnaParas throws.
        Dim oldLimit As Integer = AnalogLimits(0)
        If paraType = "" Then AnalogLimits(0) = 2000000000
        Try
            validateAnaParas(strHelp.ToString, paraType.ToLower)
        Finally
            AnalogLimits(0) = oldLimit
        End Try
        mSpsParas.Add(strHelp.ToString)


        For index = index To aRow.Length - 1 Step 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next
        strHelp = ""
        ' Text is collected up to and including the first "]", and it must read exactly "[o]".
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = "]" Then
                strHelp += aRow(index)
                Exit For
            End If
            strHelp += aRow(index)
        Next
        If strHelp <> "[o]" Then
            Throw New Exception("[o] erwartet")
        End If

        ' Step past "]" so unerwarteteZeichen checks only what follows.
        index += 1
        unerwarteteZeichen(index, aRow)
        Return True
    End Function

    '#VERGLEICH
    Public Function getVergleichParas(ByVal aRow As String) As Boolean
        Dim oper As String = "<>=!"
        Dim index As Integer

        ' createVergleichTrigRows reads entry 1 as the flag, entries 2 and 3 as left type and
        ' value, entry 4 as the operator, and entries 5 and 6 as right type and value. The two
        ' getAnaPara calls and the operator run fill that layout.
        mSpsParas.Clear()

        'get x 
        getLogicPara(index, aRow)

        'get y equal symbol
        For index = index To aRow.Length - 1 Step 1
            If aRow(index) = "=" Then
                Exit For
            End If
        Next
        index += 1


        getAnaPara(index, aRow)

        ' The operator search starts wherever getAnaPara left index and skips up to the first of <
        ' > = !.
        For index = index To aRow.Length - 1 Step 1
            If oper.Contains(aRow(index)) Then
                Exit For
            End If
        Next
        Dim paraAsp As String = ""
        For index = index To aRow.Length - 1 Step 1
            If oper.Contains(aRow(index)) = False Then
                Exit For
            End If
            paraAsp += aRow(index)
        Next
        mSpsParas.Add(paraAsp)

        getAnaPara(index, aRow)

        unerwarteteZeichen(index, aRow)
        Return True
    End Function

    '#positionsflag
    Public Function createPosFlagTrigRows() As Boolean
        ' Flag 5, AXIS_, 2, "=" and a value "-10" of type AnalogTypes(0) give "$FLAG[5] =
        ' $AXIS_ACT.A2==(-10)". EXAX_ selects $AXIS_ACT.E instead.
        mSrcUnit.mTrigRows.Clear()
        Dim erg As Boolean
        Dim strHelp As String

        strHelp = mGap1 + "$FLAG[" + mSpsParas(1) + "] = "
        If mSpsParas(2) = "AXIS_" Then
            strHelp += "$AXIS_ACT.A"
        ElseIf mSpsParas(2) = "EXAX_" Then
            strHelp += "$AXIS_ACT.E"
        Else
            strHelp += "ERRORERROR"
        End If
        strHelp += mSpsParas(3)
        ' A single "=" becomes "==" and "!" becomes "<>"; any other operator text, including "==",
        ' is copied unchanged.
        If mSpsParas(4) = "=" Then
            strHelp += "=="
        ElseIf mSpsParas(4) = "!" Then
            strHelp += "<>"
        Else
            strHelp += mSpsParas(4)
        End If


        ' Values of type AnalogTypes(0) are written literally, with negative ones wrapped in
        ' parentheses. Other types are formatted into the AnalogVariable template at the matching
        ' index, and nothing is appended if no type matches.
        If mSpsParas(5) = AnalogTypes(0) Then
            If mSpsParas(6)(0) = "-" Then
                strHelp += "(" + mSpsParas(6) + ")"
            Else
                strHelp += mSpsParas(6)
            End If
        Else
            For AnalogVariableIndex As Integer = 1 To AnalogVariable.Length - 1 Step 1
                If mSpsParas(5) = AnalogTypes(AnalogVariableIndex) Then
                    strHelp += String.Format(AnalogVariable(AnalogVariableIndex), mSpsParas(6))
                    Exit For
                End If
            Next
        End If

        mSrcUnit.mTrigRows.Add(New SrcUnit(strHelp))
        Return erg
    End Function

    '#Vergleich
    Public Function createVergleichTrigRows() As Boolean
        ' Both operands follow the same type rules as createPosFlagTrigRows, with blanks around
        ' the operator. Constants 3 and -2 with "!" give "$FLAG[n] = 3 <> (-2)".
        mSrcUnit.mTrigRows.Clear()
        Dim strHelp As String
        strHelp = mGap1 + "$FLAG[" + mSpsParas(1) + "] = "

        If mSpsParas(2) = AnalogTypes(0) Then
            If mSpsParas(3)(0) = "-" Then
                strHelp += "(" + mSpsParas(3) + ")"
            Else
                strHelp += mSpsParas(3)
            End If
        Else
            For AnalogVariableIndex As Integer = 1 To AnalogVariable.Length - 1 Step 1
                If mSpsParas(2) = AnalogTypes(AnalogVariableIndex) Then
                    strHelp += String.Format(AnalogVariable(AnalogVariableIndex), mSpsParas(3))
                    Exit For
                End If
            Next
        End If


        If mSpsParas(4) = "=" Then
            strHelp += " == "
        ElseIf mSpsParas(4) = "!" Then
            strHelp += " <> "
        Else
            strHelp += " " + mSpsParas(4) + " "
        End If

        If mSpsParas(5) = AnalogTypes(0) Then
            If mSpsParas(6)(0) = "-" Then
                strHelp += "(" + mSpsParas(6) + ")"
            Else
                strHelp += mSpsParas(6)
            End If
        Else
            For AnalogVariableIndex As Integer = 1 To AnalogVariable.Length - 1 Step 1
                If mSpsParas(5) = AnalogTypes(AnalogVariableIndex) Then
                    strHelp += String.Format(AnalogVariable(AnalogVariableIndex), mSpsParas(6))
                    Exit For
                End If
            Next
        End If


        Dim aSrcUnit As New SrcUnit(strHelp)
        mSrcUnit.mTrigRows.Add(aSrcUnit)

        Return True
    End Function
End Class
