' Handles LIN and CIRC arc-welding move rows with the A20 command, plus WAIT FOR rows. Each parse
' function walks one text row with a moving character position, checks the keywords, ranges and
' order of its parameters, and stores them in mMovValues or mSpsValues; bad input raises an
' exception rather than returning False. The matching create routine must run after its parse
' function, because it reads mMovValues. It rewrites mSrcUnit.mStartLine as a fold header and
' rebuilds the mSrcUnit.mSrcUnits body lines from those values, keeping only part of the old
' header's parameter text.
Partial Public Class MovUnitKrc

    Public Function parseLinA20Values(ByVal aRow As String) As Boolean
        ' Parameter eines Lin-Bewegungsbefehls werden herausgelesen

        mMovValues = Nothing
        Dim ipos As Integer = 0

        ipos = aRow.IndexOf("LIN")
        ' The move type is set only when LIN occurs within the first 20 characters, but parsing
        ' goes on either way.
        If ipos >= 0 And ipos < 20 Then mMovValues.movType = "LIN"

        ' Skips the three letters of "LIN", so the next token read is the target point.
        ipos += 3       'Textposition auf die erste Koordinate schieben

        Dim wert As String = ""

        ' Koordinatenname einlesen z.B. P1
        wert = getNextPara(ipos, aRow)
        mMovValues.coord1 = wert

        ' The position is saved so it can be restored when the next token is not CONT, letting
        ' that token be read again as the velocity label or PDAT set.
        Dim ipos0 As Integer = ipos

        ' mögliches CONT lesen
        wert = getNextPara(ipos, aRow)

        If wert = "CONT" Then
            mMovValues.cont = wert
        Else
            ipos = ipos0
        End If

        ' The whole row is searched for ARC_ON, not just the arc-type token, because the velocity
        ' part comes before that token is reached.
        If aRow.IndexOf("ARC_ON") > 0 Then
            ' nur für Arc_ON kommt jetzt noch die Geschwindigkeit
            wert = getNextLabel(ipos, aRow)
            If wert <> "Vel=" Then Throw New Exception("'Vel=' erwartet")
            ' Steps past the character after the "Vel=" label, so the number is read next, as in
            ' "Vel= 0.5 m/s".
            ipos += 1

            wert = getNumPara(ipos, aRow)
            ' The call only checks that the value lies between 0.001 and 2.0; the original text,
            ' not a converted number, is what gets stored.
            parseDouble(wert, 0.001, 2.0)
            mMovValues.vel = wert

            ' Geschwindigkeitseinheit einlesen
            wert = getNextPara(ipos, aRow)
            If wert <> "m/s" Then Throw New Exception("'m/s' erwartet")
        Else
            ' Rows without ARC_ON carry no velocity, so the stored value is a fixed default.
            mMovValues.vel = "2.0"  ' Defaultwert für den Fall, dass er später gebraucht wird
        End If

        ' PDAT-Satz einlesen z.B, PDAT8
        wert = getNextPara(ipos, aRow)
        mMovValues.pdat = wert

        ' ARC für den Typ CONT
        wert = getNextPara(ipos, aRow)
        If wert <> "ARC" And wert <> "ARC_ON" And wert <> "ARC_OFF" Then Throw New Exception("'ARC', 'ARC_ON', 'ARC_OFF' expected")
        ' A CONT move is accepted only together with plain ARC, so ARC_ON and ARC_OFF moves always
        ' stop exactly on their point.
        If mMovValues.cont = "CONT" And wert <> "ARC" Then Throw New Exception("'CONT' only with 'ARC'")
        mMovValues.arctyp = wert

        wert = getNextLabel(ipos, aRow)
        If wert <> "Pgno=" Then Throw New Exception("'Pgno=' expected")
        ipos += 1
        wert = getNumPara(ipos, aRow)
        ' The program number must lie in the range 0 to 15.
        parseInteger(wert, 0, 15)
        mMovValues.prog = wert

        ' Schweissdatensatz einlesen z.B. WD5
        wert = getNextPara(ipos, aRow)
        mMovValues.weldset = wert
        ' Only ARC_ON and ARC_OFF rows may carry a comment after the weld data set; a token
        ' starting with "Tool" means the comment was left out.
        If mMovValues.arctyp <> "ARC" Then
            ' Ein Kommentar ist optional
            wert = getNextPara(ipos, aRow)
            If Not wert.StartsWith("Tool") Then mMovValues.comment = wert
        End If

        ' Toolnummer lesen
        ipos = aRow.IndexOf("Tool[")
        If ipos = -1 Then
            Throw New Exception("'Tool[' expected")
        Else
            ' Skips the five characters of "Tool[" to reach the tool number, which must be 1 to
            ' 16.
            ipos += 5

            wert = getNumPara(ipos, aRow)
            parseInteger(wert, 1, 16)

            mMovValues.toolno = wert

            ' mögliches Toolname lesen
            wert = ""
            ' Skips the closing bracket, a colon and spaces, so an optional tool name starts at
            ' the current position.
            Do While ipos < aRow.Length
                If Not "]: ".Contains(aRow(ipos)) Then
                    Exit Do
                Else
                    ipos += 1
                End If
            Loop

            ' Collects characters up to a space or "[", so "Tool[3]:TCP Base[0]" gives "TCP",
            ' while "Tool[3] Base[0]" gives "Base".
            Do While ipos < aRow.Length
                If " [".Contains(aRow(ipos)) Then
                    Exit Do
                Else
                    wert &= aRow(ipos)
                    ipos += 1
                End If
            Loop
            ' "Base" here means no tool name was written and the next part was the base, so the
            ' tool name is left unset.
            If wert <> "Base" Then mMovValues.toolname = wert

        End If

        ' Basenummer lesen
        ipos = aRow.IndexOf("Base[")
        If ipos = -1 Then
            Throw New Exception("'Base[' expected")
        Else
            ipos += 5

            wert = getNumPara(ipos, aRow)
            ' The base number may range from 0 up to the maximum set on the main form.
            parseInteger(wert, 0, mTextBox.mMainForm.mMaxBase)
            mMovValues.baseno = wert

            ' mögliches Basename lesen
            Do While ipos < aRow.Length
                If Not " ]:".Contains(aRow(ipos)) Then
                    Exit Do
                End If
                ipos += 1
            Loop

            wert = ""

            ' es kann ein Basename kommen, wenn es einen gibt, dann mit Doppelpunkt davor
            If aRow(ipos - 1) = ":" Then
                Do While ipos < aRow.Length
                    If aRow(ipos) = " " Then
                        Exit Do
                    Else
                        wert &= aRow(ipos)
                        ipos += 1
                    End If
                Loop
            End If
            mMovValues.basename = wert

        End If

        ' mögliches CD oder extTCP lesen
        wert = getNextPara(ipos, aRow)

        ' After the base, the row may end, have CD, have extTCP, or have extTCP followed by CD;
        ' anything after "extTCP CD" raises an exception.
        If wert <> "" Then
            If wert <> "extTCP" And wert <> "CD" Then Throw New Exception("'extTCP' or 'CD' expected")
            If wert = "CD" Then
                mMovValues.cd = "CD"
            ElseIf wert = "extTCP" Then
                mMovValues.exttcp = "extTCP"

                ' mögliches CD lesen
                wert = getNextPara(ipos, aRow)

                If wert <> "" Then
                    If wert <> "CD" Then Throw New Exception("'CD' expected")

                    mMovValues.cd = "CD"

                    wert = getNextPara(ipos, aRow)
                    If wert <> "" Then Throw New Exception("Unexpected characters")
                End If
            End If
        End If

        ' Always True; every rejected row ends in an exception, so callers must catch rather than
        ' test the result.
        Return True
    End Function

    ''' <summary>
    ''' The substring from ";%" up to "1:" holds the old header's parameter text, so the current
    ''' start line must contain both markers with ";%" first.
    ''' </summary>
    Public Sub createLinA20StartLine()
        ' entnehme aus der Startzeile die Dat-Koordinaten für den -Punkt 1
        Dim ipos1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim ipos2 As Integer = mSrcUnit.mStartLine.IndexOf("1:")

        ' Die Dat-Parameter für den P1
        Dim tmpCommand As String = mSrcUnit.mStartLine.Substring(ipos1, ipos2 - ipos1)

        ' The readable part of the header is rebuilt from scratch from mMovValues; an empty cont
        ' leaves a double space.
        mSrcUnit.mStartLine = ";FOLD LIN " & mMovValues.coord1 & " " & mMovValues.cont

        ' Geschwindigkeit in die Geschwindigkeitsänderung
        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mStartLine &= " Vel= " & mMovValues.vel & " m/s"
        End If


        ' PDAT anhängen
        mSrcUnit.mStartLine &= " " & mMovValues.pdat & " " & mMovValues.arctyp & "  Pgno= " & mMovValues.prog
        mSrcUnit.mStartLine &= " " & mMovValues.weldset & " " & mMovValues.comment & " Tool[" & mMovValues.toolno & "]"

        ' möglicher Toolname wie z.B. ":TCP"
        Dim tmpStr = getToolName(mMovValues.toolno)
        ' A single space from getToolName is treated as no name, so no colon is added.
        If tmpStr <> " " Then mSrcUnit.mStartLine &= ":" & tmpStr
        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseno & "]"
        tmpStr = getBaseName(mMovValues.baseno)
        If tmpStr <> " " Then mSrcUnit.mStartLine &= ":" & tmpStr

        mSrcUnit.mStartLine &= " " & mMovValues.exttcp
        If mMovValues.cd = "CD" Then mSrcUnit.mStartLine &= " CD"

        ' The old parameter text must split into at least five comma parts; parts 0, 1, 3 and 4
        ' are kept and part 2 is replaced. For example "a,b,c,d,e" with ARC becomes
        ' "a,b,%CARC_SWI,d,e".
        Dim tmpVal() As String = tmpCommand.Split(",")

        mSrcUnit.mStartLine &= tmpVal(0) & "," & tmpVal(1) & ",%C"

        If mMovValues.arctyp = "ARC" Then
            mSrcUnit.mStartLine &= "ARC_SWI"
        Else
            mSrcUnit.mStartLine &= mMovValues.arctyp

        End If


        ' The numbered fields follow: 1 move type, 2 point, 3 approximation, 5 velocity, 7 PDAT,
        ' 10 program, 11 weld set and, except for ARC, 12 comment.
        mSrcUnit.mStartLine &= "," & tmpVal(3) & "," & tmpVal(4) & " 1:" & "LIN, 2:" & mMovValues.coord1

        If mMovValues.cont = "CONT" Then
            mSrcUnit.mStartLine &= ", 3:C_DIS, 5:"
        Else
            mSrcUnit.mStartLine &= ", 3:, 5:"
        End If

        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mStartLine &= mMovValues.vel & ", 7:"
        Else
            ' The header velocity for non-ARC_ON moves is the literal "2", not the stored "2.0"
            ' default.
            mSrcUnit.mStartLine &= "2, 7:"
        End If


        mSrcUnit.mStartLine &= mMovValues.pdat & ", 10:" & mMovValues.prog & ", 11:" & mMovValues.weldset
        If mMovValues.arctyp <> "ARC" Then
            mSrcUnit.mStartLine &= ", 12:" & mMovValues.comment

        End If


        ' A result of -1 means no number was found; one is then made through the data file only
        ' when CD is requested.
        Dim tmNo As Integer = getTmNo()
        ' The body is cleared and rebuilt in a fixed order: backward-start flag, LDAT, FDAT of the
        ' target point, BAS velocity, optional CD lines, then the move and A20 calls.
        mSrcUnit.mSrcUnits.Clear()

        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("$BWDSTART=FALSE"))
        ' LDAT
        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("LDAT_ACT=L" & mMovValues.pdat))
        ' FDAT des Zielpunkts
        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("FDAT_ACT=F" & mMovValues.coord1))

        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("BAS(#CP_PARAMS," & mMovValues.vel & ")"))
        Else
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("BAS(#CP_PARAMS,LDEFAULT.VEL)"))
        End If

        Dim tmpA20 As String = "A20("

        If mMovValues.arctyp = "ARC" Then
            ' With weld set WD5 and program 3, ARC gives "A20(ARC_SWIP,ADEFAULT,MWD5,3)", ARC_ON
            ' gives "A20(ARC_ON,AWD5,MDEFAULT,3)" and ARC_OFF gives
            ' "A20(ARC_OFF_V,ADEFAULT,MWD5,3)".
            tmpA20 &= "ARC_SWIP,ADEFAULT,M" & mMovValues.weldset & "," & mMovValues.prog & ")"
        ElseIf mMovValues.arctyp = "ARC_ON" Then
            tmpA20 &= "ARC_ON,A" & mMovValues.weldset & ",MDEFAULT," & mMovValues.prog & ")"
        Else
            tmpA20 &= mMovValues.arctyp & "_V,ADEFAULT,M" & mMovValues.weldset & "," & mMovValues.prog & ")"
        End If

        If mMovValues.cd = "CD" Then
            If tmNo = -1 Then tmNo = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(tmNo))
        End If

        ' Point P1 with CONT gives "LIN XP1 C_DIS".
        Dim linWmd As String = "LIN X" & mMovValues.coord1
        If mMovValues.cont = "CONT" Then linWmd &= " C_DIS"

        ' For ARC_ON the move is written before the A20 call; for the other types the A20 call
        ' comes first.
        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(linWmd))
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(tmpA20))
        Else
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(tmpA20))
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(linWmd))
        End If
        ' ARC_OFF adds one more A20 call after the move, so its body has two A20 lines.
        If mMovValues.arctyp = "ARC_OFF" Then mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("A20(ARC_OFF)"))

    End Sub

    Public Function parseCircA20Values(ByVal aRow As String) As Boolean
        ' Parameter eines Circ-Bewegungsbefehls werden herausgelesen

        mMovValues = Nothing
        Dim ipos As Integer = 0

        ipos = aRow.IndexOf("CIRC")
        ' As with LIN, the type is set only when CIRC occurs within the first 20 characters.
        If ipos >= 0 And ipos < 20 Then mMovValues.movType = "CIRC"

        ' Skips the four letters of "CIRC"; a circle needs two points, the auxiliary point and
        ' then the end point.
        ipos += 4       'Textposition auf die erste Koordinate schieben

        Dim wert As String = ""

        ' Koordinatenname einlesen z.B. XP1
        wert = getNextPara(ipos, aRow)
        mMovValues.coord1 = wert

        ' zweiten Koordinatennamen einlesen z.B. XP2
        wert = getNextPara(ipos, aRow)
        mMovValues.coord2 = wert

        Dim ipos0 As Integer = ipos

        ' mögliches CONT lesen
        wert = getNextPara(ipos, aRow)

        If wert = "CONT" Then
            mMovValues.cont = wert
        Else
            ipos = ipos0
        End If

        ' Velocity handling, arc-type checks, tool, base and the trailing CD or extTCP follow the
        ' same rules as the LIN parser.
        If aRow.IndexOf("ARC_ON") > 0 Then
            ' nur für Arc_ON kommt jetzt noch die Geschwindigkeit
            wert = getNextLabel(ipos, aRow)
            If wert <> "Vel=" Then Throw New Exception("'Vel=' erwartet")
            ipos += 1

            wert = getNumPara(ipos, aRow)
            parseDouble(wert, 0.001, 2.0)
            mMovValues.vel = wert

            ' Geschwindigkeitseinheit einlesen
            wert = getNextPara(ipos, aRow)
            If wert <> "m/s" Then Throw New Exception("'m/s' erwartet")
        Else
            mMovValues.vel = "2.0"  ' Defaultwert für den Fall, dass er später gebraucht wird
        End If

        ' PDAT-Satz einlesen z.B, PDAT8
        wert = getNextPara(ipos, aRow)
        mMovValues.pdat = wert

        ' ARC für den Typ CONT
        wert = getNextPara(ipos, aRow)
        If wert <> "ARC" And wert <> "ARC_ON" And wert <> "ARC_OFF" Then Throw New Exception("'ARC', 'ARC_ON', 'ARC_OFF' expected")
        If mMovValues.cont = "CONT" And wert <> "ARC" Then Throw New Exception("'CONT' only with 'ARC'")
        mMovValues.arctyp = wert

        wert = getNextLabel(ipos, aRow)
        If wert <> "Pgno=" Then Throw New Exception("'Pgno=' expected")
        ipos += 1
        wert = getNumPara(ipos, aRow)
        parseInteger(wert, 0, 15)
        mMovValues.prog = wert

        ' Schweissdatensatz einlesen z.B. WD5
        wert = getNextPara(ipos, aRow)
        mMovValues.weldset = wert
        If mMovValues.arctyp <> "ARC" Then
            ' Ein Kommentar ist optional
            wert = getNextPara(ipos, aRow)
            If Not wert.StartsWith("Tool") Then mMovValues.comment = wert
        End If


        ' Toolnummer lesen
        ipos = aRow.IndexOf("Tool[")
        If ipos = -1 Then
            Throw New Exception("'Tool[' expected")
        Else
            ipos += 5

            wert = getNumPara(ipos, aRow)
            parseInteger(wert, 1, 16)

            mMovValues.toolno = wert

            ' mögliches Toolname lesen
            wert = ""
            Do While ipos < aRow.Length
                If Not "]: ".Contains(aRow(ipos)) Then
                    Exit Do
                Else
                    ipos += 1
                End If
            Loop


            Do While ipos < aRow.Length
                If " [".Contains(aRow(ipos)) Then
                    Exit Do
                Else
                    wert &= aRow(ipos)
                    ipos += 1
                End If
            Loop
            If wert <> "Base" Then mMovValues.toolname = wert

        End If

        ' Basenummer lesen
        ipos = aRow.IndexOf("Base[")
        If ipos = -1 Then
            Throw New Exception("'Base[' expected")
        Else
            ipos += 5

            wert = getNumPara(ipos, aRow)
            parseInteger(wert, 0, mTextBox.mMainForm.mMaxBase)
            mMovValues.baseno = wert

            ' mögliches Basename lesen
            Do While ipos < aRow.Length
                If Not " ]:".Contains(aRow(ipos)) Then
                    Exit Do
                End If
                ipos += 1
            Loop

            wert = ""

            ' es kann ein Basename kommen, wenn es einen gibt, dann mit Doppelpunkt davor
            If aRow(ipos - 1) = ":" Then
                Do While ipos < aRow.Length
                    If aRow(ipos) = " " Then
                        Exit Do
                    Else
                        wert &= aRow(ipos)
                        ipos += 1
                    End If
                Loop
            End If
            mMovValues.basename = wert

        End If

        ' mögliches CD oder extTCP lesen
        wert = getNextPara(ipos, aRow)

        If wert <> "" Then
            If wert <> "extTCP" And wert <> "CD" Then Throw New Exception("'extTCP' or 'CD' expected")
            If wert = "CD" Then
                mMovValues.cd = "CD"
            ElseIf wert = "extTCP" Then
                mMovValues.exttcp = "extTCP"

                ' mögliches CD lesen
                wert = getNextPara(ipos, aRow)

                If wert <> "" Then
                    If wert <> "CD" Then Throw New Exception("'CD' expected")

                    mMovValues.cd = "CD"

                    wert = getNextPara(ipos, aRow)
                    If wert <> "" Then Throw New Exception("Unexpected characters")
                End If
            End If
        End If


        ' Failure is signalled only by the exceptions above.
        Return True
    End Function

    ''' <summary>
    ''' Needs the same ";%" and "1:" markers in the current start line as the LIN version, and the
    ''' parsed circle values in mMovValues.
    ''' </summary>
    Public Sub createCircA20StartLine()
        ' entnehme aus der Startzeile die Dat-Koordinaten für den -Punkt 1
        Dim ipos1 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim ipos2 As Integer = mSrcUnit.mStartLine.IndexOf("1:")

        ' Die Dat-Parameter für den P1
        Dim tmpCommand As String = mSrcUnit.mStartLine.Substring(ipos1, ipos2 - ipos1)

        mSrcUnit.mStartLine = ";FOLD CIRC " & mMovValues.coord1 & " " & mMovValues.coord2 & " " & mMovValues.cont

        ' Geschwindigkeit in die Geschwindigkeitsänderung
        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mStartLine &= " Vel= " & mMovValues.vel & " m/s"
        End If

        ' PDAT anhängen
        mSrcUnit.mStartLine &= " " & mMovValues.pdat & " " & mMovValues.arctyp & "  Pgno= " & mMovValues.prog
        mSrcUnit.mStartLine &= " " & mMovValues.weldset & " " & mMovValues.comment & " Tool[" & mMovValues.toolno & "]"

        ' möglicher Toolname wie z.B. ":TCP"
        Dim tmpStr = getToolName(mMovValues.toolno)
        If tmpStr <> " " Then mSrcUnit.mStartLine &= ":" & tmpStr
        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseno & "]"
        tmpStr = getBaseName(mMovValues.baseno)
        If tmpStr <> " " Then mSrcUnit.mStartLine &= ":" & tmpStr

        mSrcUnit.mStartLine &= " " & mMovValues.exttcp
        If mMovValues.cd = "CD" Then mSrcUnit.mStartLine &= " CD"

        Dim tmpVal() As String = tmpCommand.Split(",")

        mSrcUnit.mStartLine &= tmpVal(0) & "," & tmpVal(1) & ",%C"

        If mMovValues.arctyp = "ARC" Then
            mSrcUnit.mStartLine &= "ARC_SWI"
        Else
            mSrcUnit.mStartLine &= mMovValues.arctyp

        End If

        ' Field numbers are one higher than for LIN because both points take fields 2 and 3;
        ' approximation, velocity, PDAT, program, weld set and comment follow as fields 4, 6, 8,
        ' 11, 12 and 13.
        mSrcUnit.mStartLine &= "," & tmpVal(3) & "," & tmpVal(4) & " 1:" & "CIRC, 2:" & mMovValues.coord1 & ", 3:" & mMovValues.coord2

        If mMovValues.cont = "CONT" Then
            mSrcUnit.mStartLine &= ", 4:C_DIS, 6:"
        Else
            mSrcUnit.mStartLine &= ", 4:, 6:"
        End If

        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mStartLine &= mMovValues.vel & ", 8:"
        Else
            mSrcUnit.mStartLine &= "2, 8:"
        End If

        mSrcUnit.mStartLine &= mMovValues.pdat & ", 11:" & mMovValues.prog & ", 12:" & mMovValues.weldset
        If mMovValues.arctyp <> "ARC" Then
            mSrcUnit.mStartLine &= ", 13:" & mMovValues.comment

        End If


        Dim tmNo As Integer = getTmNo()
        mSrcUnit.mSrcUnits.Clear()

        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("$BWDSTART=FALSE"))
        ' LDAT
        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("LDAT_ACT=L" & mMovValues.pdat))
        ' letzte Bewegungsanweisung auf Endpunkt
        mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("FDAT_ACT= F" & mMovValues.coord2))

        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("BAS(#CP_PARAMS," & mMovValues.vel & ")"))
        Else
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("BAS(#CP_PARAMS,LDEFAULT.VEL)"))
        End If

        Dim tmpA20 As String = "A20("

        If mMovValues.arctyp = "ARC" Then
            tmpA20 &= "ARC_SWIP,ADEFAULT,M" & mMovValues.weldset & "," & mMovValues.prog & ")"
        ElseIf mMovValues.arctyp = "ARC_ON" Then
            tmpA20 &= "ARC_ON,A" & mMovValues.weldset & ",MDEFAULT," & mMovValues.prog & ")"
        Else
            tmpA20 &= mMovValues.arctyp & "_V,ADEFAULT,M" & mMovValues.weldset & "," & mMovValues.prog & ")"
        End If

        If mMovValues.cd = "CD" Then
            If tmNo = -1 Then tmNo = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(tmNo))
        End If

        ' Points P1 and P2 give "CIRC XP1,XP2", with " C_DIS" added for CONT.
        Dim circWmd As String = "CIRC X" & mMovValues.coord1 & ",X" & mMovValues.coord2
        If mMovValues.cont = "CONT" Then circWmd &= " C_DIS"

        ' Same order rule as for LIN: ARC_ON puts the move before the A20 call, the other types
        ' after it.
        If mMovValues.arctyp = "ARC_ON" Then
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(circWmd))
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(tmpA20))
        Else
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(tmpA20))
            mSrcUnit.mSrcUnits.Add(New SrcUnitKrc(circWmd))
        End If

        If mMovValues.arctyp = "ARC_OFF" Then mSrcUnit.mSrcUnits.Add(New SrcUnitKrc("A20(ARC_OFF)"))

    End Sub

    Public Function parseWaitForValues(ByVal aRow As String) As Boolean
        ' Parameter eines WAIT FOR-Befehls werden herausgelesen
        mSpsValues.Clear()
        ' The row is upper-cased first, so the keyword search and the logic part see only capital
        ' letters.
        aRow = aRow.ToUpper()
        Dim ipos As Integer = 0

        ipos = aRow.IndexOf("WAIT FOR")
        ' The keyword is stored only if it occurs within the first 20 characters.
        If ipos >= 0 And ipos < 20 Then mSpsValues.Add("WAIT FOR")

        ' Skips the eight characters of "WAIT FOR" and the separator after them, so the logic
        ' expression starts at the current position.
        ipos += 9       'Textposition auf erste Logik schieben

        getLogicParas(ipos, aRow)

        Return True
    End Function


End Class
