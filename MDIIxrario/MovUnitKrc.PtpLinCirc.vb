' Turns one KRC motion row (PTP, LIN or CIRC) into the fields of mMovValues, then rebuilds the
' owning source unit from those fields. Each parse method starts from a fresh tMovDat and walks a
' character index through the row. It reads, in order, the coordinate name(s), an optional CONT,
' the velocity, the data name, Tool[n], Base[n] and the trailing extTCP/CD flags, and throws on
' the first token that does not fit. Each matching create method must run after its parse method.
' It rewrites mSrcUnit.mStartLine from mMovValues and replaces mSrcUnit.mSrcUnits with the
' generated statement lines, adding CD parameter lines when the CD flag was parsed.
Partial Public Class MovUnitKrc

  '--------------------------------------
  '---------  KRC - Movements  ----------
  '--------------------------------------

    Function parsePtpValues(ByVal aRow As String) As Boolean
        ' Check if row contains valid PTP
        mMovValues = New tMovDat
        ' nextChar is the shared scan position. The getNextPara/getNumPara helpers advance it past
        ' the token they return, and the later loops continue from wherever it stops.
        Dim nextChar As Integer = 0

        '--- Parse Movement Type, Coordinates, Continue
        nextChar = aRow.IndexOf("PTP")
        ' The keyword must sit in the first 20 characters to set movType. If "PTP" is absent,
        ' IndexOf gives -1, movType stays unset, and parsing continues from index 2.
        If nextChar >= 0 And nextChar < 20 Then
            mMovValues.movType = "PTP"
        End If


        nextChar += 3
        Dim tempStr As String = ""
        tempStr = getNextPara(nextChar, aRow)
        ' First Parameter: Coordinates or file name
        mMovValues.coord1 = tempStr
        mMovValues.coord2 = ""
        ' This saves the position so that a token which is not CONT can be read again. Without
        ' restoring it, the Vel= label would already be consumed and the label check would fail.
        Dim preCharNo As Integer = nextChar
        tempStr = getNextPara(nextChar, aRow)
        If tempStr = "CONT" Then
            mMovValues.cont = "CONT"
        Else
            mMovValues.cont = ""
            nextChar = preCharNo
        End If

        '--- Parse Velocity
        tempStr = getNextLabel(nextChar, aRow)
        If tempStr <> "Vel=" Then
            Throw New Exception("'Vel=' erwartet")
        End If

        ' Moves one character past the label before reading the numeric value.
        nextChar += 1
        tempStr = getNumPara(nextChar, aRow)
        ' A PTP velocity must be an integer from 1 to 100, unlike LIN/CIRC, which take a decimal
        ' speed.
        parseInteger(tempStr, 1, 100)
        mMovValues.vel = tempStr


        '--- Parse %xx
        For nextChar = nextChar To aRow.Length - 1
            If aRow(nextChar) <> " " Then Exit For
        Next

        tempStr = ""
        ' This collects the run of consecutive '%' characters. Exactly one is accepted, so "%%" or
        ' a missing sign both throw.
        For nextChar = nextChar To aRow.Length - 1
            If aRow(nextChar) <> "%" Then Exit For
            tempStr = tempStr & aRow(nextChar)
        Next
        If tempStr <> "%" Then
            Throw New Exception("'%' erwartet")
        End If

        ' The token after '%' is the data name, stored in pDat and later used in PDAT_ACT and the
        ' fold's field 7.
        tempStr = getNextPara(nextChar, aRow)
        mMovValues.pDat = tempStr


        '--- Check for non-existing Tool
        For nextChar = nextChar To aRow.Length - 1
            If aRow(nextChar) <> " " Then Exit For
        Next

        ' When at most one character remains, the row counts as complete and the method returns
        ' with tool, base and flags left at their defaults. Only PTP allows this shortened form.
        If nextChar >= aRow.Length - 1 Then
            Return True
        End If

        ' Tool[ is searched from the start of the row, not from nextChar, so its position does not
        ' depend on the earlier scan.
        nextChar = aRow.IndexOf("Tool[")
        If nextChar = -1 Then
            Throw New Exception("'Tool[' erwartet")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        ' The tool number must be an integer from 1 to 16.
        parseInteger(tempStr, 1, 16)
        mMovValues.toolNo = tempStr

        tempStr = ""
        ' This skips the closing bracket, an optional colon and spaces to reach a possible tool
        ' name.
        For nextChar = nextChar To aRow.Length - 1
            If "]: ".Contains(aRow(nextChar)) = False Then Exit For
        Next

        For nextChar = nextChar To aRow.Length - 1
            If " [".Contains(aRow(nextChar)) Then Exit For
            tempStr = tempStr & aRow(nextChar)
        Next
        ' Without a tool name, the collected text is the next word. For "Tool[1] Base[0]" it stops
        ' at '[' with "Base", which is why that value means no name was given.
        If tempStr <> "Base" Then
            mMovValues.toolName = tempStr ' Optional
        End If

        nextChar = aRow.IndexOf("Base[")
        If nextChar = -1 Then
            Throw New Exception("'Base[' erwartet")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        ' The upper bound for the base number comes from the main form's mMaxBase, and 0 is
        ' allowed.
        parseInteger(tempStr, 0, mTextBox.mMainForm.mMaxBase)
        mMovValues.baseNo = tempStr

        For nextChar = nextChar To aRow.Length - 1
            If " ]:".Contains(aRow(nextChar)) = False Then Exit For
        Next

        tempStr = ""
        ' A colon just before the stop position means the base number was written as
        ' "Base[n]:name". The name is then read up to the next space; otherwise baseName stays
        ' empty.
        If aRow(nextChar - 1) = ":" Then

            For nextChar = nextChar To aRow.Length - 1
                If aRow(nextChar) = " " Then Exit For
                tempStr = tempStr & aRow(nextChar)
            Next
        End If
        mMovValues.baseName = tempStr ' Optional


        ' Optional trailing flags are accepted in these forms: "CD", "extTCP", or "extTCP CD". Any
        ' other word throws, and after "extTCP CD" nothing more may follow.
        tempStr = getNextPara(nextChar, aRow)
        If tempStr <> "" Then
            If tempStr <> "extTCP" And tempStr <> "CD" Then
                Throw New Exception("'extTCP' or 'CD' expected")
            Else
                If tempStr = "CD" Then
                    mMovValues.cd = "CD"
                ElseIf tempStr = "extTCP" Then
                    mMovValues.extTCP = "extTCP"

                    tempStr = getNextPara(nextChar, aRow)
                    If tempStr <> "" Then
                        If tempStr <> "CD" Then
                            Throw New Exception("'CD' expected")
                        End If
                        mMovValues.cd = "CD"

                        tempStr = getNextPara(nextChar, aRow)
                        If tempStr <> "" Then
                            Throw New Exception("Unexpected characters")
                        End If
                    End If
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Precondition: mStartLine must contain ";%" before "1:". The text between them is kept and
    ''' re-inserted, and a missing marker makes Substring fail. Example: with startPos 20 and
    ''' stopPos 50, the 30 characters starting at ";%" are preserved.
    ''' </summary>
    Function createPtpStartLine() As Boolean
        Dim startPos As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim stopPos As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        Dim tempStr As String = mSrcUnit.mStartLine.Substring(startPos, stopPos - startPos)
        Dim nameStr As String

        mSrcUnit.mStartLine = ";FOLD PTP "
        mSrcUnit.mStartLine &= mMovValues.coord1
        ' When cont is empty, this still appends a space, leaving a double space before "Vel=".
        mSrcUnit.mStartLine &= " " & mMovValues.cont
        mSrcUnit.mStartLine &= " Vel=" & mMovValues.vel
        mSrcUnit.mStartLine &= " % " & mMovValues.pDat
        mSrcUnit.mStartLine &= " Tool[" & mMovValues.toolNo & "]"
        nameStr = getToolName(mMovValues.toolNo)
        ' The resolved tool name is appended as ":name" unless the lookup returns a single space.
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseNo & "]"
        nameStr = getBaseName(mMovValues.baseNo)
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " " & mMovValues.extTCP
        If mMovValues.cd = "CD" Then mSrcUnit.mStartLine &= " " & "CD"
        ' After the preserved segment comes a numbered field list. For PTP, field 3 is "C_PTP"
        ' when CONT was parsed and empty otherwise.
        mSrcUnit.mStartLine &= tempStr & "1:PTP, 2:"
        mSrcUnit.mStartLine &= mMovValues.coord1 & ", 3:"
        If mMovValues.cont = "CONT" Then mSrcUnit.mStartLine &= "C_" & "PTP"
        mSrcUnit.mStartLine &= ", 5:" & mMovValues.vel & ", 7:" & mMovValues.pDat


        ' Add Source-Units
        Dim tmNo As Integer = getTmNo()

        ' The child lines are rebuilt from scratch in a fixed order: the BWDSTART reset, the PDAT,
        ' FDAT and BAS lines, the optional CD block, and finally the motion statement.
        mSrcUnit.mSrcUnits.Clear()
        Dim srcUnit As SrcUnitKrc

        srcUnit = New SrcUnitKrc("$BWDSTART=FALSE")
        mSrcUnit.mSrcUnits.Add(srcUnit)
        ' Example: pDat "D1", coord1 "P1" and vel 100 produce "PDAT_ACT=PD1", "FDAT_ACT=FP1",
        ' "BAS(#PTP_PARAMS,100)" and finally "PTP XP1".
        srcUnit = New SrcUnitKrc("PDAT_ACT=P" & mMovValues.pDat)
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("FDAT_ACT=F" & mMovValues.coord1)
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("BAS(#PTP_PARAMS," & mMovValues.vel & ")")
        mSrcUnit.mSrcUnits.Add(srcUnit)

        If mMovValues.cd = "CD" Then
            ' A tmNo of -1 means getTmNo found none. In that case the dat file creates new TQM
            ' lines from mTM0, and the returned number feeds the CD parameter lines.
            If tmNo = -1 Then
                tmNo = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If

            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(tmNo))
        End If

        tempStr = "PTP X" & mMovValues.coord1
        ' CONT on a PTP motion maps to the C_PTP approximation keyword.
        If mMovValues.cont = "CONT" Then tempStr = tempStr & " C_PTP"
        srcUnit = New SrcUnitKrc(tempStr)
        mSrcUnit.mSrcUnits.Add(srcUnit)

        Return True

    End Function

    ''' <summary>
    ''' This follows the same grammar as PTP, except that the velocity is a decimal in m/s and
    ''' Tool/Base are always required.
    ''' </summary>
    Sub parseLinValues(ByVal aRow As String)
        ' Check if row contains valid LIN
        mMovValues = New tMovDat
        Dim nextChar As Integer = 0

        '--- Parse Movement Type, Coordinates, Continue
        nextChar = aRow.IndexOf("LIN")
        If nextChar >= 0 And nextChar < 20 Then
            mMovValues.movType = "LIN"
        End If

        nextChar += 3
        Dim tempStr As String = getNextPara(nextChar, aRow)
        mMovValues.coord1 = tempStr

        Dim preCharNo As Integer = nextChar
        tempStr = getNextPara(nextChar, aRow)
        If tempStr = "CONT" Then
            mMovValues.cont = tempStr
        Else
            ' When the token is not CONT, the position is rewound so the Vel= label is read from
            ' there. cont then keeps its default from the new tMovDat.
            nextChar = preCharNo
        End If

        '--- Parse Velocity
        tempStr = getNextLabel(nextChar, aRow)
        If tempStr <> "Vel=" Then
            Throw New Exception("'Vel=' erwartet")
        End If

        nextChar += 1
        tempStr = getNumPara(nextChar, aRow)
        ' A LIN velocity is a decimal from 0.001 to 2, followed by the literal unit token "m/s".
        parseDouble(tempStr, 0.001, 2)
        mMovValues.vel = tempStr

        tempStr = getNextPara(nextChar, aRow)
        If tempStr <> "m/s" Then
            Throw New Exception("'m/s' expected")
        End If

        ' The token after the unit is the data name, which later becomes LDAT_ACT=L plus that
        ' name.
        tempStr = getNextPara(nextChar, aRow)
        mMovValues.pDat = tempStr

        nextChar = aRow.IndexOf("Tool[")
        If nextChar = -1 Then
            Throw New Exception("'Tool[' expected")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        parseInteger(tempStr, 1, 16)
        mMovValues.toolNo = tempStr

        tempStr = ""
        For nextChar = nextChar To aRow.Length - 1
            If "]: ".Contains(aRow(nextChar)) = False Then Exit For
        Next
        preCharNo = nextChar

        For nextChar = nextChar To aRow.Length - 1
            If " [".Contains(aRow(nextChar)) Then Exit For
            tempStr = tempStr & aRow(nextChar)
        Next
        If tempStr <> "Base" Then
            mMovValues.toolName = tempStr ' Optional
        End If

        nextChar = aRow.IndexOf("Base[")
        If nextChar = -1 Then
            Throw New Exception("'Base[' erwartet")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        parseInteger(tempStr, 0, mTextBox.mMainForm.mMaxBase)
        mMovValues.baseNo = tempStr

        For nextChar = nextChar To aRow.Length - 1
            If " ]:".Contains(aRow(nextChar)) = False Then Exit For
        Next

        tempStr = ""
        If aRow(nextChar - 1) = ":" Then
            For nextChar = nextChar To aRow.Length - 1
                If aRow(nextChar) = " " Then Exit For
                tempStr = tempStr & aRow(nextChar)
            Next
        End If
        mMovValues.baseName = tempStr ' Optional


        tempStr = getNextPara(nextChar, aRow)
        If tempStr <> "" Then
            If tempStr <> "extTCP" And tempStr <> "CD" Then
                Throw New Exception("'extTCP' or 'CD' expected")
            Else
                If tempStr = "CD" Then
                    mMovValues.cd = "CD"
                    ' A lone CD ends parsing immediately, so nothing after it is checked here.
                    Exit Sub
                ElseIf tempStr = "extTCP" Then
                    mMovValues.extTCP = "extTCP"

                    tempStr = getNextPara(nextChar, aRow)
                    If tempStr <> "" Then
                        If tempStr <> "CD" Then
                            Throw New Exception("'CD' expected")
                        End If
                        mMovValues.cd = "CD"

                        tempStr = getNextPara(nextChar, aRow)
                        If tempStr <> "" Then
                            Throw New Exception("Unexpected characters")
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' This has the same structure as createPtpStartLine but writes LIN-specific text. The data
    ''' line uses LDAT_ACT=L, BAS uses #CP_PARAMS, and CONT maps to C_DIS in both the fold fields
    ''' and the motion line.
    ''' </summary>
    Function createLinStartLine() As Boolean
        Dim startPos As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim stopPos As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        Dim tempStr As String = mSrcUnit.mStartLine.Substring(startPos, stopPos - startPos)
        Dim nameStr As String

        mSrcUnit.mStartLine = ";FOLD LIN "
        mSrcUnit.mStartLine &= mMovValues.coord1
        mSrcUnit.mStartLine &= " " & mMovValues.cont
        mSrcUnit.mStartLine &= " Vel=" & mMovValues.vel
        mSrcUnit.mStartLine &= " m/s " & mMovValues.pDat
        mSrcUnit.mStartLine &= " Tool[" & mMovValues.toolNo & "]"
        nameStr = getToolName(mMovValues.toolNo)
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseNo & "]"
        nameStr = getBaseName(mMovValues.baseNo)
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " " & mMovValues.extTCP
        If mMovValues.cd = "CD" Then mSrcUnit.mStartLine &= " CD"
        mSrcUnit.mStartLine &= tempStr & "1:LIN, 2:"
        mSrcUnit.mStartLine &= mMovValues.coord1 & ", 3:"
        ' For LIN, field 3 holds "C_DIS" when CONT is set, instead of PTP's "C_PTP".
        If mMovValues.cont = "CONT" Then mSrcUnit.mStartLine &= "C_DIS"
        mSrcUnit.mStartLine &= ", 5:" & mMovValues.vel & ", 7:" & mMovValues.pDat

        ' Add Source-Units
        Dim tmNo As Integer = getTmNo()
        mSrcUnit.mSrcUnits.Clear()
        Dim srcUnit As SrcUnitKrc

        srcUnit = New SrcUnitKrc("$BWDSTART=FALSE")
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("LDAT_ACT=L" & mMovValues.pDat)
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("FDAT_ACT=F" & mMovValues.coord1)
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("BAS(#CP_PARAMS," & mMovValues.vel & ")")
        mSrcUnit.mSrcUnits.Add(srcUnit)

        If mMovValues.cd = "CD" Then
            ' The TQM number is looked up, or created from mTM0 when missing, only if the CD flag
            ' is set.
            If tmNo = -1 Then
                tmNo = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If

            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(tmNo))
        End If

        tempStr = "LIN X" & mMovValues.coord1
        ' Example: coord1 "P2" with CONT yields "LIN XP2 C_DIS".
        If mMovValues.cont = "CONT" Then tempStr = tempStr & " C_DIS"
        srcUnit = New SrcUnitKrc(tempStr)
        mSrcUnit.mSrcUnits.Add(srcUnit)

        Return True

    End Function

    ''' <summary>
    ''' CIRC reads two coordinate names, an auxiliary point and an end point, before the optional
    ''' CONT. The rest follows the LIN grammar.
    ''' </summary>
    Function parseCircValues(ByVal aRow As String) As Boolean
        ' Check if row contains valid CIRC
        mMovValues = New tMovDat
        Dim nextChar As Integer = 0

        '--- Parse Movement Type, Coordinates, Continue
        nextChar = aRow.IndexOf("CIRC")
        If nextChar >= 0 And nextChar < 20 Then
            mMovValues.movType = "CIRC"
        End If

        nextChar += 4
        Dim tempStr As String = ""

        tempStr = getNextPara(nextChar, aRow)
        mMovValues.coord1 = tempStr

        ' The second coordinate is required positionally. Whatever token follows the first becomes
        ' coord2, even before CONT is checked.
        tempStr = getNextPara(nextChar, aRow)
        mMovValues.coord2 = tempStr

        Dim preCharNo As Integer = nextChar
        tempStr = getNextPara(nextChar, aRow)
        If tempStr = "CONT" Then
            mMovValues.cont = tempStr
        Else
            nextChar = preCharNo
        End If

        '--- Parse Velocity
        tempStr = getNextLabel(nextChar, aRow)
        If tempStr <> "Vel=" Then
            Throw New Exception("'Vel=' erwartet")
        End If

        nextChar += 1
        tempStr = getNumPara(nextChar, aRow)
        ' A CIRC velocity uses the same 0.001 to 2 m/s decimal range as LIN.
        parseDouble(tempStr, 0.001, 2)
        mMovValues.vel = tempStr

        tempStr = getNextPara(nextChar, aRow)
        If tempStr <> "m/s" Then
            Throw New Exception("'m/s' erwartet")
        End If

        tempStr = getNextPara(nextChar, aRow)
        mMovValues.pDat = tempStr


        '--- Parse Tool,Base 
        tempStr = ""
        nextChar = aRow.IndexOf("Tool[")
        If nextChar = -1 Then
            Throw New Exception("'Tool[' erwartet")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        parseInteger(tempStr, 1, 16)
        mMovValues.toolNo = tempStr

        tempStr = ""
        For nextChar = nextChar To aRow.Length - 1
            If "]: ".Contains(aRow(nextChar)) = False Then Exit For
        Next
        preCharNo = nextChar

        For nextChar = nextChar To aRow.Length - 1
            If " [".Contains(aRow(nextChar)) Then Exit For
            tempStr = tempStr & aRow(nextChar)
        Next
        If tempStr <> "Base" Then
            mMovValues.toolName = tempStr ' Optional
        End If

        nextChar = aRow.IndexOf("Base[")
        If nextChar = -1 Then
            Throw New Exception("'Base[' erwartet")
        End If

        nextChar += 5
        tempStr = getNumPara(nextChar, aRow)
        ' Unlike PTP and LIN, the base number is stored only when parseInteger returns True, so
        ' otherwise baseNo keeps its default.
        If parseInteger(tempStr, 0, mTextBox.mMainForm.mMaxBase) Then
            mMovValues.baseNo = tempStr
        End If

        For nextChar = nextChar To aRow.Length - 1
            If " ]:".Contains(aRow(nextChar)) = False Then Exit For
        Next

        tempStr = ""
        If aRow(nextChar - 1) = ":" Then

            For nextChar = nextChar To aRow.Length - 1
                If aRow(nextChar) = " " Then Exit For
                tempStr = tempStr & aRow(nextChar)
            Next
        End If
        mMovValues.baseName = tempStr ' Optional

        ' The trailing flags follow the same rules as PTP. A lone CD is accepted without checking
        ' for further text.
        tempStr = getNextPara(nextChar, aRow)
        If tempStr <> "" Then
            If tempStr <> "extTCP" And tempStr <> "CD" Then
                Throw New Exception("'extTCP' or 'CD' expected")
            Else
                If tempStr = "CD" Then
                    mMovValues.cd = "CD"
                ElseIf tempStr = "extTCP" Then
                    mMovValues.extTCP = "extTCP"

                    tempStr = getNextPara(nextChar, aRow)
                    If tempStr <> "" Then
                        If tempStr <> "CD" Then
                            Throw New Exception("'CD' expected")
                        End If
                        mMovValues.cd = "CD"

                        tempStr = getNextPara(nextChar, aRow)
                        If tempStr <> "" Then
                            Throw New Exception("Unexpected characters")
                        End If
                    End If
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' The fold text carries both coordinates. Because of the extra coordinate, the field numbers
    ''' shift to 2, 3, 4, 6 and 8.
    ''' </summary>
    Sub createCircStartLine()
        Dim startPos As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim stopPos As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        Dim tempStr As String = mSrcUnit.mStartLine.Substring(startPos, stopPos - startPos)
        Dim nameStr As String

        mSrcUnit.mStartLine = ";FOLD CIRC "
        mSrcUnit.mStartLine &= mMovValues.coord1
        mSrcUnit.mStartLine &= " " & mMovValues.coord2
        mSrcUnit.mStartLine &= " " & mMovValues.cont
        mSrcUnit.mStartLine &= " Vel=" & mMovValues.vel
        mSrcUnit.mStartLine &= " m/s " & mMovValues.pDat
        mSrcUnit.mStartLine &= " Tool[" & mMovValues.toolNo & "]"
        nameStr = getToolName(mMovValues.toolNo)
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseNo & "]"
        nameStr = getBaseName(mMovValues.baseNo)
        If nameStr <> " " Then mSrcUnit.mStartLine &= ":" & nameStr
        mSrcUnit.mStartLine &= " " & mMovValues.extTCP
        If mMovValues.cd = "CD" Then mSrcUnit.mStartLine &= " CD"
        mSrcUnit.mStartLine &= tempStr & "1:CIRC, 2:"
        mSrcUnit.mStartLine &= mMovValues.coord1 & ", 3:"
        mSrcUnit.mStartLine &= mMovValues.coord2 & ", 4:"
        If mMovValues.cont = "CONT" Then mSrcUnit.mStartLine &= "C_DIS"
        mSrcUnit.mStartLine &= ", 6:" & mMovValues.vel & ", 8:" & mMovValues.pDat

        ' Add Source-Units
        Dim tmNo As Integer = getTmNo()

        mSrcUnit.mSrcUnits.Clear()
        Dim srcUnit As SrcUnitKrc

        srcUnit = New SrcUnitKrc("$BWDSTART=FALSE")
        mSrcUnit.mSrcUnits.Add(srcUnit)
        srcUnit = New SrcUnitKrc("LDAT_ACT=L" & mMovValues.pDat)
        mSrcUnit.mSrcUnits.Add(srcUnit)
        ' FDAT_ACT takes its name from coord2, the second coordinate, whereas PTP and LIN use
        ' coord1.
        srcUnit = New SrcUnitKrc("FDAT_ACT=F" & mMovValues.coord2)
        mSrcUnit.mSrcUnits.Add(srcUnit)

        srcUnit = New SrcUnitKrc("BAS(#CP_PARAMS," & mMovValues.vel & ")")
        mSrcUnit.mSrcUnits.Add(srcUnit)

        If mMovValues.cd = "CD" Then
            If tmNo = -1 Then
                tmNo = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If

            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(tmNo))
        End If

        ' Example: coord1 "P3", coord2 "P4" and CONT give "CIRC XP3,XP4 C_DIS".
        tempStr = "CIRC X" & mMovValues.coord1 & ",X" & mMovValues.coord2
        If mMovValues.cont = "CONT" Then tempStr = tempStr & " C_DIS"
        srcUnit = New SrcUnitKrc(tempStr)
        mSrcUnit.mSrcUnits.Add(srcUnit)

    End Sub

End Class
